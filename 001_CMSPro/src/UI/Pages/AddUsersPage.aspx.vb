Namespace UI.Pages

''' <summary>
''' users/AddUsersPage.aspx: a new user with role rows, saved together. Opened as a popup by the
''' "+" link of another form (?Target=&lt;UniqueID of the opener's user list&gt;&amp;DFKA=&lt;column
''' shown in that list&gt;), Save puts the new user into that list and closes the window.
''' </summary>
Partial Public Class AddUsersPage
    Inherits BaseApplicationPage

    Protected WithEvents UsersRecordControl As CMSPro.UI.Controls.AddUsersPage.UsersRecordControl
    Protected WithEvents UserRolesTableControl As CMSPro.UI.Controls.AddUsersPage.UserRolesTableControl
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
            ' A popup added a project: the role rows reload their lists, keeping what is chosen.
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

    ''' <summary>
    ''' Stores the user, then the role rows with the new user's id, in one transaction; then goes
    ''' back to the list, or in popup mode hands the new user to the opener and closes.
    ''' </summary>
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
        If Not saved Then
            Return
        End If
        If Me.IsPopup() Then
            Me.PutIntoOpenersList(Me.UsersRecordControl.DataSource)
            Me.CloseWindow(True)
        Else
            Me.ShouldSaveControlsToSession = True
            Me.Response.Redirect("ShowUsersTablePage.aspx")
        End If
    End Sub

    Public Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IsPopup() Then
            Me.CloseWindow(True)
        Else
            Me.Response.Redirect("ShowUsersTablePage.aspx")
        End If
    End Sub

    Private Function IsPopup() As Boolean
        Return Not String.IsNullOrEmpty(Me.Request.QueryString("Target"))
    End Function

    ' Adds the saved user to the opener's list named by Target (value UserID, text the DFKA
    ' column) and selects it.
    Private Sub PutIntoOpenersList(ByVal rec As CMSPro.Business.UsersRecord)
        If rec Is Nothing OrElse Not rec.IsCreated Then
            Return
        End If
        Dim text As Object = rec.EvaluateExpression("FV:" & Me.Request.QueryString("DFKA"))
        If text Is Nothing Then
            text = rec.Format(CMSPro.Business.UsersTable.fullname)
        End If
        Dim js As String = "(function (target, value, text) { var w = window.opener;" & _
            " if (!w || w.closed) return; var list = w.document.getElementsByName(target)[0];" & _
            " if (!list || !list.options) return; var o = w.document.createElement('option');" & _
            " o.value = value; o.text = text; list.options.add(o); list.value = value; })(" & _
            System.Web.HttpUtility.JavaScriptStringEncode(Me.Request.QueryString("Target"), True) & ", " & _
            System.Web.HttpUtility.JavaScriptStringEncode(rec.UserId0.ToString(), True) & ", " & _
            System.Web.HttpUtility.JavaScriptStringEncode(text.ToString(), True) & ");"
        Me.ClientScript.RegisterStartupScript(GetType(AddUsersPage), "PutIntoOpenersList", js, True)
    End Sub

End Class

End Namespace
