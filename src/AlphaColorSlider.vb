Public Class AlphaColorSlider

    ''' <summary>
    ''' Reads and writes the track bar position; the bar spans 0 to 255, so every Byte fits and the
    ''' narrowing cast cannot overflow.
    ''' </summary>
    Public Property Value() As Byte
        Get
            Return CType(Me.trkAlphaLevel.Value, Byte)
        End Get
        Set(ByVal value As Byte)
            Me.trkAlphaLevel.Value = value
        End Set
    End Property

    Public ReadOnly Property TrackBar() As TrackBar
        Get
            Return trkAlphaLevel
        End Get
    End Property

End Class
