Namespace UI.Pages

''' <summary>
''' users/ShowUsersPage.aspx?Users=&lt;key&gt;: a user with his role assignments and the content
''' sections he owns, links to their projects, and the edit button.
''' </summary>
Partial Public Class ShowUsersPage
    Inherits BaseApplicationPage

    Protected WithEvents UsersRecordControl As CMSPro.UI.Controls.ShowUsersPage.UsersRecordControl
    Protected WithEvents UserRolesTableControl As CMSPro.UI.Controls.ShowUsersPage.UserRolesTableControl
    Protected WithEvents ContentSectionsTableControl As CMSPro.UI.Controls.ShowUsersPage.ContentSectionsTableControl
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    ''' <summary>
    ''' Authorization runs on every request. The first GET and a ChildWindowPostBack both call
    ''' LoadData; other postbacks leave the controls to their own state.
    ''' </summary>
    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData()
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            LoadData()
        End If
    End Sub

    ''' <summary>
    ''' The user record loads before the two tables. All three reads and the page bind share one
    ''' transaction. A failure becomes a browser alert, and EndTransaction runs in Finally.
    ''' </summary>
    Public Sub LoadData()
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            Me.UsersRecordControl.LoadData()
            Me.UserRolesTableControl.LoadData()
            Me.ContentSectionsTableControl.LoadData()
            ' DataBind comes after all three loads, so every control binds the data just read.
            Me.DataBind()
        Catch ex As Exception
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
    End Sub

    ''' <summary>
    ''' The whole value behind this page's rollover (a section name cut short), as GenerateCode's.
    ''' </summary>
    <System.Web.Services.WebMethod()> _
    Public Shared Function GetRecordFieldValue(ByVal tableName As String, ByVal recordID As String, ByVal columnName As String, ByVal title As String, ByVal persist As Boolean, ByVal popupWindowHeight As Integer, ByVal popupWindowWidth As Integer, ByVal popupWindowScrollBar As Boolean) As Object()
        ' A shared page method with no page instance behind it. Every argument goes unchanged to
        ' GetRecordFieldValue_Base, and its array is returned as is.
        Return GetRecordFieldValue_Base(tableName, recordID, columnName, title, persist, popupWindowHeight, popupWindowWidth, popupWindowScrollBar)
    End Function

End Class

End Namespace
