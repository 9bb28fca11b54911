' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' The callers import these namespaces but use nothing from them; each holds one small type.

Namespace BaseClasses.Client
    ''' <summary>Folder of the site's client script.</summary>
    Public NotInheritable Class ClientScriptFolder
        Public Const Path As String = "~/Shared/"
    End Class
End Namespace

Namespace BaseClasses.Security
    ''' <summary>Session keys under which the application keeps the signed-in user.</summary>
    Public NotInheritable Class SessionKeys
        Public Const UserID As String = "UserID"
        Public Const RoleIDs As String = "RoleIDs"
    End Class
End Namespace

Namespace BaseClasses.Collections
    ''' <summary>A list of strings compared without regard to case.</summary>
    Public Class CaseInsensitiveStringList
        Inherits System.Collections.Generic.List(Of String)

        Public Function ContainsText(ByVal s As String) As Boolean
            For Each x As String In Me
                If String.Equals(x, s, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function
    End Class
End Namespace
