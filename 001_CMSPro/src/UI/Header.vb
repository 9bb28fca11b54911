Imports System.Web.UI.WebControls

Namespace UI

''' <summary>
''' The page header (Shared/Header.ascx): site title, the signed-in user with a sign-out link,
''' and the page-wide client script Shared/CMSPro.js.
''' </summary>
Public Class Header
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' The handler is attached during Init, before postback events are raised, so the click reaches
    ''' SignOut_Click; header markup without "SignOut" simply gets no handler.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        Dim signOut As LinkButton = CType(Me.FindControl("SignOut"), LinkButton)
        If signOut IsNot Nothing Then
            AddHandler signOut.Click, AddressOf SignOut_Click
        End If
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Registering under the Header type with the key "CMSPro.js" means the page emits this
        ' script include only once.
        Me.Page.ClientScript.RegisterClientScriptInclude(GetType(Header), "CMSPro.js", Me.ResolveUrl("~/Shared/CMSPro.js"))
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Runs at PreRender, after this request's event handlers, so it reads the session as those
    ''' handlers left it.
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        Dim userId As String = ""
        Dim session As System.Web.SessionState.HttpSessionState = System.Web.HttpContext.Current.Session
        ' With no session or no "UserID", userId stays empty, which blanks the text and hides the
        ' sign-out link.
        If session IsNot Nothing AndAlso session("UserID") IsNot Nothing Then
            userId = session("UserID").ToString()
        End If
        Dim signedInUser As Literal = CType(Me.FindControl("SignedInUser"), Literal)
        If signedInUser IsNot Nothing Then
            signedInUser.Text = ""
            If userId <> "" Then
                ' The Literal writes its text unencoded, so the name is HTML-encoded before it
                ' goes into the page.
                signedInUser.Text = "Signed in as " & System.Web.HttpUtility.HtmlEncode(GetUserDisplayName(userId))
            End If
        End If
        Dim signOut As LinkButton = CType(Me.FindControl("SignOut"), LinkButton)
        If signOut IsNot Nothing Then
            signOut.Visible = (userId <> "")
        End If
        MyBase.OnPreRender(e)
    End Sub

    ' The full name of the user (his user name when it is empty, his id when he cannot be read).
    Private Shared Function GetUserDisplayName(ByVal userId As String) As String
        Dim name As String = userId
        ' Any exception from the read is swallowed here, so the header still renders with the id.
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            Dim rec As CMSPro.Business.UsersRecord = CMSPro.Business.UsersTable.GetRecord(userId, False)
            If rec IsNot Nothing Then
                If rec.fullname IsNot Nothing AndAlso rec.fullname.Trim() <> "" Then
                    name = rec.fullname
                ElseIf rec.UserName0 IsNot Nothing AndAlso rec.UserName0.Trim() <> "" Then
                    name = rec.UserName0
                End If
            End If
        Catch ex As System.Exception
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
        Return name
    End Function

    ' Forgets the signed-in user and goes to the sign-in page.
    Private Sub SignOut_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Clear empties the session at once, so nothing read later in this request finds a user;
        ' Abandon then ends the session itself.
        Me.Session.Clear()
        Me.Session.Abandon()
        Me.Response.Redirect(Me.ResolveUrl("~/security/SignIn.aspx"))
    End Sub

End Class
End Namespace
