Namespace Attributes
    ''' <summary>
    ''' Has no members, so only its presence on a target can signal anything.
    ''' </summary>
    Public Class SecurityCheckAttribute
        Inherits Attribute

    End Class
End Namespace
