''' <summary>
''' Hashes one text under each algorithm name, including an unrecognised one, with Nothing as the
''' third argument, and expects each hash to accept the text and reject a case change.
''' </summary>
Public Class HashTests

    <Fact>
    Public Sub EachAlgorithmVerifiesItsOwnSaltedHashAndRefusesAnotherText()
        For Each Name As String In {"sha1", "SHA256", "sha384", "sha512", "md5", "anything"}
            Dim Hash As String = ZenriNix.SimpleHash.ComputeHash("secret", Name, Nothing)
            Assert.True(ZenriNix.SimpleHash.VerifyHash("secret", Name, Hash), Name)
            Assert.False(ZenriNix.SimpleHash.VerifyHash("Secret", Name, Hash), Name)
        Next
    End Sub

End Class
