Namespace UI.Pages

''' <summary>
''' UserRoles/ShowUserRolesPage.aspx?UserRoles=key: one user role, with links to its user and
''' project and the edit button (all in UserRolesRecordControl).
''' </summary>
Partial Public Class ShowUserRolesPage
    Inherits BaseApplicationPage

    Protected WithEvents UserRolesRecordControl As CMSPro.UI.Controls.ShowUserRolesPage.UserRolesRecordControl
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    ''' <summary>
    ''' Authorization comes first on every request. Only the first GET and a ChildWindowPostBack
    ''' load data; other postbacks leave it to the record control.
    ''' </summary>
    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData()
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            ' Reloads the record and rebinds the whole page, as on the first GET.
            LoadData()
        End If
    End Sub

    ''' <summary>
    ''' One transaction wraps the load and the bind. Errors show as a browser alert instead of
    ''' failing the page, and EndTransaction always runs.
    ''' </summary>
    Public Sub LoadData()
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            Me.UserRolesRecordControl.LoadData()
            Me.DataBind()
        Catch ex As Exception
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
    End Sub

End Class

End Namespace
