Imports System
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Public Class AlphaEditor
    Inherits UITypeEditor

    Private _Value As Integer

    ''' <summary>
    ''' Asks the property grid to show this editor as a drop-down under the property rather than as
    ''' a modal dialog.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As _
        ITypeDescriptorContext) As UITypeEditorEditStyle

        Return UITypeEditorEditStyle.DropDown
    End Function

    Private Sub trkAlphaLevel_Scroll(ByVal sender As Object, ByVal e As EventArgs)
        _Value = CType(sender, TrackBar).Value
    End Sub

    Public Overrides Function EditValue(ByVal context _
                As ITypeDescriptorContext, _
                ByVal provider As System.IServiceProvider, _
                ByVal value As Object) As Object
        ' Only Byte properties are edited; a value of any other type is handed back unchanged.
        If Not value.GetType Is GetType(Byte) Then Return value

        Dim svc As IWindowsFormsEditorService = _
            CType(provider.GetService( _
                GetType(IWindowsFormsEditorService)), _
                IWindowsFormsEditorService)

        ' Without the editor service the original value is returned. DropDownControl blocks until
        ' the drop-down closes, so the slider position at that moment becomes the new value.
        If Not svc Is Nothing Then
            Dim slider As New AlphaColorSlider
            slider.Value = Convert.ToByte(value)
            svc.DropDownControl(slider)
            Return slider.Value
        End If
        Return value
    End Function
End Class
