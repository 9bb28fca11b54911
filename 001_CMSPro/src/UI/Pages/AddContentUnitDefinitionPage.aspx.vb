Imports BaseClasses.Utils

Namespace UI.Pages

''' <summary>
''' ContentUnitDefinition/AddContentUnitDefinitionPage.aspx: a new content unit definition with
''' its content lines. Save stores the definition, then its lines, in one transaction and goes on
''' to the Edit page of the new definition (where the Generate code button is).
''' </summary>
Partial Public Class AddContentUnitDefinitionPage
    Inherits BaseApplicationPage

    Protected WithEvents ContentUnitDefinitionRecordControl As CMSPro.UI.Controls.AddContentUnitDefinitionPage.ContentUnitDefinitionRecordControl
    Protected WithEvents ContentUnitTableControl As CMSPro.UI.Controls.AddContentUnitDefinitionPage.ContentUnitTableControl
    Protected WithEvents SaveButton As CMSPro.UI.ThemeButton
    Protected WithEvents CancelButton As CMSPro.UI.ThemeButton
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Handlers are attached during Init, so they are in place when the postback's click events
        ' are raised.
        AddHandler SaveButton.Button.Click, AddressOf SaveButton_Click
        AddHandler CancelButton.Button.Click, AddressOf CancelButton_Click
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' GetAuthorizedRoles is not overridden in this class, so the base page decides which roles
        ' may add definitions.
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData()
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            ' After the popup posts back, only DataBind runs: unlike the sections page, neither
            ' LoadData nor GetUIData is called here.
            Try
                DbUtils.StartTransaction()
                Me.DataBind()
            Catch ex As Exception
                MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
            Finally
                DbUtils.EndTransaction()
            End Try
        End If
    End Sub

    Public Sub LoadData()
        Try
            ' Both controls load inside one transaction, which Finally ends even if a load throws.
            DbUtils.StartTransaction()
            ' The definition first: the lines table asks it for its record.
            ContentUnitDefinitionRecordControl.LoadData()
            ContentUnitTableControl.LoadData()
            Me.DataBind()
        Catch ex As Exception
            MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            DbUtils.EndTransaction()
        End Try
    End Sub

    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.IsValid Then
            Return
        End If
        ' After saving, the braces token is passed through the record control's ModifyRedirectUrl
        ' and then the page's, inside the same transaction.
        Dim url As String = "EditContentUnitDefinitionPage.aspx?ContentUnitDefinition={ContentUnitDefinitionRecordControl:FV:ContentUnitDefinitionID}"
        ' The Catch block clears this flag instead of returning, so the redirect happens only
        ' after Finally has ended the transaction, and only when nothing threw.
        Dim shouldRedirect As Boolean = True
        Try
            DbUtils.StartTransaction()
            ' On a refresh nothing is saved, but the URL is still built and the page still
            ' redirects.
            If Not Me.IsPageRefresh Then
                ' The lines copy the definition's new id, so the definition is saved first.
                ContentUnitDefinitionRecordControl.SaveData()
                ContentUnitTableControl.SaveData()
            End If
            url = ContentUnitDefinitionRecordControl.ModifyRedirectUrl(url, "", False)
            url = Me.ModifyRedirectUrl(url, "", False)
            Me.CommitTransaction(sender)
        Catch ex As Exception
            Me.RollBackTransaction(sender)
            shouldRedirect = False
            Me.ErrorOnPage = True
            MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
            DbUtils.EndTransaction()
        End Try
        If shouldRedirect Then
            ' This is set only after a successful save, just before the page leaves.
            Me.ShouldSaveControlsToSession = True
            Me.Response.Redirect(url)
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Cancel saves nothing and goes to the section list, the same page the sections page
        ' returns to.
        Me.Response.Redirect("../ContentSections/ShowContentSectionsTablePage.aspx")
    End Sub

End Class

End Namespace
