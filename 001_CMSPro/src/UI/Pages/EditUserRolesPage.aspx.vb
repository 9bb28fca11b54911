Namespace UI.Pages

''' <summary>
''' UserRoles/EditUserRolesPage.aspx?UserRoles=key: changes a user role. Save and Cancel
''' return to the list.
''' </summary>
Partial Public Class EditUserRolesPage
    Inherits BaseApplicationPage

    Protected WithEvents UserRolesRecordControl As CMSPro.UI.Controls.EditUserRolesPage.UserRolesRecordControl
    Protected WithEvents SaveButton As CMSPro.UI.ThemeButton
    Protected WithEvents CancelButton As CMSPro.UI.ThemeButton
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    ''' <summary>
    ''' Relative, so the redirect resolves it in this page's folder. Both buttons return here,
    ''' whatever page the user came from.
    ''' </summary>
    Private Const ListUrl As String = "ShowUserRolesTablePage.aspx"

    ''' <summary>
    ''' At Init so the handlers exist before the postback's click events fire. Cancel posts back
    ''' without running the validators.
    ''' </summary>
    Protected Overridable Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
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
            ' A "+" popup added a user or project: refill the lists, keeping what was chosen.
            Try
                ' LoadData rereads the record and its lists, then GetUIData lays the posted
                ' choices over them. The other order would let the reload overwrite the user's
                ' selections. Only the record control is rebound, not the whole page.
                BaseClasses.Utils.DbUtils.StartTransaction()
                Me.UserRolesRecordControl.LoadData()
                Me.UserRolesRecordControl.GetUIData()
                Me.UserRolesRecordControl.DataBind()
            Catch ex As Exception
                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
            Finally
                BaseClasses.Utils.DbUtils.EndTransaction()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Used on the first GET. One transaction covers the load and the bind. A failure becomes a
    ''' browser alert, while EndTransaction still runs in Finally.
    ''' </summary>
    Public Sub LoadData()
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            Me.UserRolesRecordControl.LoadData()
            Me.DataBind()
        Catch ex As Exception
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
    End Sub

    Public Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The required-field validators have already run; their messages show in the summary.
        If Not Me.IsValid Then Return
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            ' A refreshed save post writes nothing again, but it still commits and redirects to
            ' the list.
            If Not Me.IsPageRefresh Then
                Me.UserRolesRecordControl.SaveData()
            End If
            Me.CommitTransaction(sender)
        Catch ex As Exception
            Me.RollBackTransaction(sender)
            Me.ErrorOnPage = True
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            ' Returns after the rollback so the page stays with the entered values and the alert.
            ' The Finally block still ends the transaction.
            Return
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
        Me.ShouldSaveControlsToSession = True
        ' Reached only after a commit. The redirect sits outside the Try so its request-ending
        ' exception is not treated as a save error.
        Me.Response.Redirect(ListUrl)
    End Sub

    ''' <summary>
    ''' Sets ShouldSaveControlsToSession as Save does, but writes nothing and opens no transaction.
    ''' </summary>
    Public Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShouldSaveControlsToSession = True
        Me.Response.Redirect(ListUrl)
    End Sub

End Class

End Namespace
