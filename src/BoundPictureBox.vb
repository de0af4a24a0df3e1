Option Strict On
Option Explicit On

Imports System.Drawing
Public Class BoundPictureBox
    Inherits PictureBox

    ''' <summary>
    ''' If the resource cannot be loaded, the default error image stays in place and construction
    ''' still succeeds.
    ''' </summary>
    Sub New()
        Try
            Me.ErrorImage = My.Resources.NoImage
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shadows the base Image so that assigning a picture through this type also pushes it back to
    ''' the first data binding's source.
    ''' </summary>
    Public Shadows Property Image() As Image
        Get
            Return MyBase.Image
        End Get
        Set(ByVal value As Image)
            MyBase.Image = value

            ' Prevent reentrancy because updating the binding
            ' could trigger a reload of the image in some cases
            If value Is Me.ErrorImage Then Exit Property
            ' A Static local keeps its value between calls on this instance, so a nested set that
            ' happens while WriteValue runs only assigns the image; it is cleared even when
            ' WriteValue throws.
            Static IsReentrant As Boolean = False
            If Not IsReentrant Then
                IsReentrant = True
                Try
                    If DataBindings.Count > 0 Then
                        DataBindings.Item(0).WriteValue()
                    End If
                Finally
                    IsReentrant = False
                End Try
            End If
        End Set
    End Property

End Class
