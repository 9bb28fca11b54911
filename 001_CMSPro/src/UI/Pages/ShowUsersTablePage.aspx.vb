Namespace UI.Pages

''' <summary>
''' users/ShowUsersTablePage.aspx: the users list (search with completions, sort, paging, New,
''' delete of the checked rows, each row's view, edit and delete).
''' </summary>
Partial Public Class ShowUsersTablePage
    Inherits BaseApplicationPage

    Protected WithEvents UsersTableControl As CMSPro.UI.Controls.ShowUsersTablePage.UsersTableControl
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData()
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            LoadData()
        End If
    End Sub

    Public Sub LoadData()
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            Me.UsersTableControl.LoadData()
            Me.DataBind()
        Catch ex As Exception
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
    End Sub

#Region "Ajax Methods"

    ''' <summary>
    ''' The whole value behind this page's rollover (a full name cut short in the list), as GenerateCode's.
    ''' </summary>
    <System.Web.Services.WebMethod()> _
    Public Shared Function GetRecordFieldValue(ByVal tableName As String, ByVal recordID As String, ByVal columnName As String, ByVal title As String, ByVal persist As Boolean, ByVal popupWindowHeight As Integer, ByVal popupWindowWidth As Integer, ByVal popupWindowScrollBar As Boolean) As Object()
        Return GetRecordFieldValue_Base(tableName, recordID, columnName, title, persist, popupWindowHeight, popupWindowWidth, popupWindowScrollBar)
    End Function

    ''' <summary>
    ''' Completions for the search box (Shared/CMSPro.js CMSProAutoComplete): the table control's
    ''' suggestions from full names and user names, for a signed-in user. The control reads the
    ''' session.
    ''' </summary>
    <System.Web.Services.WebMethod(EnableSession:=True)> _
    Public Shared Function GetAutoCompletionList_UsersSearchArea(ByVal prefixText As String, ByVal count As Integer) As String()
        If System.Web.HttpContext.Current.Session("UserID") Is Nothing Then
            Return New String() {}
        End If
        Return New CMSPro.UI.Controls.ShowUsersTablePage.UsersTableControl().GetAutoCompletionList_UsersSearchArea(prefixText, count)
    End Function

#End Region

End Class

End Namespace
