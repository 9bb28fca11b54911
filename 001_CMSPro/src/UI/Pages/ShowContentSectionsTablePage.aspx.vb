Namespace UI.Pages

''' <summary>
''' ContentSections/ShowContentSectionsTablePage.aspx: the sections of the current project
''' (Session("DefaultProjectID")) with search, sort, paging, New and each row's view, edit and
''' delete. The search box gets completions through GetAutoCompletionList_ContentSectionsSearchArea.
''' </summary>
Partial Public Class ShowContentSectionsTablePage
    Inherits BaseApplicationPage

    Protected WithEvents ContentSectionsTableControl As CMSPro.UI.Controls.ShowContentSectionsTablePage.ContentSectionsTableControl
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        ' The search box offers completions in an HTML datalist (Shared/CMSPro.js).
        Me.ClientScript.RegisterStartupScript(GetType(ShowContentSectionsTablePage), "AutoComplete", _
            "CMSProAutoComplete('" & Me.ContentSectionsTableControl.ContentSectionsSearchArea.ClientID & "', 'GetAutoCompletionList_ContentSectionsSearchArea', 10);", True)
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData()
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            Try
                BaseClasses.Utils.DbUtils.StartTransaction()
                Me.ContentSectionsTableControl.LoadData()
                Me.DataBind()
            Catch ex As Exception
                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
            Finally
                BaseClasses.Utils.DbUtils.EndTransaction()
            End Try
        End If
    End Sub

    Public Sub LoadData()
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            Me.ContentSectionsTableControl.LoadData()
            Me.DataBind()
        Catch ex As Exception
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
    End Sub

    ''' <summary>
    ''' Section names for the search box: those with a word starting with prefixText, at most count,
    ''' as the table control finds them. Nothing for a visitor who is not signed in.
    ''' </summary>
    <System.Web.Services.WebMethod(EnableSession:=True)> _
    Public Shared Function GetAutoCompletionList_ContentSectionsSearchArea(ByVal prefixText As String, ByVal count As Integer) As String()
        If New CurrentUserUtils().GetUserID() = "" Then
            Return New String() {}
        End If
        Return New CMSPro.UI.Controls.ShowContentSectionsTablePage.ContentSectionsTableControl().GetAutoCompletionList_ContentSectionsSearchArea(prefixText, count)
    End Function

    <System.Web.Services.WebMethod()> _
    Public Shared Function GetRecordFieldValue(ByVal tableName As String, ByVal recordID As String, ByVal columnName As String, ByVal title As String, ByVal persist As Boolean, ByVal popupWindowHeight As Integer, ByVal popupWindowWidth As Integer, ByVal popupWindowScrollBar As Boolean) As Object()
        Return GetRecordFieldValue_Base(tableName, recordID, columnName, title, persist, popupWindowHeight, popupWindowWidth, popupWindowScrollBar)
    End Function

End Class

End Namespace
