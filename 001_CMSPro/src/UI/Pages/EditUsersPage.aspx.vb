Namespace UI.Pages

''' <summary>
''' users/EditUsersPage.aspx?Users=&lt;key&gt;: change a user and his role rows. Save stores the
''' user, then deletes the rows marked for deletion and stores the others; Cancel drops all
''' changes, the marked deletes too. A blank password leaves the stored one (the password box is
''' a password field, which the record control does not save when empty).
''' </summary>
Partial Public Class EditUsersPage
    Inherits BaseApplicationPage

    Protected WithEvents UsersRecordControl As CMSPro.UI.Controls.EditUsersPage.UsersRecordControl
    Protected WithEvents UserRolesTableControl As CMSPro.UI.Controls.EditUsersPage.UserRolesTableControl
    Protected WithEvents SaveButton As CMSPro.UI.ThemeButton
    Protected WithEvents CancelButton As CMSPro.UI.ThemeButton
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    Protected Overridable Sub Page_InitializeEventHandlers(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        AddHandler Me.SaveButton.Button.Click, AddressOf SaveButton_Click
        Me.CancelButton.Button.CausesValidation = False
        AddHandler Me.CancelButton.Button.Click, AddressOf CancelButton_Click
    End Sub

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData()
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            ' A popup added a project: the role rows reload their lists.
            Me.UserRolesTableControl.DataChanged = True
        End If
    End Sub

    Public Sub LoadData()
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            Me.UsersRecordControl.LoadData()
            Me.UserRolesTableControl.LoadData()
            Me.DataBind()
        Catch ex As Exception
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
    End Sub

    Public Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The required-field validators have run; their messages show in the summary.
        If Not Me.IsValid Then Return
        Dim saved As Boolean = False
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            If Not Me.IsPageRefresh Then
                Me.UsersRecordControl.SaveData()
                Me.UserRolesTableControl.SaveData()
            End If
            Me.CommitTransaction(sender)
            saved = True
        Catch ex As Exception
            Me.RollBackTransaction(sender)
            Me.ErrorOnPage = True
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
        If saved Then
            Me.ShouldSaveControlsToSession = True
            Me.Response.Redirect("ShowUsersTablePage.aspx")
        End If
    End Sub

    Public Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Response.Redirect("ShowUsersTablePage.aspx")
    End Sub

End Class

End Namespace
