Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers shared by the tests: a copy of Security.Xml put back afterwards, a shown form under
''' Xvfb, protected event raisers, and a timer that reads and closes a modal dialog.
''' </summary>
Public Module TestSupport

    Public ReadOnly Property SecurityFile As String
        Get
            Return Path.Combine(Path.GetDirectoryName(GetType(ZenriNix.SecurityManager).Assembly.Location), "Security.Xml")
        End Get
    End Property

    Public Sub WithSecurityFileRestored(ByVal Body As Action)
        Dim Original As String = File.ReadAllText(SecurityFile)
        Try
            Body()
        Finally
            File.WriteAllText(SecurityFile, Original)
        End Try
    End Sub

    Public Function ShowOnForm(ByVal ParamArray Controls As Control()) As Form
        Dim f As New Form
        f.Controls.AddRange(Controls)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Public Sub Raise(ByVal Target As Control, ByVal MethodName As String, ByVal Args As EventArgs)
        Dim Method As MethodInfo = Target.GetType.GetMethod(MethodName, BindingFlags.Instance Or BindingFlags.NonPublic)
        Method.Invoke(Target, New Object() {Args})
    End Sub

    Public Function Field(Of T)(ByVal Target As Object, ByVal Name As String) As T
        Return CType(Target.GetType.GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Target), T)
    End Function

    ''' <summary>
    ''' Before a modal call: waits for a form of the given title or type, hands it to Handle (which
    ''' reads it and may click), then closes it if it is still open.
    ''' </summary>
    Public Function OnDialog(ByVal Matches As Func(Of Form, Boolean), ByVal Handle As Action(Of Form)) As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso Matches(f) Then
                                       t.Stop()
                                       Try
                                           Handle(f)
                                       Catch ex As Exception
                                           Console.WriteLine(ex)
                                       End Try
                                       If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    Public Function IsMessageBox(ByVal f As Form) As Boolean
        Return f.GetType.Name = "MessageBoxForm"
    End Function

    ''' <summary>
    ''' The text of a message box, as Mono's MessageBoxForm keeps it.
    ''' </summary>
    Public Function MessageText(ByVal f As Form) As String
        Return Field(Of String)(f, "msgbox_text")
    End Function

    ''' <summary>
    ''' Answers the InputBox titled Title with Answer.
    ''' </summary>
    Public Function AnswerInputBox(ByVal Title As String, ByVal Answer As String) As Timer
        Return OnDialog(Function(f) f.Text = Title,
                        Sub(f)
                            f.Controls.OfType(Of TextBox).First.Text = Answer
                            f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                        End Sub)
    End Function

    Public Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

End Module
