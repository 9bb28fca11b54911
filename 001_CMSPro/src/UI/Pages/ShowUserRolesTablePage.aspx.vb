Namespace UI.Pages

''' <summary>
''' UserRoles/ShowUserRolesTablePage.aspx: every user role, with sort, paging, a New button and
''' each row's view, edit, copy and delete (all in UserRolesTableControl).
''' </summary>
Partial Public Class ShowUserRolesTablePage
    Inherits BaseApplicationPage

    Protected WithEvents UserRolesTableControl As CMSPro.UI.Controls.ShowUserRolesTablePage.UserRolesTableControl
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    ''' <summary>
    ''' Authorization is checked on each request before anything loads. Data is read only on the
    ''' first GET and on a ChildWindowPostBack.
    ''' </summary>
    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            LoadData()
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            ' The same full reload as the first GET, so the list is reread rather than merely
            ' rebound.
            LoadData()
        End If
    End Sub

    ''' <summary>
    ''' The table control reads its rows inside one transaction, then the page binds. A failure is
    ''' shown as a browser alert, and EndTransaction runs in Finally.
    ''' </summary>
    Public Sub LoadData()
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            Me.UserRolesTableControl.LoadData()
            Me.DataBind()
        Catch ex As Exception
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
    End Sub

End Class

End Namespace
