' A custom attribute to denote a related object that does not need to load with the parent object.
Namespace Attributes.Misc
    ''' <summary>
    ''' Has no members, and AttributeUsage allows it only on properties.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
     Public Class RelatedObjectOptionalAttribute
        Inherits Attribute

    End Class
End Namespace
