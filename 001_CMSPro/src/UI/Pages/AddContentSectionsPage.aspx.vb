Namespace UI.Pages

''' <summary>
''' ContentSections/AddContentSectionsPage.aspx: adds a section with its owner to the current
''' project (Session("DefaultProjectID")). Save stores it and goes back to the section list;
''' Cancel goes back without storing.
''' </summary>
Partial Public Class AddContentSectionsPage
    Inherits BaseApplicationPage

    ''' <summary>
    ''' This is a relative URL, so it resolves from the page's own folder; both Save and Cancel
    ''' return here.
    ''' </summary>
    Private Const LIST_URL As String = "../ContentSections/ShowContentSectionsTablePage.aspx"

    Protected WithEvents ContentSectionsRecordControl As CMSPro.UI.Controls.AddContentSectionsPage.ContentSectionsRecordControl
    Protected WithEvents SaveButton As CMSPro.UI.ThemeButton
    Protected WithEvents CancelButton As CMSPro.UI.ThemeButton
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    ''' <summary>Only the roles that get the list's New button add sections.</summary>
    Public Overrides Function GetAuthorizedRoles() As String
        ' Page_Load passes this semicolon-separated string to Authorize on every request.
        Return "1;2"
    End Function

    Protected Overridable Sub Page_InitializeEventHandlers(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        AddHandler Me.SaveButton.Button.Click, AddressOf SaveButton_Click
        AddHandler Me.CancelButton.Button.Click, AddressOf CancelButton_Click
        ' Cancel skips validation, so a half-filled form can still be left.
        Me.CancelButton.Button.CausesValidation = False
    End Sub

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Authorization runs on postbacks too, and before any data is loaded.
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData(False)
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            ' A user was added in the popup: refill the owner list, keeping what was entered.
            LoadData(True)
        End If
    End Sub

    ''' <summary>
    ''' With keepInput True, the record control is reloaded and then GetUIData reads the posted
    ''' values back, so the owner list is refreshed without losing what was typed; DataBind then
    ''' rebinds the whole page.
    ''' </summary>
    Public Sub LoadData(ByVal keepInput As Boolean)
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            Me.ContentSectionsRecordControl.LoadData()
            If keepInput Then Me.ContentSectionsRecordControl.GetUIData()
            Me.DataBind()
        Catch ex As Exception
            ' Load errors are shown as a script alert instead of being thrown, and the Finally
            ' block still ends the transaction.
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
    End Sub

    Public Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' If validation fails, nothing is saved and the page redisplays with its validation
        ' summary.
        If Not Me.IsValid Then
            Return
        End If
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            ' On a refreshed postback SaveData is skipped, so the section is not stored twice, but
            ' the page still commits and redirects as after a normal save.
            If Not Me.IsPageRefresh Then
                Me.ContentSectionsRecordControl.SaveData()
            End If
            Me.CommitTransaction(sender)
        Catch ex As Exception
            ' On failure the page rolls back, sets ErrorOnPage and returns with an alert, so the
            ' redirect below runs only after a commit.
            Me.RollBackTransaction(sender)
            Me.ErrorOnPage = True
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Return
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
        Me.Response.Redirect(LIST_URL)
    End Sub

    Public Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Response.Redirect(LIST_URL)
    End Sub

End Class

End Namespace
