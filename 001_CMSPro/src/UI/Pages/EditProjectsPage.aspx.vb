Imports BaseClasses.Utils

Namespace UI.Pages

''' <summary>
''' Projects/EditProjectsPage.aspx?Projects=&lt;key&gt;: change a project. Save stores it (the
''' record control refuses a save over a change made meanwhile) and, like Cancel, goes back to the
''' page the user came from (the list or the project's view), else to the list.
''' </summary>
Partial Public Class EditProjectsPage
    Inherits BaseApplicationPage

    ''' <summary>
    ''' The record control holds the project's fields; this page only calls its LoadData and
    ''' SaveData, each inside a transaction.
    ''' </summary>
    Protected WithEvents ProjectsRecordControl As CMSPro.UI.Controls.EditProjectsPage.ProjectsRecordControl
    Protected WithEvents SaveButton As CMSPro.UI.ThemeButton
    Protected WithEvents CancelButton As CMSPro.UI.ThemeButton
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    ''' <summary>
    ''' Runs at Init so both click handlers are attached before ASP.NET raises the postback's button
    ''' events. Cancel skips validation so an invalid form can still be left.
    ''' </summary>
    Protected Overridable Sub Page_InitializeEventHandlers(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        AddHandler Me.SaveButton.Button.Click, AddressOf SaveButton_Click
        AddHandler Me.CancelButton.Button.Click, AddressOf CancelButton_Click
        Me.CancelButton.Button.CausesValidation = False
    End Sub

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Checked on every request, postbacks included, before anything is read.
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            ' The page that sent the user here, when it is another page of this site.
            Dim referrer As System.Uri = Me.Request.UrlReferrer
            ' The referrer must have the same authority (host and port) and a different path.
            ' Coming from ShowProjectsPage.aspx?Projects=5 on this host stores its path and query.
            ' A link from another host, or a reload of this page, is ignored. Only the first GET
            ' records it, since a postback's referrer is this page itself, and ViewState carries
            ' the value across postbacks.
            If referrer IsNot Nothing AndAlso referrer.Authority = Me.Request.Url.Authority AndAlso _
               referrer.AbsolutePath <> Me.Request.Url.AbsolutePath Then
                Me.ViewState("ReturnUrl") = referrer.PathAndQuery
            End If
            LoadData()
        End If
    End Sub

    Public Sub LoadData()
        Try
            DbUtils.StartTransaction()
            Me.ProjectsRecordControl.LoadData()
            Me.DataBind()
        Catch ex As Exception
            MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            DbUtils.EndTransaction()
        End Try
    End Sub

    Public Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.IsValid Then
            Return
        End If
        Try
            DbUtils.StartTransaction()
            ' A refreshed save post writes nothing again, but the commit and the redirect still
            ' happen.
            If Not Me.IsPageRefresh Then
                Me.ProjectsRecordControl.SaveData()
            End If
            Me.CommitTransaction(sender)
        Catch ex As Exception
            Me.RollBackTransaction(sender)
            Me.ErrorOnPage = True
            MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Return
        Finally
            DbUtils.EndTransaction()
        End Try
        Me.ShouldSaveControlsToSession = True
        ' Outside the Try, so the exception Response.Redirect uses to end the request is not
        ' caught as a save failure. A failed save has already returned here, keeping the user's
        ' input.
        Me.Response.Redirect(Me.ReturnUrl())
    End Sub

    Public Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Response.Redirect(Me.ReturnUrl())
    End Sub

    Private Function ReturnUrl() As String
        ' This is Nothing when no referrer was stored, and the list page is used instead. The
        ' redirect resolves that relative name in this page's folder.
        Dim url As String = CType(Me.ViewState("ReturnUrl"), String)
        If String.IsNullOrEmpty(url) Then
            url = "ShowProjectsTablePage.aspx"
        End If
        Return url
    End Function

End Class

End Namespace
