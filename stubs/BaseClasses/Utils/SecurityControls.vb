' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' The signed-in user is kept by the application in the session (see BaseClasses.Security.SessionKeys):
'   Session("UserID")  = the user's id (String)
'   Session("RoleIDs") = the user's role ids (String(), RoleID values from UserRoles)
' A role entry "*" (or a list containing it) admits everyone; entries may hold several ids
' separated by ";" or ",".
Imports BaseClasses.Security

Namespace BaseClasses.Utils

    Public Class SecurityControls

        ''' <summary>True if the signed-in user has one of the roles.</summary>
        Public Shared Function IsUserInRole(ByVal context As HttpContext, ByVal roles As IList) As Boolean
            If roles Is Nothing OrElse roles.Count = 0 Then Return True
            Dim wanted As New BaseClasses.Collections.CaseInsensitiveStringList()
            For Each r As Object In roles
                For Each part As String In Convert.ToString(r).Split(";"c, ","c)
                    If part.Trim() <> "" Then wanted.Add(part.Trim())
                Next
            Next
            If wanted.ContainsText("*") Then Return True
            If context Is Nothing OrElse context.Session Is Nothing Then Return False
            Dim userRoles As String() = TryCast(context.Session(SessionKeys.RoleIDs), String())
            If userRoles Is Nothing Then Return False
            For Each role As String In userRoles
                If role IsNot Nothing AndAlso wanted.ContainsText(role.Trim()) Then Return True
            Next
            Return False
        End Function
    End Class

End Namespace
