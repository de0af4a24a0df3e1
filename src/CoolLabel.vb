Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing

''' <summary>
''' Adds two context-menu verbs for CoolLabel in the forms designer. Both handlers DirectCast the
''' designed control to CoolLabel, so this designer must only be attached to that type.
''' </summary>
Public Class CoolLabelDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

#Region " New and Initialize "

    Public Overrides ReadOnly Property Verbs() As System.ComponentModel.Design.DesignerVerbCollection
        Get
            ' The verb collection is built on the first request and the same instance is returned
            ' afterwards.
            If _Verbs Is Nothing Then
                _Verbs = New DesignerVerbCollection
                _Verbs.Add(New DesignerVerb("Change Name", AddressOf OnChangeName))
                _Verbs.Add(New DesignerVerb("Replicate Colors", AddressOf OnReplicateColors))
            End If
            Return _Verbs
        End Get
    End Property
    Private _Verbs As DesignerVerbCollection
#End Region

#Region " Change Name Functionality "

    ''' <summary>
    ''' Renames the label after its related control: a related control named txtCity gives
    ''' CoolLabeltxtCity. Setting the name through the property descriptor lets the designer record
    ''' the change. With no related control, nothing happens.
    ''' </summary>
    Private Sub OnChangeName(ByVal sender As Object, ByVal e As EventArgs)
        Dim CurrentLabel As CoolLabel = DirectCast(MyBase.Control, CoolLabel)

        If Not CurrentLabel.RelatedControl Is Nothing Then
            Dim NewName As String = "CoolLabel" & CurrentLabel.RelatedControl.Name
            GetPropertyByName("Name").SetValue(MyBase.Control, NewName)
        End If

    End Sub

#End Region

#Region " Replicate Colors For all the Labels on the Parent Control "

    ''' <summary>
    ''' Copies this label's colours, font, padding and alignment to every CoolLabel directly inside
    ''' the same parent, including the label itself, then reports the count. Labels in nested
    ''' containers are not reached.
    ''' </summary>
    Private Sub OnReplicateColors(ByVal sender As Object, ByVal e As EventArgs)
        Dim CurrentLabel As CoolLabel = DirectCast(MyBase.Control, CoolLabel)
        Dim Ctl As Control
        Dim Ctr As Integer

        For Each Ctl In CurrentLabel.Parent.Controls
            If TypeOf (Ctl) Is CoolLabel Then
                With DirectCast(Ctl, CoolLabel)
                    ' The count includes the source label, so a parent holding three CoolLabels
                    ' reports 3.
                    Ctr += 1
                    .BackColor = CurrentLabel.BackColor
                    .ForeColor = CurrentLabel.ForeColor

                    .BackColorActive = CurrentLabel.BackColorActive
                    .ForeColorActive = CurrentLabel.ForeColorActive

                    .BackColorHover = CurrentLabel.BackColorHover
                    .ForeColorHover = CurrentLabel.ForeColorHover

                    .Font = CurrentLabel.Font
                    .Padding = CurrentLabel.Padding
                    .TextAlign = CurrentLabel.TextAlign
                End With
            End If
        Next

        MsgBox("Changed " & Ctr.ToString & " controls")
    End Sub

#End Region

#Region " Helper to Find Properties "

    ''' <summary>
    ''' Looks up the property through TypeDescriptor so that properties the designer adds, such as
    ''' Name, are found. An unknown name throws ArgumentException.
    ''' </summary>
    Private Function GetPropertyByName(ByVal propName As String) As PropertyDescriptor
        Dim Prop As PropertyDescriptor

        ' Get the Property
        Prop = TypeDescriptor.GetProperties(Me.Control)(propName)
        If Prop Is Nothing Then
            Throw New ArgumentException("Matching CoolLabel property not found!", propName)
        End If

        Return Prop
    End Function

#End Region

End Class

''' <summary>
''' A label with normal, hover and active colour pairs. It turns active while its related control
''' has focus, and clicking it sends focus to that control.
''' </summary>
<System.ComponentModel.Designer(GetType(CoolLabelDesigner))> _
Public Class CoolLabel
    Inherits System.Windows.Forms.Label

#Region " Private Variables "
    ''' <summary>
    ''' The six colour fields hold three pairs, and SetColors or the hover handler copies one pair
    ''' into the inherited BackColor and ForeColor for display.
    ''' </summary>
    Private _RelatedControl As Control
    Private _BackColorActive As Color = Color.FromArgb(128, 255, 0, 0)
    Private _ForeColorActive As Color = Color.White
    Private _BackColor As Color = Color.FromArgb(72, 128, 128, 255)
    Private _ForeColor As Color = Color.Black
    Private _BackColorHover As Color = Color.FromArgb(128, 255, 255, 0)
    Private _ForeColorHover As Color = Color.Black
    Private _Active As Boolean = False
#End Region

#Region " New "
    ''' <summary>
    ''' No related control is set yet, so this attaches nothing; hookup happens when RelatedControl
    ''' is assigned. The normal colour pair is shown from the start.
    ''' </summary>
    Public Sub New()
        Me.AddEventHandlers()
        Me.SetColors()
    End Sub
#End Region

#Region " Properties "
    <System.ComponentModel.CategoryAttribute("Colors")> _
    Public Property BackColorActive() As Color
        Get
            Return _BackColorActive
        End Get
        Set(ByVal value As Color)
            ' Each colour setter reapplies the normal or active pair for the current state. A
            ' changed hover colour therefore shows only when the mouse next enters.
            _BackColorActive = value
            Me.SetColors()
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Colors")> _
    Public Property ForeColorActive() As Color
        Get
            Return _ForeColorActive
        End Get
        Set(ByVal value As Color)
            _ForeColorActive = value
            Me.SetColors()
        End Set
    End Property

    ''' <summary>
    ''' Overloads hides the inherited BackColor by name, so code and the property grid reach the
    ''' field. The inherited property holds whatever colour was last copied for display.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Colors")> _
    Public Overloads Property BackColor() As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal value As Color)
            _BackColor = value
            Me.SetColors()
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Colors")> _
    Public Overloads Property ForeColor() As Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal value As Color)
            _ForeColor = value
            Me.SetColors()
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Colors")> _
    Public Property BackColorHover() As Color
        Get
            Return _BackColorHover
        End Get
        Set(ByVal value As Color)
            _BackColorHover = value
            Me.SetColors()
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Colors")> _
    Public Property ForeColorHover() As Color
        Get
            Return _ForeColorHover
        End Get
        Set(ByVal value As Color)
            _ForeColorHover = value
            Me.SetColors()
        End Set
    End Property


    <System.ComponentModel.CategoryAttribute("Related Controls")> _
    Public Property RelatedControl() As Control
        Get
            Return _RelatedControl
        End Get
        Set(ByVal value As Control)
            ' Each assignment detaches the handlers from the old control and attaches focus and
            ' hover handlers to the new control through AddEventHandlers.
            If _RelatedControl IsNot Nothing Then
                RemoveHandler _RelatedControl.Enter, AddressOf Me.RelatedControl_Enter
                RemoveHandler _RelatedControl.Leave, AddressOf Me.RelatedControl_Leave
                RemoveHandler _RelatedControl.MouseEnter, AddressOf Me.CoolLabel_MouseEnter
                RemoveHandler _RelatedControl.MouseLeave, AddressOf Me.CoolLabel_MouseLeave
            End If
            _RelatedControl = value
            Me.AddEventHandlers()
        End Set
    End Property

    ''' <summary>
    ''' Can be set from code to force the highlighted look, but the related control's Enter and
    ''' Leave events overwrite it.
    ''' </summary>
    Public Property Active() As Boolean
        Get
            Return _Active
        End Get
        Set(ByVal value As Boolean)
            _Active = value
            Me.SetColors()
        End Set
    End Property

#End Region

#Region " Event Handlers "

    Private Sub AddEventHandlers()
        If _RelatedControl IsNot Nothing Then
            ' Focus entering or leaving the related control toggles Active. Hovering over it
            ' reuses the label's own hover handlers, so the label reacts when the mouse is over
            ' either control.
            AddHandler _RelatedControl.Enter, AddressOf Me.RelatedControl_Enter
            AddHandler _RelatedControl.Leave, AddressOf Me.RelatedControl_Leave
            AddHandler _RelatedControl.MouseEnter, AddressOf Me.CoolLabel_MouseEnter
            AddHandler _RelatedControl.MouseLeave, AddressOf Me.CoolLabel_MouseLeave
        End If
    End Sub

#End Region

#Region " Methods "
    Private Sub SetColors()

        ' Active wins over normal. Hover colours are never chosen here, so calling this also ends
        ' any hover look.
        If _Active Then
            MyBase.BackColor = _BackColorActive
            MyBase.ForeColor = _ForeColorActive
        Else
            MyBase.BackColor = _BackColor
            MyBase.ForeColor = _ForeColor
        End If
    End Sub
#End Region

#Region " Related Control Events "
    Private Sub RelatedControl_Enter(ByVal Sender As Object, ByVal e As System.EventArgs)
        ' Sets the field and reapplies colours directly, which has the same effect as the Active
        ' setter.
        _Active = True
        Me.SetColors()
    End Sub

    Private Sub RelatedControl_Leave(ByVal Sender As Object, ByVal e As System.EventArgs)
        _Active = False
        Me.SetColors()
    End Sub
#End Region

#Region " Label Mouse and Click "

    Private Sub CoolLabel_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If _RelatedControl IsNot Nothing Then
            ' Moving focus raises the related control's Enter event, which in turn makes the label
            ' active.
            Me.RelatedControl.Focus()
        End If
    End Sub

    Private Sub CoolLabel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Hover colours are skipped while active so the focus highlight stays visible under the
        ' mouse.
        If Not (_Active) Then
            MyBase.BackColor = _BackColorHover
            MyBase.ForeColor = _ForeColorHover
        End If
    End Sub

    Private Sub CoolLabel_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' Restores the active or normal pair according to the current state.
        Me.SetColors()
    End Sub
#End Region

End Class
