Namespace Security

  ''' <summary>
  ''' The Exception class for security messagebox and security related exceptions
  ''' </summary>
  <Serializable()> _
  Public Class SecurityException
    Inherits System.ApplicationException
    ''' <summary>
    ''' These location fields default to empty or zero and are filled from the constructor
    ''' arguments, not from a stack trace.
    ''' </summary>
    Private _ModuleName As String = String.Empty
    Private _RoutineName As String = String.Empty
    Private _ClassName As String = String.Empty
    Private _LineNumber As Int32 = 0
    Private _SupportInformation As CodeModules.SupportStructure



    ''' <summary>
    ''' The caller passes the location explicitly; ClassName is optional and stays empty when
    ''' omitted.
    ''' </summary>
    Public Sub New(ByVal Message As String, ByVal LineNumber As Int32, ByVal ModuleName As String, ByVal RoutineName As String, ByVal SupportInformation As CodeModules.SupportStructure, ByVal Optional ClassName As String = "")
      ' The message is handed to the base exception so Message returns it unchanged.
      MyBase.New(Message)
      _LineNumber = LineNumber
      _ModuleName = ModuleName
      _ClassName = ClassName
      _RoutineName = RoutineName

      ' Kept so the security form can show the owner's contact details.
      _SupportInformation = SupportInformation
    End Sub

    ''' <summary>
    ''' The name of the moduel this occured in
    ''' </summary>
    Public Property ModuleName() As String
      Get
        Return _ModuleName
      End Get
      Set(ByVal value As String)
        _ModuleName = value
      End Set
    End Property

    ''' <summary>
    ''' If it is a class, this is the class where it occured
    ''' </summary>
    Public Property ClassName() As String
      Get
        Return _ClassName
      End Get
      Set(ByVal value As String)
        _ClassName = value
      End Set
    End Property

    ''' <summary>
    ''' WHere it occured, what routine
    ''' </summary>
    Public Property RoutineName() As String
      Get
        Return _RoutineName
      End Get
      Set(ByVal value As String)
        _RoutineName = value
      End Set
    End Property

    ''' <summary>
    ''' The line number
    ''' </summary>
    Public Property LineNumber() As Int32
      Get
        Return _LineNumber
      End Get
      Set(ByVal value As Int32)
        _LineNumber = value
      End Set
    End Property

    ''' <summary>
    ''' Supporting information on the owner/developer
    ''' </summary>
    Public Property SupportInformation() As CodeModules.SupportStructure
      Get
        Return _SupportInformation
      End Get
      Set(ByVal value As CodeModules.SupportStructure)
        _SupportInformation = value
      End Set
    End Property

    ''' <summary>
    ''' Shows the securitymessage form
    ''' </summary>
    Public Sub ShowMessage()
      ' Using disposes the form once the modal dialog returns, and Initialize runs first so the
      ' form has the exception before it loads.
      Using fSecurityError As New ZenriNix.frmSecurityError
        fSecurityError.Initialize(Me)
        fSecurityError.ShowDialog()
      End Using
    End Sub

  End Class

  ''' <summary>
  ''' Used for all application errors
  ''' </summary>
  <System.Serializable()> _
  Public Class GenericException
    Inherits System.ApplicationException


    ''' <summary>
    ''' Unlike SecurityException, these are derived from the wrapped exception's stack trace in the
    ''' constructor.
    ''' </summary>
    Private _ModuleName As String = String.Empty
    Private _RoutineName As String = String.Empty
    Private _ClassName As String = String.Empty
    Private _LineNumber As Int32 = 0
    Private _SupportInformation As CodeModules.SupportStructure


    ''' <summary>
    ''' Pass in an exception and it will process it with this friendly form
    ''' </summary>
    Public Sub New(ByVal ex As Exception, ByVal Optional SkipFrames As Integer = 1)
      ' Keeps the original message and stores ex as InnerException, so the original stack trace
      ' and type stay reachable.
      MyBase.New(ex.Message, ex)

      'handles particular frames not found (generates no information)
      Dim sf As StackFrame
      ' Passing True asks for file and line information; line numbers are only available when
      ' debug symbols are present, otherwise every frame reports 0.
      Dim ExceptionTrace As New StackTrace(ex, True)
      Dim FoundFrame As Boolean = False

      '' Walk through each frame until we find one with a valid line number
      For Each sf In If(ExceptionTrace.GetFrames(), New StackFrame() {})
        If sf.GetFileLineNumber() > 0 Then
          ' DeclaringType.Name is the bare class name, without its namespace.
          _ModuleName = sf.GetMethod().DeclaringType.Name
          _RoutineName = sf.GetMethod().Name

          '' Get the line number from the stack frame
          _LineNumber = sf.GetFileLineNumber

          '' we found a valid frame, so we dont need to process any further
          FoundFrame = True
          Exit For
        End If
      Next

      '' Even though the first frame usually returns 0, we will use it if we have no valid data;
      '' an exception that was never thrown has no frame, and its location stays empty
      If FoundFrame = False AndAlso ExceptionTrace.FrameCount > 0 Then
        sf = ExceptionTrace.GetFrame(0)
        _ModuleName = sf.GetMethod().DeclaringType.Name
        _RoutineName = sf.GetMethod().Name

        '' Get the line number from the stack frame
        _LineNumber = sf.GetFileLineNumber
      End If

      _SupportInformation = SecurityManager.CodeModules.SupportInformation
    End Sub

    ''' <summary>
    ''' The name of the moduel this occured in
    ''' </summary>
    Public Property ModuleName() As String
      Get
        Return _ModuleName
      End Get
      Set(ByVal value As String)
        _ModuleName = value
      End Set
    End Property


    ''' <summary>
    ''' WHere it occured, what routine
    ''' </summary>
    Public Property RoutineName() As String
      Get
        Return _RoutineName
      End Get
      Set(ByVal value As String)
        _RoutineName = value
      End Set
    End Property

    ''' <summary>
    ''' The line number
    ''' </summary>
    Public Property LineNumber() As Int32
      Get
        Return _LineNumber
      End Get
      Set(ByVal value As Int32)
        _LineNumber = value
      End Set
    End Property

    ''' <summary>
    ''' Supporting information on the owner/developer
    ''' </summary>
    Public Property SupportInformation() As CodeModules.SupportStructure
      Get
        Return _SupportInformation
      End Get
      Set(ByVal value As CodeModules.SupportStructure)
        _SupportInformation = value
      End Set
    End Property

    ''' <summary>
    ''' Displays the form with the generic exception information.
    ''' </summary>
    Public Sub ShowMessage()
      ' Initialize must run before ShowDialog because the form's Load handler reads the
      ' exception's fields.
      Using fException As New ZenriNix.frmException
        fException.Initialize(Me)
        fException.ShowDialog()
      End Using
    End Sub


  End Class
End Namespace
