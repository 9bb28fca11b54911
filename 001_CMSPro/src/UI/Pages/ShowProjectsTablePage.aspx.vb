Imports BaseClasses.Utils

Namespace UI.Pages

''' <summary>
''' Projects/ShowProjectsTablePage.aspx: the list of projects (sort, paging, New, and each row's
''' view, edit and delete). The controls do the work; the page loads them on the first GET.
''' </summary>
Partial Public Class ShowProjectsTablePage
    Inherits BaseApplicationPage

    Protected WithEvents ProjectsTableControl As CMSPro.UI.Controls.ShowProjectsTablePage.ProjectsTableControl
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

    Public Sub LoadData()
        Try
            DbUtils.StartTransaction()
            Me.ProjectsTableControl.LoadData()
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
