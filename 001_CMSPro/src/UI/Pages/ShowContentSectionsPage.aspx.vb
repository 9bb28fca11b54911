Namespace UI.Pages

''' <summary>
''' ContentSections/ShowContentSectionsPage.aspx?ContentSections=key: a section with links to its
''' project and owner, its edit button, and its content unit definitions (whose edit buttons open
''' the content editor).
''' </summary>
Partial Public Class ShowContentSectionsPage
    Inherits BaseApplicationPage

    Protected WithEvents ContentSectionsRecordControl As CMSPro.UI.Controls.ShowContentSectionsPage.ContentSectionsRecordControl
    Protected WithEvents ContentUnitDefinitionTableControl As CMSPro.UI.Controls.ShowContentSectionsPage.ContentUnitDefinitionTableControl
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    ''' <summary>
    ''' Authorization runs on every request. The first GET and a ChildWindowPostBack both call
    ''' LoadData; other postbacks do no reload here, so the controls keep their own state.
    ''' </summary>
    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData()
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            ' A full LoadData, not only a DataBind, so both the section and its definitions are
            ' read again.
            LoadData()
        End If
    End Sub

    ''' <summary>The section first: the definitions table is filtered by its record.</summary>
    Public Sub LoadData()
        Try
            ' Both loads and the bind share one transaction. Any failure becomes a browser alert,
            ' and EndTransaction runs in Finally either way.
            BaseClasses.Utils.DbUtils.StartTransaction()
            Me.ContentSectionsRecordControl.LoadData()
            Me.ContentUnitDefinitionTableControl.LoadData()
            Me.DataBind()
        Catch ex As Exception
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
    End Sub

    ''' <summary>
    ''' A page method the browser calls with no page instance behind it, so it sees no controls or
    ''' view state. It passes every argument unchanged to GetRecordFieldValue_Base and returns that
    ''' array as is.
    ''' </summary>
    <System.Web.Services.WebMethod()> _
    Public Shared Function GetRecordFieldValue(ByVal tableName As String, ByVal recordID As String, ByVal columnName As String, ByVal title As String, ByVal persist As Boolean, ByVal popupWindowHeight As Integer, ByVal popupWindowWidth As Integer, ByVal popupWindowScrollBar As Boolean) As Object()
        Return GetRecordFieldValue_Base(tableName, recordID, columnName, title, persist, popupWindowHeight, popupWindowWidth, popupWindowScrollBar)
    End Function

End Class

End Namespace
