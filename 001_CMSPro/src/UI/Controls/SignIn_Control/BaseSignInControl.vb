Imports BaseClasses
Imports BaseClasses.Utils
Imports CMSPro.Business

Namespace UI.Controls.SignIn_Control

''' <summary>
''' The sign-in user control: checks the user name and password against Users through the
''' identity interface of the users table, and keeps the signed-in user where
''' BaseApplicationPage and SecurityControls read it: Session("UserID") and Session("RoleIDs").
''' Session("DefaultProjectID") is the project of the user's first UserRoles row.
''' </summary>
Public Class BaseSignInControl
    Inherits System.Web.UI.UserControl

    Protected Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        AddHandler Me.SignInButton.Click, AddressOf SignInButton_Click
    End Sub

    Public ReadOnly Property UserName() As System.Web.UI.WebControls.TextBox
        Get
            Return CType(Me.FindControl("UserName"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property Password() As System.Web.UI.WebControls.TextBox
        Get
            Return CType(Me.FindControl("Password"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property SignInButton() As System.Web.UI.WebControls.Button
        Get
            Return CType(Me.FindControl("SignInButton"), System.Web.UI.WebControls.Button)
        End Get
    End Property

    Public ReadOnly Property Message() As System.Web.UI.WebControls.Label
        Get
            Return CType(Me.FindControl("Message"), System.Web.UI.WebControls.Label)
        End Get
    End Property

    Public Overridable Sub SignInButton_Click(ByVal sender As Object, ByVal args As EventArgs)
        ' An empty field signs nobody in: an empty password would otherwise match no filter at all.
        If Me.UserName.Text.Trim() = "" OrElse Me.Password.Text = "" Then
            Me.Message.Text = "Please enter your user name and password."
            Return
        End If
        Try
            DbUtils.StartTransaction()
            Dim users As ArrayList = UsersTable.Instance.GetRecordList(Me.UserName.Text.Trim(), Me.Password.Text, Nothing, Nothing, BaseClasses.Data.BaseTable.MIN_PAGE_NUMBER, BaseClasses.Data.BaseTable.MIN_BATCH_SIZE)
            If users.Count = 0 Then
                Me.Message.Text = "The user name or password is not correct."
                Return
            End If
            Dim user As IUserIdentityRecord = CType(users(0), IUserIdentityRecord)
            Session("UserID") = user.GetUserId()
            Session("RoleIDs") = user.GetUserRoles()
            Dim wc As New WhereClause()
            wc.iAND(UserRolesTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, user.GetUserId())
            Dim orderBy As New OrderBy(False, True)
            orderBy.Add(UserRolesTable.UserRoleID, OrderByItem.OrderDir.Asc)
            Dim roles() As UserRolesRecord = UserRolesTable.GetRecords(wc, orderBy, 0, 1)
            If roles.Length > 0 Then
                Session("DefaultProjectID") = roles(0).ProjectID.ToString()
            Else
                Session.Remove("DefaultProjectID")
            End If
        Catch ex As Exception
            Me.Message.Text = ex.Message
            Return
        Finally
            DbUtils.EndTransaction()
        End Try
        Dim target As String = Request.QueryString("RedirectUrl")
        ' Only a page of this site ("/path", not "//host" or "/\host"): no redirect to other sites.
        If String.IsNullOrEmpty(target) OrElse Not target.StartsWith("/") OrElse _
           (target.Length > 1 AndAlso (target(1) = "/"c OrElse target(1) = "\"c)) Then
            target = "~/Projects/ShowProjectsTablePage.aspx"
        End If
        Response.Redirect(target)
    End Sub

End Class

End Namespace
