Namespace Annotations

    ''' <summary>
    ''' Tells the obfuscator how to treat the type or member it marks: Exclude keeps it out of
    ''' obfuscation, StripAfterObfuscation drops this attribute from the output, and ApplyToMembers
    ''' passes the setting on to the members of the type.
    ''' </summary>
    Public NotInheritable Class ApplicationScopeAttribute
        Inherits Attribute

        Public Property Exclude As Boolean
        Public Property StripAfterObfuscation As Boolean
        Public Property ApplyToMembers As Boolean
    End Class

End Namespace
