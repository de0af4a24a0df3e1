Imports System.Windows.Forms
Imports System.Reflection
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.IO
Imports ZenriNix.Attributes.Validation


''' <remarks>
''' A really good overview of composing windows form data entry
''' http://www.codeproject.com/dotnet/AutomaticClassControlBind.asp
''' </remarks>
<Designer(GetType(DataManagerDesigner)), _
DefaultEvent("InitializeBindings")> _
Public Class DataManager
    Inherits Component

    ''' <summary>
    ''' Designer-container constructor: runs the parameterless constructor first so the error
    ''' providers are configured, then registers this component with the form's container so it is
    ''' disposed along with the form.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()
        ' Both providers start with NeverBlink here; the BlinkStyle property can change them
        ' later, always together.
        _ErrProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
        _WarnProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#Region "Events"
    ''' <summary>
    ''' Raised with the property name every time the bound object reports PropertyChanged, relayed
    ''' by DMBindableObjectPropertyChanged.
    ''' </summary>
    Public Event DataChanged(ByVal PropertyName As String)
    ''' <summary>
    ''' Raised by FormatAsImage when the bound bytes cannot be shown; DefaultImage is ByRef, so an
    ''' image a handler assigns flows back into the binding.
    ''' </summary>
    Public Event PictureNotFound( _
        ByVal sender As Object, ByRef DefaultImage As Drawing.Image)
    'This event fires just before bindings are added.  You should exit the sub immediately if the bindings
    'are already bound.
    Public Event BeforeBindingsAttached()
    'By default, the first event fired.
    Public Event InitializeBindings( _
     ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised once per CustomValidationAttribute on a property; handlers write IsValid,
    ''' MessageText, HelpText and OverRideOtherValidation into the ByRef args, and ValidateControl
    ''' reads them back afterwards.
    ''' </summary>
    Public Event PerformCustomValidation( _
     ByVal sender As Object, ByRef e As CustomValidationEventArgs)
    ''' <summary>
    ''' Raised by ValidateControl when the binding field has no matching public property on the
    ''' object it reached.
    ''' </summary>
    Public Event PropertyNotFound( _
     ByVal sender As Object, ByVal e As PropertyNotFoundEventArgs)
    ''' <summary>
    ''' Raised by ShowValidationErrors before its dialog; setting CancelDialog on the args
    ''' suppresses the dialog but not the True result.
    ''' </summary>
    Public Event BeforeShowValidationErrors(ByVal sender As Object, ByVal e As ZenriNix.ShowValidationEventArgs)
#End Region

#Region "Declarations"
    ''' <summary>
    ''' When True, assigning DMBindableObject validates every bound control straight after
    ''' InitializeBindings, so icons appear before the user edits anything.
    ''' </summary>
    Public Property ValidateOnLoad As Boolean = True

    ''' <summary>
    ''' The getter reads only the error provider; the setter keeps the error and warning providers
    ''' in step.
    ''' </summary>
    Public Property BlinkStyle As ErrorBlinkStyle
        Get
            Return _ErrProvider.BlinkStyle
        End Get
        Set(value As ErrorBlinkStyle)
            _ErrProvider.BlinkStyle = value
            _WarnProvider.BlinkStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Two providers let an error and a warning carry different icons and messages beside the same
    ''' control at the same time.
    ''' </summary>
    Private _ErrProvider As New ErrorProvider
    Private _WarnProvider As New ErrorProvider
    ''' <summary>
    ''' The bound business object; every Binding made in AddBinding points at it, and
    ''' ValidateControl reflects over it to find the rules.
    ''' </summary>
    Private _INotifyPropertyChangedObject As System.ComponentModel.INotifyPropertyChanged 'No data, just a reference to the datacode objects
    ''' <summary>
    ''' Maps each bound control (key) to the control that receives its error or warning icon
    ''' (value): the label passed to AddBinding, or the control itself.
    ''' </summary>
    Private _ControlHash As New Hashtable
    ''' <summary>
    ''' Reentry guard for ForceRevalidation, so rules that themselves force revalidation do not
    ''' start another round.
    ''' </summary>
    Private _ForcingValidation As Boolean = False
    Private _StopStyle As StopStyleEnum = StopStyleEnum.StopSign
    ''' <summary>
    ''' Set while FormatAsImage handles a missing or unreadable picture and reset at the end of that
    ''' same call.
    ''' </summary>
    Private _IsUnavailableImage As Boolean = False
    Private _BlinkStyle As ErrorBlinkStyle = ErrorBlinkStyle.BlinkIfDifferentError

    Public Enum FormatStyleEnum
        None
        Currency
        Picture
        CurrencyNoDecimal
    End Enum
    Public Enum StopStyleEnum
        StopHand
        StopSign
        ErrorCircle
    End Enum


    ''' <summary>
    ''' Setting the style swaps the error provider's icon to the matching resource; the warning
    ''' provider's icon is unaffected.
    ''' </summary>
    Public Property StopStyle() As StopStyleEnum
        Get
            Return _StopStyle
        End Get
        Set(Value As StopStyleEnum)
            _StopStyle = Value
            Select Case _StopStyle
                Case StopStyleEnum.StopHand
                    _ErrProvider.Icon = My.Resources.StopHand
                Case StopStyleEnum.StopSign
                    _ErrProvider.Icon = My.Resources.StopSign
                Case StopStyleEnum.ErrorCircle
                    _ErrProvider.Icon = My.Resources.ErrorCircle
            End Select
        End Set
    End Property

#End Region

#Region "DM Object Handling"

    ''' <summary>
    ''' Convenience constructor: runs the normal setup, then assigns the object through
    ''' DMBindableObject so the whole bind-and-validate sequence runs.
    ''' </summary>
    Public Sub New(INotifyPropertyChangedObject As System.ComponentModel.INotifyPropertyChanged)
        Me.New
        Me.DMBindableObject = INotifyPropertyChangedObject
    End Sub

    ''' <summary>
    ''' Assigning this property drives the lifecycle: old bindings are cleared, the new object is
    ''' stored and watched, InitializeBindings is raised so handlers can call AddBinding, and, if
    ''' ValidateOnLoad is set, all bound controls are validated.
    ''' </summary>
    <DefaultValue(GetType(System.ComponentModel.INotifyPropertyChanged), Nothing)> _
    Public Property DMBindableObject As System.ComponentModel.INotifyPropertyChanged
        Get
            Return _INotifyPropertyChangedObject
        End Get
        Set(Value As System.ComponentModel.INotifyPropertyChanged)
            _WarnProvider.Icon = My.Resources.WarningSmall
            'Remove current bindings
            RemoveBindings()
            ' The old object is no longer watched, so it neither raises DataChanged nor keeps this
            ' manager alive; this also keeps a reassignment of the same object from subscribing
            ' twice.
            If _INotifyPropertyChangedObject IsNot Nothing Then RemoveHandler _INotifyPropertyChangedObject.PropertyChanged, AddressOf DMBindableObjectPropertyChanged
            _INotifyPropertyChangedObject = Value
            If (Not _INotifyPropertyChangedObject Is Nothing) Then
                'Watch for changes
                AddHandler _INotifyPropertyChangedObject.PropertyChanged, AddressOf DMBindableObjectPropertyChanged
                ' Handlers must add their bindings here, because AddBinding binds to the object
                ' already stored in the field above.
                RaiseEvent InitializeBindings(Me, New EventArgs)


                ' Validation runs after InitializeBindings so _ControlHash already holds the new
                ' controls; with ValidateOnLoad False no icons appear until a control is left or
                ' RefreshValidation is called.
                If _ValidateOnLoad Then
                    'Refresh the errorprovider
                    GetValidationErrors()
                End If


            End If

        End Set
    End Property

    ''' <summary>
    ''' Clears every binding on the tracked controls and stops validating them when they are left,
    ''' then forgets them, so a later AddBinding for the same control does not hit a duplicate key
    ''' in the Hashtable. The label controls keep their own bindings.
    ''' </summary>
    Private Sub RemoveBindings()
        For Each Ctl As Control In _ControlHash.Keys
            Ctl.DataBindings.Clear()
            RemoveHandler Ctl.Validated, AddressOf Control_Validated
        Next
        _ControlHash.Clear()
    End Sub

    ''' <summary>
    ''' Public so it can be hooked as a PropertyChanged handler; it only relays the property name
    ''' through DataChanged.
    ''' </summary>
    Public Sub DMBindableObjectPropertyChanged(Sender As Object, e As PropertyChangedEventArgs)
        RaiseEvent DataChanged(e.PropertyName)
    End Sub
#End Region

#Region "Data Binding"

    ''' <summary>
    ''' The shorter overloads all funnel into the five-argument AddBinding, defaulting to no label,
    ''' no formatting and the control's Text property.
    ''' </summary>
    Public Sub AddBinding(FieldName As String, Control As Control)
        AddBinding(FieldName, Control, Nothing, FormatStyleEnum.None, "Text")
    End Sub

    Public Sub AddBinding(FieldName As String, Control As Control, LabelControl As Control)
        AddBinding(FieldName, Control, LabelControl, FormatStyleEnum.None, "Text")
    End Sub

    Public Sub AddBinding(FieldName As String, Control As Control, LabelControl As Control, PropertyName As String)
        AddBinding(FieldName, Control, LabelControl, FormatStyleEnum.None, PropertyName)
    End Sub

    <Description("Sets the control to bind to the DataClass obect")>
    Public Sub AddBinding(FieldName As String, Control As Control, FormatStyle As FormatStyleEnum)
        AddBinding(FieldName, Control, Nothing, FormatStyle, "Text")
    End Sub

    Public Sub AddBinding(FieldName As String, Control As Control, LabelControl As Control, FormatStyle As FormatStyleEnum)
        AddBinding(FieldName, Control, LabelControl, FormatStyle, "Text")
    End Sub

    ''' <summary>
    ''' Binds one control property to FieldName on the current object, attaches any formatter pair,
    ''' revalidates the control each time it is left, and records which control shows its icon;
    ''' DMBindableObject must already be set.
    ''' </summary>
    Public Sub AddBinding(FieldName As String, Control As Control, LabelControl As Control, FormatStyle As FormatStyleEnum, PropertyName As String)
        ' A Static local in an instance method is kept per DataManager, so BeforeBindingsAttached
        ' fires only on the first AddBinding of each instance, even across later DMBindableObject
        ' assignments.
        Static _BeforeBindingAttached As Boolean
        If Not _BeforeBindingAttached Then
            _BeforeBindingAttached = True
            RaiseEvent BeforeBindingsAttached()
        End If
        ' A default is chosen only when the name is Nothing or empty, which the other overloads
        ' never pass. Example: an empty name with a CheckBox binds its Checked property.
        If PropertyName Is Nothing Or PropertyName = String.Empty Then
            If TypeOf Control Is TextBox Then
                PropertyName = "Text"
            ElseIf TypeOf Control Is CheckBox Then
                PropertyName = "Checked"
            ElseIf TypeOf Control Is DataComboBox Then
                PropertyName = "SelectedValue"
            End If
        End If
        With Control.DataBindings
            ' Clearing first leaves exactly one binding on the control, which ValidateControl
            ' relies on when it reads DataBindings(0).
            .Clear()
            ' FieldName may be a dotted path such as Address.City; ValidateControl later walks the
            ' same path to find the property and its rules.
            Dim b As New Binding(PropertyName, _
                                 _INotifyPropertyChangedObject, FieldName)

            ' Each format style adds a Format and Parse handler pair: Format converts the object
            ' value for display, Parse converts the edited value back; None adds neither.
            Select Case FormatStyle
                Case FormatStyleEnum.Currency
                    AddHandler b.Format, AddressOf BindingFormatter.FormatAsCurrency
                    AddHandler b.Parse, AddressOf BindingFormatter.ParseAsCurrency
                Case FormatStyleEnum.CurrencyNoDecimal
                    AddHandler b.Format, AddressOf BindingFormatter.FormatAsCurrencyNoDecimal
                    AddHandler b.Parse, AddressOf BindingFormatter.ParseAsCurrencyNoDecimal
                Case FormatStyleEnum.Picture
                    AddHandler b.Format, AddressOf FormatAsImage
                    AddHandler b.Parse, AddressOf ParseAsImage
            End Select

            .Add(b)
        End With

        ' Validation runs on Validated, which fires after focus leaves the control and its own
        ' Validating succeeded; the returned errors are discarded and only the icons change.
        AddHandler Control.Validated, AddressOf Control_Validated

        'Add an entry to the HashTable for the Error Provider
        If Not LabelControl Is Nothing Then
            ' Hashtable.Add throws for a control already present, so a control must be removed by
            ' RemoveBinding or a new DMBindableObject before it is bound again.
            _ControlHash.Add(Control, LabelControl)
        Else
            _ControlHash.Add(Control, Control)
        End If

    End Sub

    ''' <summary>
    ''' After this the control is left out of GetValidationErrors and ForceRevalidation, and is no
    ''' longer validated when it is left; removing a control that is not tracked does nothing.
    ''' </summary>
    Public Sub RemoveBinding(Control As Control)
        Control.DataBindings.Clear()
        RemoveHandler Control.Validated, AddressOf Control_Validated
        _ControlHash.Remove(Control)
    End Sub


    ''' <summary>
    ''' Revalidates every bound control for its icon side effects and discards the returned
    ''' collection.
    ''' </summary>
    Public Sub RefreshValidation()
        GetValidationErrors()
    End Sub

    ''' <summary>
    ''' Enumerates over all the Controls in the _ControlHash
    '''   to gather up the validation errors into a ValidationErrors object
    ''' Also calls the ValidateControl method
    ''' </summary>
    Public Function GetValidationErrors() As ValidationErrors
        Dim oValidationErrors As New ValidationErrors
        ' Static per instance; a reentrant call made while a pass is running, such as from a
        ' handler of an event raised inside ValidateControl, returns an empty collection instead
        ' of looping.
        Static _AlreadyValidating As Boolean = False
        If Not _AlreadyValidating Then
            For Each Ctl As Control In _ControlHash.Keys
                _AlreadyValidating = True
                ' ValidateControl runs with its defaults, so icons are updated and only
                ' error-level failures come back; warnings show as icons but are not in the
                ' result.
                Dim oValErrsTmp As ValidationErrors = ValidateControl(Ctl)

                For Each oValidationError As ValidationError In oValErrsTmp
                    oValidationErrors.Add(oValidationError)
                Next
            Next
            _AlreadyValidating = False
        End If
        Return oValidationErrors
    End Function

    ''' <summary>
    ''' Returns True when at least one error exists, whether or not the dialog was shown; warnings
    ''' never count because GetValidationErrors leaves them out.
    ''' </summary>
    Public Function ShowValidationErrors() As Boolean
        Dim ValidationErrors As ValidationErrors = GetValidationErrors()
        Dim e As New ShowValidationEventArgs(ValidationErrors)
        RaiseEvent BeforeShowValidationErrors(Me, e)
        If ValidationErrors.Count > 0 Then
            If Not e.CancelDialog Then
                Dim frmValidationErrors As New frmValidationErrors
                frmValidationErrors.InitializeErrors(ValidationErrors)
                frmValidationErrors.ShowDialog()
            End If
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Evaluates every DataValidationAttribute on the property bound to Control against its current
    ''' value, clears and then sets the error and warning icons on the control's label, and returns
    ''' the failures; errors are always returned, warnings only when IncludeWarnings is True.
    ''' </summary>
    Private Function ValidateControl(Control As Control, Optional ShowErrProvider As Boolean = True, Optional IncludeWarnings As Boolean = False) As ValidationErrors
        Dim bIsValid As Boolean = False
        Dim DataObject As Object = _INotifyPropertyChangedObject
        Dim DataType As Type = DataObject.GetType
        Dim oDataValidationAttribute As DataValidationAttribute
        Dim oDataValidationAttributes As DataValidationAttribute()
        Dim sValue As String
        Dim oValidationError As ValidationError = Nothing
        Dim oValidationErrors As New ValidationErrors

        'Get the label for the control we use for
        'ShowMessageBox events and may use for the Error Providers
        Dim oCtlLabel As Control = _ControlHash(Control)
        ' A Hashtable lookup of a missing key gives Nothing, so an untracked control falls back to
        ' showing its own icon.
        If oCtlLabel Is Nothing Then
            oCtlLabel = Control
        End If

        'Clear any error or warning from the ErrorProviers
        _ErrProvider.SetError(oCtlLabel, String.Empty)
        ' Both icons are cleared first so a value that now passes loses its old message; a failing
        ' rule below sets it again.
        _WarnProvider.SetError(oCtlLabel, String.Empty)

        With Control

            'Get the USEFUL details from the control
            'bind point, drill into DataObject 
            'get attributes
            'validate bound instance
            Dim sBindMember As String = .DataBindings(0).BindingMemberInfo.BindingMember
            ' BindingMember holds the full path (Address.City) and BindingField only its last
            ' segment (City).
            Dim sBindInstance As String = .DataBindings(0).BindingMemberInfo.BindingField
            Dim sPropertyName As String = String.Empty
            Dim DataProperty As PropertyInfo
            'Iterate through and find the instance
            ' and drill into it
            Dim sNames As String() = Split(sBindMember, ".")

            ' Walks every segment but the last, replacing DataObject and DataType with the nested
            ' object. Example: Address.City splits into Address and City; the loop runs once for i
            ' = 0, reading Address from the bound object, and City is then looked up on that
            ' address object. A nested object that is Nothing is left Nothing and its declared type
            ' is used, so its fields validate as empty.
            If sNames.Length > 1 Then
                Dim i As Integer
                For i = 0 To sNames.Length - 2
                    sPropertyName = sNames(i)
                    DataProperty = DataType.GetProperty(sPropertyName)
                    If DataObject IsNot Nothing Then DataObject = DataProperty.GetValue(DataObject, Nothing)
                    DataType = If(DataObject Is Nothing, DataProperty.PropertyType, DataObject.GetType)
                Next
            End If

            'Now get the property details (type and attributes)
            DataProperty = DataType.GetProperty(sBindInstance)
            ' Rules come from the final property; if it is missing, PropertyNotFound is raised and
            ' an empty collection is returned.
            If Not DataProperty Is Nothing Then
                oDataValidationAttributes = _
                         CType(DataProperty.GetCustomAttributes( _
                         GetType(DataValidationAttribute), _
                         False), DataValidationAttribute())
                If oDataValidationAttributes.Length > 0 Then

                    'Property has at least one validaiton rule and should be scrutinized really close like.
                    For Each oDataValidationAttribute In oDataValidationAttributes
                        'Evaluate the current property value against the current DVA instance
                        sValue = If(DataObject Is Nothing, Nothing, DataProperty.GetValue(DataObject, Nothing)?.ToString)

                        If sValue Is Nothing Then
                            sValue = String.Empty
                        End If

                        ' Custom rules are decided by PerformCustomValidation handlers, and the
                        ' texts they write are copied back onto the attribute so the messages
                        ' below use them.
                        If TypeOf oDataValidationAttribute Is CustomValidationAttribute Then
                            Dim args As New CustomValidationEventArgs(DataObject, sBindInstance, sValue, oDataValidationAttribute.MessageText, oDataValidationAttribute.HelpText)
                            RaiseEvent PerformCustomValidation(Me, args)
                            bIsValid = args.IsValid
                            oDataValidationAttribute.MessageText = args.MessageText
                            oDataValidationAttribute.HelpText = args.HelpText
                            ' A passing custom rule with OverRideOtherValidation discards the
                            ' failures already collected for this property and skips its remaining
                            ' rules, including any ForceRevalidation on this one.
                            If bIsValid And args.OverRideOtherValidation Then
                                oValidationErrors.Clear()
                                Exit For
                            End If
                        Else
                            ' Other rules judge the value as a string, produced by ToString above.
                            bIsValid = oDataValidationAttribute.IsValid(sValue)
                        End If

                        If Not bIsValid Then
                            Dim sBindInstanceVE As String = sBindInstance
                            ' For nested bindings the error is reported under the full path,
                            ' Address.City rather than City, keeping it apart from a City property
                            ' on the root object.
                            If (sNames.Length > 1) Then
                                sBindInstanceVE = sBindMember
                            End If
                            ' Each failing rule overwrites the provider text, so with several
                            ' failures the icon shows the last message of each kind, while the
                            ' returned collection holds every error.
                            If oDataValidationAttribute.WarningType = DataValidationAttribute.WarningTypeEnum.Error Then
                                _ErrProvider.SetError(oCtlLabel, oDataValidationAttribute.MessageText)
                                oValidationError = New ValidationError(sBindInstanceVE, oDataValidationAttribute.MessageText, oDataValidationAttribute.HelpText)
                            Else
                                _WarnProvider.SetError(oCtlLabel, oDataValidationAttribute.MessageText)
                                If IncludeWarnings Then
                                    oValidationError = New ValidationError(sBindInstanceVE, oDataValidationAttribute.MessageText, oDataValidationAttribute.HelpText)
                                End If
                            End If
                        End If
                        If Not oValidationError Is Nothing Then
                            oValidationErrors.Add(oValidationError)
                        End If
                        ' Reset so a passing rule after a failing one does not add the previous
                        ' error again.
                        oValidationError = Nothing
                        ' A rule can make other fields depend on this one; all other bound
                        ' controls are revalidated, whatever this rule's result.
                        If oDataValidationAttribute.ForceRevalidation Then
                            ForceRevalidation(Control)
                        End If
                    Next
                End If
            Else
                RaiseEvent PropertyNotFound(Me, New PropertyNotFoundEventArgs(sBindInstance))
            End If


        End With
        Return oValidationErrors
    End Function

    ''' <summary>
    ''' Revalidates every bound control except the one that triggered it; the flag stops the nested
    ''' ValidateControl calls from starting another round when their own rules also force
    ''' revalidation.
    ''' </summary>
    Private Sub ForceRevalidation(Control As Control)
        If Not _ForcingValidation Then
            _ForcingValidation = True
            Dim Ctl As Control
            For Each Ctl In _ControlHash.Keys
                If Ctl IsNot Control Then
                    ValidateControl(Ctl)
                End If
            Next
            _ForcingValidation = False
        End If
    End Sub


    ''' <summary>
    ''' Handler for the Validated event attached in AddBinding; Sender is the bound control itself,
    ''' so its own rules run and its icons refresh.
    ''' </summary>
    Private Sub Control_Validated(Sender As Object, e As EventArgs)
        ValidateControl(Sender)
    End Sub

#End Region

#Region "Common casting for formatting and parsing"

    ''' <summary>
    ''' Format handler for Picture bindings: turns the bound byte array into an Image for display.
    ''' More than 10 bytes is decoded from a memory stream; 10 or fewer, or Nothing, raises
    ''' PictureNotFound and shows the handler's DefaultImage or else a blank 1 by 1 bitmap.
    ''' </summary>
    Public Sub FormatAsImage(sender As Object, e As ConvertEventArgs)
        'cast e.Value to your desired type
        Dim ByteArray() As Byte
        Dim DefaultImage As Image = Nothing

        If e.DesiredType Is GetType(System.Drawing.Image) Then
            Try
                ByteArray = CType(e.Value, Byte())
                If ByteArray IsNot Nothing AndAlso ByteArray.Length > 10 Then
                    ' The stream stays open: the image reads from it for as long as the image lives.
                    Dim byteStream As New MemoryStream(ByteArray)
                    e.Value = Image.FromStream(byteStream)
                Else
                    _IsUnavailableImage = True
                    RaiseEvent PictureNotFound(Me, DefaultImage)
                    If DefaultImage IsNot Nothing Then
                        e.Value = DefaultImage
                    Else
                        e.Value = New Bitmap(1, 1)
                    End If
                End If
            Catch ex As Exception
                ' A failed cast or undecodable bytes also raise PictureNotFound; without a
                ' DefaultImage, e.Value is left as it arrived.
                _IsUnavailableImage = True
                RaiseEvent PictureNotFound(Me, DefaultImage)
                If DefaultImage IsNot Nothing Then
                    e.Value = DefaultImage
                End If
            End Try
        End If
        _IsUnavailableImage = False
    End Sub

    ''' <summary>
    ''' Parse handler for Picture bindings: saves the displayed Image in its own raw format into a
    ''' memory stream and passes the bytes back; it is skipped while _IsUnavailableImage is set, and
    ''' any failure is only written to the console, leaving e.Value unchanged.
    ''' </summary>
    Public Sub ParseAsImage(sender As Object,
                         e As ConvertEventArgs)
        'cast e.Value to your desired type
        If Not _IsUnavailableImage Then
            If e.DesiredType Is GetType(Byte()) Then
                Try
                    Dim mstream As New MemoryStream()
                    Dim curimage As Image = CType(e.Value, Image)
                    curimage.Save(mstream, curimage.RawFormat)
                    e.Value = mstream.ToArray()
                Catch exception As Exception
                    Console.WriteLine(exception.Message)
                End Try
            End If
        End If
    End Sub
#End Region

End Class

#Region "DataManagerDesigner"
''' <summary>
''' Design-time designer that adds an About verb to the component's menu in the Windows Forms
''' designer.
''' </summary>
Public Class DataManagerDesigner
    Inherits System.ComponentModel.Design.ComponentDesigner

    Private _Verbs As DesignerVerbCollection


    Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
        Get
            ' The verb collection is built on first request and cached, so the designer gets the
            ' same verb instances each time.
            If _Verbs Is Nothing Then
                _Verbs = New DesignerVerbCollection
                _Verbs.Add(New DesignerVerb("About", New EventHandler(AddressOf OnShowAbout)))
            End If
            Return _Verbs
        End Get
    End Property

    Private Sub OnShowAbout(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("ZenriNix Trinkets" & vbCrLf & "Created by Morgan Tate", MsgBoxStyle.Information, "About")
    End Sub

    Private Function GetPropertyByName(ByVal propName As String) As PropertyDescriptor
        Return GetPropertyByName(Me.Component, propName)
    End Function

    ''' <summary>
    ''' Looks up a property descriptor by name on the component and throws ArgumentException naming
    ''' PropName when none matches.
    ''' </summary>
    Private Function GetPropertyByName(ByVal Component As IComponent, ByVal PropName As String) As PropertyDescriptor
        Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(Component)(PropName)
        If prop Is Nothing Then
            Throw New ArgumentException("Matching DataManager property not found!", PropName)
        End If
        Return prop
    End Function


End Class
#End Region
