Imports BaseClasses.Utils

Namespace UI.Pages

''' <summary>
''' Projects/AddProjectsPage.aspx: a new project (with ?Projects=&lt;key&gt; a copy of that one).
''' Opened as a popup by the "+" link of another form (?Target=&lt;UniqueID of the opener's project
''' list&gt;&amp;DFKA=ProjectName), Save puts the new project into that list and closes the window.
''' </summary>
Partial Public Class AddProjectsPage
    Inherits BaseApplicationPage

    Private Const LIST_URL As String = "ShowProjectsTablePage.aspx"

    Protected WithEvents ProjectsRecordControl As CMSPro.UI.Controls.AddProjectsPage.ProjectsRecordControl
    Protected WithEvents SaveButton As CMSPro.UI.ThemeButton
    Protected WithEvents CancelButton As CMSPro.UI.ThemeButton
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    ''' <summary>
    ''' Only the roles that see the list's New button (ProjectsNewButton, role 1) add projects.
    ''' </summary>
    Public Overrides Function GetAuthorizedRoles() As String
        Return "1"
    End Function

    Protected Overridable Sub Page_InitializeEventHandlers(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        AddHandler Me.SaveButton.Button.Click, AddressOf SaveButton_Click
        AddHandler Me.CancelButton.Button.Click, AddressOf CancelButton_Click
        Me.CancelButton.Button.CausesValidation = False
    End Sub

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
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

    ''' <summary>
    ''' Stores the project (the validators refuse an empty name or URL), then goes back to the
    ''' list, or in popup mode hands the new project to the opener and closes.
    ''' </summary>
    Public Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.IsValid Then
            Return
        End If
        Try
            DbUtils.StartTransaction()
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
        If Me.IsPopup() Then
            Me.PutIntoOpenersList(Me.ProjectsRecordControl.DataSource)
            Me.CloseWindow(True)
        Else
            Me.ShouldSaveControlsToSession = True
            Me.Response.Redirect(LIST_URL)
        End If
    End Sub

    Public Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IsPopup() Then
            Me.CloseWindow(True)
        Else
            Me.Response.Redirect(LIST_URL)
        End If
    End Sub

    Private Function IsPopup() As Boolean
        Return Not String.IsNullOrEmpty(Me.Request.QueryString("Target"))
    End Function

    ' Adds the saved project to the opener's list named by Target (value ProjectID, text the DFKA
    ' column, as the lists show projects) and selects it.
    Private Sub PutIntoOpenersList(ByVal rec As CMSPro.Business.ProjectsRecord)
        If rec Is Nothing OrElse Not rec.IsCreated Then
            Return
        End If
        Dim text As Object = Nothing
        Try
            text = rec.EvaluateExpression("FV:" & Me.Request.QueryString("DFKA"))
        Catch ex As Exception
        End Try
        If text Is Nothing Then
            text = rec.Format(CMSPro.Business.ProjectsTable.ProjectName)
        End If
        Dim js As String = "(function (target, value, text) { var w = window.opener;" & _
            " if (!w || w.closed) return; var list = w.document.getElementsByName(target)[0];" & _
            " if (!list || !list.options) return; var o = w.document.createElement('option');" & _
            " o.value = value; o.text = text; list.options.add(o); list.value = value; })(" & _
            System.Web.HttpUtility.JavaScriptStringEncode(Me.Request.QueryString("Target"), True) & ", " & _
            System.Web.HttpUtility.JavaScriptStringEncode(rec.ProjectID.ToString(), True) & ", " & _
            System.Web.HttpUtility.JavaScriptStringEncode(text.ToString(), True) & ");"
        Me.ClientScript.RegisterStartupScript(GetType(AddProjectsPage), "PutIntoOpenersList", js, True)
    End Sub

End Class

End Namespace
