Option Explicit On
Option Strict On

Imports System.ComponentModel


''' <summary>
''' A combo box whose whole selected item is written by reflection into a property of the first
''' binding's data source when a choice is committed.
''' </summary>
Public Class DataComboBox
    Inherits System.Windows.Forms.ComboBox

#Region "Private Variables"
    Private _DataField As String = String.Empty
    Private _InstantFeedBack As Boolean = False
    Private _ObjectField As String = String.Empty
#End Region

#Region "Public Properties"
    Public Property InstantFeedBack() As Boolean
        Get
            Return _InstantFeedBack
        End Get
        Set(ByVal value As Boolean)
            _InstantFeedBack = value
        End Set
    End Property
    <Description("This is the field from the database that is linked to the Combo, such as AdminCompanyID")> _
    Public Property DataField() As String
        Get
            Return Me._DataField
        End Get
        Set(ByVal value As String)
            ' ValueMember is filled with the field, and DisplayMember with Description, only while
            ' they are still empty. Values set before DataField are kept. DisplayMember goes first,
            ' since ListControl copies a new ValueMember into an empty DisplayMember.
            Me._DataField = value
            If Me.DisplayMember = String.Empty Then Me.DisplayMember = "Description"
            If Me.ValueMember = String.Empty Then Me.ValueMember = value
        End Set
    End Property

    <Description("This refers to the actual related Object in the class and not just the ID, such as AdminCompany object in a Treaty Object")> _
    Public Property ObjectField() As String
        Get
            Return Me._ObjectField
        End Get
        Set(ByVal value As String)
            ' Names the data-source property that receives the whole selected item. While it is
            ' empty, commit and Delete handling do nothing.
            Me._ObjectField = value
        End Set
    End Property
#End Region

#Region "Public Methods"

    Private Sub EndCurrentEdit()
        Me.DataBindings.Item(0).BindingManagerBase.EndCurrentEdit()
    End Sub


    ''' <summary>
    ''' Update the underlying base object with the new changes
    ''' </summary>
    ''' <remarks></remarks>
    <Description("Update the underlying base object with the new changes")> _
    Private Sub UpdateBoundObject()
        ' Uses only the first binding. The property named by ObjectField is looked up on the
        ' runtime type of Binding.DataSource itself and set to SelectedItem. Any failure, such as
        ' a missing property or a mismatched type, is written to the console and thrown on to the
        ' caller, since the object was not updated.
        If Me._ObjectField.Length > 0 And Me.DataBindings.Count > 0 Then
            Dim Binding As Binding = Me.DataBindings.Item(0)
            Dim BindingSource As Object = Binding.DataSource
            Dim ObjectType As Type = BindingSource.GetType
            Try
                With Me
                    Dim Value As Object = .SelectedItem
                    Dim PropInfo As System.Reflection.PropertyInfo = ObjectType.GetProperty(Me.ObjectField)
                    PropInfo.SetValue(BindingSource, Value, Nothing)
                End With
            Catch ex As Exception
                Console.Write(ex.Message)
                Throw
            End Try
        End If
    End Sub


#End Region

#Region "Private Methods"
    ''' <summary>
    ''' SelectionChangeCommitted fires for user choices, not when SelectedIndex is set in code, so
    ''' programmatic changes do not write back through this path.
    ''' </summary>
    Private Sub DataComboBox_SelectionChangeCommitted(ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles Me.SelectionChangeCommitted
        Me.CommitChanges()
    End Sub

    Private Sub CommitChanges()

        If (Me._ObjectField.Length > 0) Then Me.UpdateBoundObject()
    End Sub

    ''' <summary>
    ''' A related object counts as optional only when its property on the data source type carries
    ''' RelatedObjectOptionalAttribute. Without bindings or a matching property, the field is
    ''' treated as mandatory.
    ''' </summary>
    Public Function IsFieldOptional() As Boolean
        Dim ObjectType As Type

        If Me.DataBindings.Count > 0 Then
            Dim Binding As Binding = Me.DataBindings.Item(0)
            Dim BindingSource As Object = Binding.DataSource
            ObjectType = BindingSource.GetType

            ' Determine if the Field as a Related Object is Mandatory or Optional
            ' Make the Related Object Not Mandatory.  Put this Attribute on the 
            ' Object Properties of the dervied Class from the VOBase Class
            Dim PropInfo As System.Reflection.PropertyInfo = ObjectType.GetProperty(Me.ObjectField)
            If Not PropInfo Is Nothing Then
                Dim [Optional] As Boolean = (PropInfo.GetCustomAttributes(GetType(ZenriNix.Attributes.Misc.RelatedObjectOptionalAttribute), False).Length > 0)
                Return [Optional]
            End If
        End If
        Return False
    End Function

    Private Sub DataComboBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Delete clears the choice only for an optional object field that has a selection. Nothing
        ' is then written into the object property, and e.Handled marks the key as dealt with.
        If e.KeyCode = Keys.Delete And Me.ObjectField.Length > 0 AndAlso (Me.IsFieldOptional() And Me.SelectedIndex > -1) Then
            ' Just want to clear the selection
            ' Clear the Value
            If Me.Items.Count > 0 Then Me.SelectedIndex = 0
            Me.SelectedIndex = -1
            Me.UpdateBoundObject()
            e.Handled = True
        End If
    End Sub

    Private Sub DataComboBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Clearing the bindings on disposal detaches the combo from its data source's binding
        ' manager.
        Me.DataBindings.Clear()
    End Sub

    Private Sub DataComboBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        ' Check that the text is valid.
        If (Me.DropDownStyle = ComboBoxStyle.DropDown) Then
            ' In DropDown style, the typed text is matched exactly but case-insensitively, so
            ' typing north selects North. No match gives index -1, and the commit then writes
            ' Nothing to the object property.
            Me.SelectedIndex = Me.FindStringExact(Me.Text)
            Me.CommitChanges()
        End If
    End Sub

#End Region

    Private Sub DataComboBox_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextUpdate
    End Sub


End Class
