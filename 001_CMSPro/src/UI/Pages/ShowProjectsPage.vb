Imports BaseClasses.Utils

Namespace Business

''' <summary>
''' Page logic of Projects/ShowProjectsPage.aspx?Projects=&lt;key&gt;, whose code-behind
''' UI.Pages.ShowProjectsPage adds nothing: the project (with its edit button), its content
''' sections and its user roles, the two tables filtered by the project.
''' </summary>
Public Class ShowProjectsPage
    Inherits CMSPro.UI.BaseApplicationPage

    Protected WithEvents ProjectsRecordControl As CMSPro.UI.Controls.ShowProjectsPage.ProjectsRecordControl
    Protected WithEvents ContentSectionsTableControl As CMSPro.UI.Controls.ShowProjectsPage.ContentSectionsTableControl
    Protected WithEvents UserRolesTableControl As CMSPro.UI.Controls.ShowProjectsPage.UserRolesTableControl
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData()
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            ' A popup changed data: reload, as a DataBind alone would empty the tables.
            LoadData()
        End If
    End Sub

    ''' <summary>
    ''' The project first: both tables filter by its ProjectID.
    ''' </summary>
    Public Sub LoadData()
        Try
            DbUtils.StartTransaction()
            Me.ProjectsRecordControl.LoadData()
            Me.ContentSectionsTableControl.LoadData()
            Me.UserRolesTableControl.LoadData()
            Me.DataBind()
        Catch ex As Exception
            MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            DbUtils.EndTransaction()
        End Try
    End Sub

    <System.Web.Services.WebMethod()> _
    Public Shared Function GetRecordFieldValue(ByVal tableName As String, ByVal recordID As String, ByVal columnName As String, ByVal title As String, ByVal persist As Boolean, ByVal popupWindowHeight As Integer, ByVal popupWindowWidth As Integer, ByVal popupWindowScrollBar As Boolean) As Object()
        Return GetRecordFieldValue_Base(tableName, recordID, columnName, title, persist, popupWindowHeight, popupWindowWidth, popupWindowScrollBar)
    End Function

End Class

End Namespace
