#Region "Imports statements"

Imports System
Imports System.Collections
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils

Imports CMSPro.Business
Imports CMSPro.UI

#End Region

Namespace UI.Controls.ShowUserRolesTablePage

''
' Base class for the UserRolesTableControl control on the ShowUserRolesTablePage page: the list
' of all user roles, with sort, pagination and a New button.
' Do not modify this class. Instead override any method in UserRolesTableControl.
Public Class BaseUserRolesTableControl
        Inherits BaseApplicationTableControl

#Region "Section 1: Do not modify this part."

        ''
        ' Initialize the control. Setup any DataSource events. Restore the sort order.
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
            AddHandler Me.UserRolesPagination.FirstPage.Click, AddressOf UserRolesPagination_FirstPage_Click
            AddHandler Me.UserRolesPagination.LastPage.Click, AddressOf UserRolesPagination_LastPage_Click
            AddHandler Me.UserRolesPagination.NextPage.Click, AddressOf UserRolesPagination_NextPage_Click
            AddHandler Me.UserRolesPagination.PageSizeButton.Click, AddressOf UserRolesPagination_PageSizeButton_Click
            AddHandler Me.UserRolesPagination.PreviousPage.Click, AddressOf UserRolesPagination_PreviousPage_Click
            AddHandler Me.UserIDLabel1.Click, AddressOf UserIDLabel1_Click
            AddHandler Me.RoleIDLabel1.Click, AddressOf RoleIDLabel1_Click
            AddHandler Me.ProjectIDLabel1.Click, AddressOf ProjectIDLabel1_Click
            AddHandler Me.UserRolesNewButton.Click, AddressOf UserRolesNewButton_Click

            ' Setup the sort order.
            If InSession(Me, "Order_By") = True Then
                ' The sort order round-trips as the XML text written by SaveControlsToSession.
                Me.CurrentSortOrder = OrderBy.FromXmlString(GetFromSession(Me, "Order_By", Nothing))
            Else
                Me.CurrentSortOrder = New OrderBy(true, true)
                
            End If

            ' The defaults are 20 rows per page and the first page.
            Me.PageSize = CInt(GetFromSession(Me, "Page_Size", "20"))
            Me.PageIndex = CInt(GetFromSession(Me, "Page_Index", "0"))

            ' The session values are read once and then removed, so they seed the control only on
            ' the first request after they were stored. On a postback, LoadViewState runs after
            ' Init and overrides these values.
            Me.ClearControlsFromSession()
            
        End Sub


        ''
        ' Load the data source.
        Public Overridable Sub LoadData()
            Try
                Dim wc As WhereClause = Me.CreateWhereClause()
                ' A clause that says not to run the query yields an empty table, with no database
                ' call. A Nothing clause falls through to the normal query.
                If wc IsNot Nothing AndAlso Not wc.RunQuery Then
                    ' Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = DirectCast(alist.ToArray(GetType(UserRolesRecord)), UserRolesRecord())

                    Return
                End If

                Dim sortOrder As OrderBy = CreateOrderBy()

                Me.TotalRecords = UserRolesTable.GetRecordCount(wc)
                ' The page index is clamped once the count is known. No pages, or a negative
                ' index, gives 0. An index past the end, or a pending LastPage click, gives the
                ' final page. Example: with 3 pages, index 5 becomes 2.
                If Me.TotalPages <= 0 OrElse Me.PageIndex < 0 Then
                    Me.PageIndex = 0
                ElseIf (Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages) Then
                    Me.PageIndex = Me.TotalPages - 1
                End If
                
                If Me.TotalRecords <= 0 Then
                    ' No records matching query. Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = DirectCast(alist.ToArray(GetType(UserRolesRecord)), UserRolesRecord())
                Else
                    ' Load the data source from the database
                    Me.DataSource = UserRolesTable.GetRecords(wc, sortOrder, Me.PageIndex, Me.PageSize)
                End If
                
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        Public Overrides Sub DataBind()
            ' The base binding runs first. When there is no data yet, the pager and rows are left
            ' as they are.
            MyBase.DataBind()

            ' Make sure that the DataSource is initialized.
            If Me.DataSource Is Nothing Then
                Return
            End If

            ' Prefetch the foreign key records for display.
            Me.PreFetchForeignKeyValues()

            ' Setup the pagination controls.
            BindPaginationControls()

            ' Bind the repeater with the list of records to expand the UI.
            Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("UserRolesTableControlRepeater"), System.Web.UI.WebControls.Repeater)
            ' The repeater is bound first so that its row items exist before each row is given its
            ' own record.
            rep.DataSource = Me.DataSource
            rep.DataBind()

            Dim index As Integer = 0
            For Each repItem As System.Web.UI.WebControls.RepeaterItem In rep.Items
                ' Loop through all rows in the table, set its DataSource and call DataBind().
                Dim recControl As UserRolesTableControlRow = DirectCast(repItem.FindControl("UserRolesTableControlRow"), UserRolesTableControlRow)
                ' The index pairing relies on the repeater creating exactly one item per record,
                ' in DataSource order.
                recControl.DataSource = Me.DataSource(index)
                recControl.DataBind()
                index += 1
            Next
        End Sub

        Public Sub PreFetchForeignKeyValues()
            If Me.DataSource Is Nothing Then
               Return
            End If
            ' Loads the user, role and project records referenced by the whole data source in one
            ' pass before the rows bind.
            Me.Page.PregetDfkaRecords(UserRolesTable.UserId0, Me.DataSource)
            Me.Page.PregetDfkaRecords(UserRolesTable.RoleID, Me.DataSource)
            Me.Page.PregetDfkaRecords(UserRolesTable.ProjectID, Me.DataSource)
        End Sub

        ''
        ' Populates the pagination controls.
        Protected Overridable Sub BindPaginationControls()
            ' Setup the pagination controls.

            ' Bind the buttons for UserRolesTableControl pagination.

            Me.UserRolesPagination.FirstPage.Enabled = Not (Me.PageIndex = 0)
            ' These buttons are disabled on the last page. When there are no pages, PageIndex 0
            ' does not equal TotalPages - 1 (-1), so the button would stay enabled without the
            ' explicit check below.
            Me.UserRolesPagination.LastPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            If Me.TotalPages = 0 Then
                Me.UserRolesPagination.LastPage.Enabled = False
            End If
            Me.UserRolesPagination.NextPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            If Me.TotalPages = 0 Then
                Me.UserRolesPagination.NextPage.Enabled = False
            End If
            Me.UserRolesPagination.PreviousPage.Enabled = Not (Me.PageIndex = 0)

            ' Bind the pagination labels.

            If Me.TotalPages > 0 Then
                ' Page numbers are shown 1-based. "0" is shown when there is nothing to page
                ' through.
                Me.UserRolesPagination.CurrentPage.Text = (Me.PageIndex + 1).ToString()
            Else
                Me.UserRolesPagination.CurrentPage.Text = "0"
            End If
            Me.UserRolesPagination.PageSize.Text = Me.PageSize.ToString()
            Me.UserRolesTotalItems.Text = Me.TotalRecords.ToString()
            Me.UserRolesPagination.TotalItems.Text = Me.TotalRecords.ToString()
            Me.UserRolesPagination.TotalPages.Text = Me.TotalPages.ToString()
        End Sub

    
        ''
        ' Creates an OrderBy object with the user's sort preferences.
        Public Overridable Function CreateOrderBy () As OrderBy
            CreateOrderBy = Me.CurrentSortOrder
        End Function


        ''
        ' All user roles are listed, so the clause has no condition.
        Public Overridable Function CreateWhereClause() As WhereClause

            UserRolesTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()
            
            Return wc
        End Function

        ''
        ' This is called when a postback occurs and the page about UserRolesTableControl is rendered.
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            Try
                DbUtils.StartTransaction
                ' The data is reloaded only when nothing failed on this request, e.g. after a row
                ' was deleted or the sort or page changed.
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' Re-load the data from the database since sort order etc. could have changed.
                    Me.LoadData()
                    Me.DataBind()
                End If

                
            Catch ex As Exception
                ' A failure during the reload is shown to the user as a script alert and is not
                ' rethrown. The transaction is still ended in Finally.
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)            
            Finally
                DbUtils.EndTransaction
            End Try
        End Sub


        
        ''
        ' Save the state of various UI controls to the session.
        Protected Overrides Sub SaveControlsToSession()
            MyBase.SaveControlsToSession()

            If Not Me.CurrentSortOrder Is Nothing Then
                Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
            End If
            Me.SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
            Me.SaveToSession(Me, "Page_Size", Me.PageSize.ToString())
        End Sub
    
        ''
        ' Clears the state of various UI controls from the session.
        Protected Overrides Sub ClearControlsFromSession()
            MyBase.ClearControlsFromSession()

            Me.RemoveFromSession(Me, "Order_By")
            Me.RemoveFromSession(Me, "Page_Index")
            Me.RemoveFromSession(Me, "Page_Size")
        End Sub

        ''
        ' Load view state for the various control state variables.
        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)

            Dim orderByStr As String = CType(ViewState("UserRolesTableControl_OrderBy"), String)

            If Not orderByStr Is Nothing AndAlso orderByStr.Trim <> "" Then
                Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(orderByStr)
            Else
                Me.CurrentSortOrder = New OrderBy(true, true)
            End If

            Dim pageIndexStr As String = CType(ViewState("Page_Index"), String)
            If pageIndexStr IsNot Nothing Then
                Me.PageIndex = CType(pageIndexStr, Integer)
            End If

            Dim pageSizeStr As String = CType(ViewState("Page_Size"), String)
            If pageSizeStr IsNot Nothing Then
                Me.PageSize = CType(pageSizeStr, Integer)
            End If

        End Sub

        ''
        ' Save view state for the various control state variables.
        Protected Overrides Function SaveViewState() As Object
            ' Save the sort order.
            
            If Not Me.CurrentSortOrder Is Nothing Then
                ViewState("UserRolesTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
            End If
            ViewState("Page_Index") = Me.PageIndex
            ViewState("Page_Size") = Me.PageSize

            Return MyBase.SaveViewState()
        End Function

        Public Overridable Sub UserRolesPagination_FirstPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 
            Try
                Me.PageIndex = 0
                Me.DataChanged = True
            Catch ex As Exception
                Me.Page.ErrorOnPage = True
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            End Try
        End Sub

        Public Overridable Sub UserRolesPagination_LastPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 
            Try
                ' LoadData turns this flag into PageIndex = TotalPages - 1 once the count is known.
                Me.DisplayLastPage = True
                Me.DataChanged = True
            Catch ex As Exception
                Me.Page.ErrorOnPage = True
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            End Try
        End Sub

        Public Overridable Sub UserRolesPagination_NextPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 
            Try
                ' LoadData clamps an index past the end.
                Me.PageIndex += 1
                Me.DataChanged = True
            Catch ex As Exception
                Me.Page.ErrorOnPage = True
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            End Try
        End Sub

        Public Overridable Sub UserRolesPagination_PageSizeButton_Click(ByVal sender As Object, ByVal args As EventArgs) 
            Try
                Me.DataChanged = True
                ' CurrentPage is 1-based. A non-numeric value is reported as an alert, and
                ' ErrorOnPage stops the reload.
                Me.PageSize = Integer.Parse(Me.UserRolesPagination.PageSize.Text)
                Me.PageIndex = Integer.Parse(Me.UserRolesPagination.CurrentPage.Text) - 1
            Catch ex As Exception
                Me.Page.ErrorOnPage = True
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            End Try
        End Sub

        Public Overridable Sub UserRolesPagination_PreviousPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 
            Try
                ' At the first page nothing is reloaded.
                If Me.PageIndex > 0 Then
                    Me.PageIndex -= 1
                    Me.DataChanged = True
                End If
            Catch ex As Exception
                Me.Page.ErrorOnPage = True
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            End Try
        End Sub

        ''
        ' Sort by the user. Clicking a column already in the sort reverses it; any other column
        ' replaces the whole sort, ascending.
        Public Overridable Sub UserIDLabel1_Click(ByVal sender As Object, ByVal args As EventArgs) 
            Dim exp As OrderByItem = Me.CurrentSortOrder.Find(UserRolesTable.UserId0)
            If exp Is Nothing Then
                Me.CurrentSortOrder.Reset
                Me.CurrentSortOrder.Add(UserRolesTable.UserId0, OrderByItem.OrderDir.Asc)
            Else
                exp.Reverse
            End If

            Me.DataChanged = True
        
        End Sub

        Public Overridable Sub RoleIDLabel1_Click(ByVal sender As Object, ByVal args As EventArgs) 
            Dim exp As OrderByItem = Me.CurrentSortOrder.Find(UserRolesTable.RoleID)
            If exp Is Nothing Then
                Me.CurrentSortOrder.Reset
                Me.CurrentSortOrder.Add(UserRolesTable.RoleID, OrderByItem.OrderDir.Asc)
            Else
                exp.Reverse
            End If

            Me.DataChanged = True
        
        End Sub

        Public Overridable Sub ProjectIDLabel1_Click(ByVal sender As Object, ByVal args As EventArgs) 
            Dim exp As OrderByItem = Me.CurrentSortOrder.Find(UserRolesTable.ProjectID)
            If exp Is Nothing Then
                Me.CurrentSortOrder.Reset
                Me.CurrentSortOrder.Add(UserRolesTable.ProjectID, OrderByItem.OrderDir.Asc)
            Else
                exp.Reverse
            End If

            Me.DataChanged = True
        
        End Sub
    
        
        Public Overridable Sub UserRolesNewButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 

            Dim url As String = "../UserRoles/AddUserRolesPage.aspx"
            Dim shouldRedirect As Boolean = True

            Try
				DbUtils.StartTransaction

                ' The URL is passed through both the control and the page so that tokens meant for
                ' either are replaced.
                url = Me.ModifyRedirectUrl(url, "",false)
                url = Me.Page.ModifyRedirectUrl(url, "",false)
                Me.Page.CommitTransaction(sender)
            Catch ex As Exception
                ' If building the URL fails, the transaction is rolled back, the redirect is
                ' cancelled and the message is shown as an alert.
                Me.Page.RollBackTransaction(sender)
                shouldRedirect = False
                Me.Page.ErrorOnPage = True
    
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
            
            If shouldRedirect Then
                Me.Page.ShouldSaveControlsToSession = True
                ' Response.Redirect(url) also ends the response, so it is kept outside the Try,
                ' where its abort cannot be caught as a failure.
                Me.Page.Response.Redirect(url)
            End If
        End Sub

    #End Region

    
  #Region "Section 3: Do not modify this section."

        Public Property PageSize As Integer
            Get
                Return Me._PageSize
            End Get
            Set
                Me._PageSize = value
            End Set
        End Property
        Private _PageSize As Integer

        Public Property PageIndex As Integer 
            Get
                Return Me._PageIndex
            End Get
            Set
                Me._PageIndex = value
            End Set
        End Property
        Private _PageIndex As Integer 

        Public Property TotalRecords As Integer
            Get
                Return Me._TotalRecords
            End Get
            Set
                If Me.PageSize > 0 Then
                    ' TotalPages is recomputed only while PageSize is positive. Example: 45
                    ' records at a page size of 20 give Ceiling(2.25) = 3 pages.
                    Me.TotalPages = CInt(Math.Ceiling(value / Me.PageSize))
                End If
                Me._TotalRecords = value
            End Set
        End Property
        Private _TotalRecords As Integer

        Public Property TotalPages As Integer 
            Get
                Return Me._TotalPages
            End Get
            Set
                Me._TotalPages = value
            End Set
        End Property
        Private _TotalPages As Integer 

        Public Property DisplayLastPage As Boolean 
            Get
                Return Me._DisplayLastPage
            End Get
            Set
                Me._DisplayLastPage = value
            End Set
        End Property
        Private _DisplayLastPage As Boolean

        ''
        ' Set by the pagination and sort handlers, and by a row after it saved or deleted its record.
        Public Property DataChanged As Boolean
            Get
                Return Me._DataChanged
            End Get
            Set
                Me._DataChanged = value
            End Set
        End Property
        Private _DataChanged As Boolean = False

        Public Property ResetData As Boolean
            Get
                Return Me._ResetData
            End Get
            Set
                Me._ResetData = value
            End Set
        End Property
        Private _ResetData As Boolean = False
        
        Public Property CurrentSortOrder As OrderBy
            Get
                Return Me._CurrentSortOrder
            End Get
            Set
                Me._CurrentSortOrder = value
            End Set
        End Property
        Private _CurrentSortOrder As OrderBy = Nothing
    Public Property DataSource() As UserRolesRecord() 
        Get
            Return Me._DataSource
        End Get
        Set
            Me._DataSource = value
        End Set
    End Property
    Private _DataSource() As UserRolesRecord = Nothing
    
        ''
        ' The button for sorting the table data by user
        Public ReadOnly Property UserIDLabel1() As System.Web.UI.WebControls.LinkButton
            Get
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserIDLabel1"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property
    
        ''
        ' The button for sorting the table data by role
        Public ReadOnly Property RoleIDLabel1() As System.Web.UI.WebControls.LinkButton
            Get
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "RoleIDLabel1"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property
    
        ''
        ' The button for sorting the table data by project
        Public ReadOnly Property ProjectIDLabel1() As System.Web.UI.WebControls.LinkButton
            Get
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDLabel1"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property
    
        ''
        ' The button for adding new records
        Public ReadOnly Property UserRolesNewButton() As System.Web.UI.WebControls.ImageButton
            Get
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesNewButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
    
        ''
        ' The user control that displays the page numbers and next page and previous page buttons.
        Public ReadOnly Property UserRolesPagination() As IPagination
            Get
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesPagination"), IPagination)
            End Get
        End Property
    
        ''
        ' The label containing the total number of items
        Public ReadOnly Property UserRolesTotalItems() As System.Web.UI.WebControls.Label
            Get
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesTotalItems"), System.Web.UI.WebControls.Label)
            End Get
        End Property

        Public Overrides Function ModifyRedirectUrl(url As String, arg As String, ByVal bEncrypt As Boolean) As String
            ' For each table row, evaluate the url and substitute row specific tokens.

            If Not Me.AreAnyUrlParametersForMe(url, arg) Then
                Return url
            End If

            Dim rc As UserRolesTableControlRow = Me.GetSelectedRecordControl()

            ' No row is ever selected by this control, so a URL that targets this control and
            ' contains a "{" token always raises this error.
            If rc Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If

            Dim rec As UserRolesRecord = Nothing

            If Not rc Is Nothing Then
                rec = rc.GetRecord()
            End If

            Return Me.ModifyRedirectUrl(url, arg, rec, bEncrypt)
        End Function

        Public Function GetSelectedRecordControl() As UserRolesTableControlRow
            Return Nothing
        End Function

  #End Region

    
  #Region "Section 4: You may modify this section to add new methods or override default implementations."
    
        ''
        ' Type-safe version of Page property.
        Public Shadows ReadOnly Property Page() As CMSPro.UI.BaseApplicationPage
            Get
                ' The hosting page must derive from BaseApplicationPage, or this cast throws.
                Return DirectCast(MyBase.Page, CMSPro.UI.BaseApplicationPage)
            End Get
        End Property

    #End Region
End Class

End Namespace
