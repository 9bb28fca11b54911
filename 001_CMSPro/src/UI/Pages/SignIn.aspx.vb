Namespace UI.Pages

''' <summary>
''' security/SignIn.aspx: hosts the sign-in user control and is open to everyone.
''' </summary>
Partial Public Class SignIn
    Inherits BaseApplicationPage

    Public Overrides Function GetAuthorizedRoles() As String
        Return ""
    End Function

End Class

End Namespace
