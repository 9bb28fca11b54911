Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports BaseClasses.Web.UI.WebControls
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CMSPro.Business
Imports CMSPro.UI


Namespace UI.Controls.ShowProjectsPage

''' <summary>
''' Lists the user roles of the project shown in ProjectsRecordControl, sorted by user or role and
''' paged with UserRolesPagination.
''' </summary>
Public Class BaseUserRolesTableControl
        Inherits BaseApplicationTableControl

        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        
            ' Setup the pagination and sort events.
        
            AddHandler Me.UserRolesPagination.FirstPage.Click, AddressOf UserRolesPagination_FirstPage_Click
            AddHandler Me.UserRolesPagination.LastPage.Click, AddressOf UserRolesPagination_LastPage_Click
            AddHandler Me.UserRolesPagination.NextPage.Click, AddressOf UserRolesPagination_NextPage_Click
            AddHandler Me.UserRolesPagination.PageSizeButton.Click, AddressOf UserRolesPagination_PageSizeButton_Click
            AddHandler Me.UserRolesPagination.PreviousPage.Click, AddressOf UserRolesPagination_PreviousPage_Click
            AddHandler Me.UserIDLabel1.Click, AddressOf UserIDLabel1_Click
            AddHandler Me.RoleIDLabel1.Click, AddressOf RoleIDLabel1_Click
            ' Setup default sorting
            If Me.InSession(Me, "Order_By") Then
              ' State saved in the session when leaving the page is restored once and then
              ' cleared. On postbacks, LoadViewState runs after Init, and its values take
              ' precedence.
              Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(Me.GetFromSession(Me, "Order_By", Nothing))
            Else
              ' Used when no sort order was saved in the session.
              Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(True, True)
        
            End If
            ' The defaults are 10 rows per page and the first page. A non-numeric stored value
            ' makes CInt throw.
            Me.PageSize = CInt(Me.GetFromSession(Me, "Page_Size", "10"))
            Me.PageIndex = CInt(Me.GetFromSession(Me, "Page_Index", "0"))
            Me.ClearControlsFromSession()
        End Sub

        Public Overridable Sub LoadData()
            ' Read data from database. Returns an array of records that can be assigned
            ' to the DataSource table control property.
            Try
                Dim wc As WhereClause = Me.CreateWhereClause()

                ' RunQuery is False when the parent project has no id. Both the count and the page
                ' queries are skipped, and the table stays empty.
                If (wc IsNot Nothing) AndAlso (Not wc.RunQuery) Then
                    ' Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = DirectCast(alist.ToArray(GetType(UserRolesRecord)), UserRolesRecord())
                    Return
                End If
         
                ' Get the pre-determined SortOrder
                Dim _orderBy As OrderBy = Me.CreateOrderBy()

                ' Get the total number of records to be displayed.
                Me.TotalRecords = BaseUserRolesTable.GetRecordCount(wc)
                
                ' Make sure PageIndex is valid.
                If Me.TotalPages <= 0 OrElse PageIndex < 0 Then
                  ' Clamp the index after the count is known. With no pages, or a negative index,
                  ' the index becomes 0. A request for the last page, or an index past the end,
                  ' moves to the last page.
                  Me.PageIndex = 0
                ElseIf Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages Then
                  Me.PageIndex = Me.TotalPages - 1
                End If

                If Me.TotalRecords <= 0 Then
                    ' No records matching query. Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = DirectCast(alist.ToArray(GetType(UserRolesRecord)), UserRolesRecord())
                Else ' Get the records from the database
                    Me.DataSource = BaseUserRolesTable.GetRecords(wc, _orderBy, Me.PageIndex, Me.PageSize)
                End If
        
            Catch ex As Exception
                Throw ex
            End Try
        
        End Sub

        Public Overrides Sub DataBind()
            ' The DataBind method binds the user interface controls to the values
            ' from the database record for each row in the table. It also binds the
            ' pagination labels to the correct values.
        
            MyBase.DataBind()

            ' Make sure that the DataSource is initialized.
            If Me.DataSource Is Nothing Then
                ' Without a data source, neither rows nor pager are bound.
                Return
            End If

            ' Prefetch the foreign key records for display.
            Me.PreFetchForeignKeyValues()

            ' Setup the pagination controls.
            BindPaginationControls()

            ' Bind the repeater with the list of records.
            Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("UserRolesTableControlRepeater"), System.Web.UI.WebControls.Repeater)
            rep.DataSource = Me.DataSource
            rep.DataBind()

            ' Loop through all rows in the table, set its DataSource and call DataBind().
            Dim recCount As Integer = 0
            Dim repItem As RepeaterItem
            For Each repItem In rep.Items
                Dim recControl As UserRolesTableControlRow = CType(repItem.FindControl("UserRolesTableControlRow"), UserRolesTableControlRow)
                ' Repeater items and DataSource share the same array, so rows match records by
                ' position.
                recControl.DataSource = Me.DataSource(recCount)
                recControl.DataBind()
                recCount += 1
            Next
        End Sub

        Public Sub PreFetchForeignKeyValues()
            If Me.DataSource Is Nothing Then
               Return
            End If
            ' Loads the user and role records referenced by the whole data source in one pass
            ' before the rows bind.
            Me.Page.PregetDfkaRecords(BaseUserRolesTable.UserId0, Me.DataSource)
            Me.Page.PregetDfkaRecords(BaseUserRolesTable.RoleID, Me.DataSource)
        End Sub

       Protected Overridable Sub BindPaginationControls()
            ' Setup the pagination controls.
        
            ' Bind the buttons for UserRolesTableControl pagination.
        
            Me.UserRolesPagination.FirstPage.Enabled = Not (Me.PageIndex = 0)
            Me.UserRolesPagination.LastPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            ' With no pages, TotalPages - 1 is -1 and never equals PageIndex. The button must
            ' therefore be disabled explicitly.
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
              ' The label is 1-based. It shows "0" when there are no pages.
              Me.UserRolesPagination.CurrentPage.Text = (Me.PageIndex + 1).ToString()
            Else
              Me.UserRolesPagination.CurrentPage.Text = "0"
            End If
            Me.UserRolesPagination.PageSize.Text = Me.PageSize.ToString()
            Me.UserRolesTotalItems.Text = Me.TotalRecords.ToString()
            Me.UserRolesPagination.TotalItems.Text = Me.TotalRecords.ToString()
            Me.UserRolesPagination.TotalPages.Text = Me.TotalPages.ToString()
                
        End Sub

       Public Overridable Function CreateOrderBy() As OrderBy
            ' Returns the sort order from the CurrentSortOrder property
            Return Me.CurrentSortOrder
        End Function

       ''' <summary>
       ''' Limits rows to the project shown in the parent ProjectsRecordControl. It throws when that
       ''' control has no record. It returns a clause with RunQuery False when the project id is not
       ''' specified. The inner filter on the shared table instance is cleared first.
       ''' </summary>
       Public Overridable Function CreateWhereClause() As WhereClause
       
        ' Create a where clause for the filter PROJECTID.
        ' This function is called by the LoadData method to construct the WHERE clause for
        ' building the SQL SELECT statement used to retrieve data from the database.
        
            UserRolesTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()

            Dim parentRecordControl As ProjectsRecordControl
                parentRecordControl = CType(Me.Page.FindControlRecursively("ProjectsRecordControl"), ProjectsRecordControl)
            Dim parentRecord As ProjectsRecord = parentRecordControl.GetRecord()
            ' Thrown rather than loading every project's roles.
            If parentRecord Is Nothing Then
                  Throw New Exception(Page.GetResourceValue("Err:ParentNotInitialized", "CMSPro"))
            End If
            If parentRecord.ProjectIDSpecified Then
                wc.iAND(BaseUserRolesTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo, parentRecord.ProjectID.ToString)
            Else
                wc.RunQuery = False
                Return wc
            End If
            
            Return wc
        End Function

         Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        
        Try
          DbUtils.StartTransaction
          ' Click handlers only set flags. The single reload happens here, after all postback
          ' events are handled. It is skipped when a handler has reported an error.
          If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
            ' Re-load the data and update the web page if necessary.
            ' This is typically done during a postback (sort, pagination button).
            Me.LoadData
            Me.DataBind
          End If
        Catch ex As Exception
                  Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
          DbUtils.EndTransaction
        End Try
        
        End Sub


        Protected Overrides Sub SaveControlsToSession()
            MyBase.SaveControlsToSession
        
              If Not Me.CurrentSortOrder Is Nothing Then
                ' The sort order is saved only when one exists. The other values are always
                ' written.
                Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
              End If
              
      Me.SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
      Me.SaveToSession(Me, "Page_Size", Me.PageSize.ToString())
        End Sub

        Protected Overrides Sub ClearControlsFromSession()
            MyBase.ClearControlsFromSession()
        
              Me.RemoveFromSession(Me, "Order_By")
      Me.RemoveFromSession(Me, "Page_Index")
      Me.RemoveFromSession(Me, "Page_Size")
        End Sub

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)
        
            Dim orderByStr As String = CType(ViewState("UserRolesTableControl_OrderBy"), String)
      
            If orderByStr IsNot Nothing AndAlso orderByStr.Trim <> "" Then
              Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(orderByStr)
              
            Else
              ' Falls back to the same default order as Control_Init when view state holds none.
              Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(True, True)
            End If
                  
            ' Missing values leave the index and size set in Init unchanged.
            Dim pageIndexStr As String = CType(Me.ViewState("Page_Index"), String)
            If pageIndexStr IsNot Nothing Then
                 Me.PageIndex = CInt(pageIndexStr)
            End If
      
            Dim pageSizeStr As String = CType(Me.ViewState("Page_Size"), String)
            If pageSizeStr IsNot Nothing Then
                 Me.PageSize = CInt(pageSizeStr)
            End If

        End Sub

        Protected Overrides Function SaveViewState() As Object
            ' Save the sort order
            If Not Me.CurrentSortOrder Is Nothing Then
                Me.ViewState("UserRolesTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
            End If
                  
            Me.ViewState("Page_Index") = Me.PageIndex
            Me.ViewState("Page_Size") = Me.PageSize
            
            Return MyBase.SaveViewState()
        End Function

        Public Overridable Sub UserRolesPagination_FirstPage_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
        
          Try
            ' Go to the first page. DataChanged makes PreRender fetch this page of data.
            Me.PageIndex = 0
            Me.DataChanged = True
        Catch ex As Exception
              ' Report the error message to the end user
                  Me.Page.ErrorOnPage = True
              Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
          
        End Try
             
      End Sub
        
        Public Overridable Sub UserRolesPagination_LastPage_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
        
          Try
            ' LoadData turns this flag into PageIndex = TotalPages - 1 once the count is known.
            Me.DisplayLastPage = True
            Me.DataChanged = True
        Catch ex As Exception
              ' Report the error message to the end user
                  Me.Page.ErrorOnPage = True
              Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
          
        End Try
             
      End Sub
        
        Public Overridable Sub UserRolesPagination_NextPage_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
        
          Try
            ' There is no upper bound check here. LoadData clamps an index past the end.
            Me.PageIndex += 1
            Me.DataChanged = True
        Catch ex As Exception
              ' Report the error message to the end user
                  Me.Page.ErrorOnPage = True
              Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
        
          
        End Try
             
      End Sub
        
        Public Overridable Sub UserRolesPagination_PageSizeButton_Click(ByVal sender As Object, ByVal args As EventArgs)
        
          Try
            Me.DataChanged = True
            ' Both values are read from the pager text. CurrentPage is 1-based, so "3" gives index
            ' 2. A non-numeric value is reported as an alert, and ErrorOnPage stops the reload.
            Me.PageSize = System.Int32.Parse(Me.UserRolesPagination.PageSize.Text)
            Me.PageIndex = System.Int32.Parse(Me.UserRolesPagination.CurrentPage.Text) - 1
            
        Catch ex As Exception
              ' Report the error message to the end user
                  Me.Page.ErrorOnPage = True
              Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
          
        End Try
             
      End Sub
        
        Public Overridable Sub UserRolesPagination_PreviousPage_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
        
          Try
            If Me.PageIndex > 0 Then
              ' The index never goes below 0. At the first page nothing is reloaded.
              Me.PageIndex = Me.PageIndex - 1
              Me.DataChanged = True
        
            End If
                
        Catch ex As Exception
              ' Report the error message to the end user
                  Me.Page.ErrorOnPage = True
              Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
          
        End Try
             
      End Sub
        

        ' Sort button events
        '
        Public Overridable Sub UserIDLabel1_Click(ByVal sender As Object, ByVal args As EventArgs)
            ' Sort ascending by UserId.
            ' Check if the Order By list contains this column.
                Dim o As OrderByItem = Me.CurrentSortOrder.Find(BaseUserRolesTable.UserId0)
            ' Clicking a column not in the sort order replaces the whole order with that column,
            ' ascending. Clicking it again reverses its direction.
            If o Is Nothing Then
                ' Reset the list - clear all sort columns.
                Me.CurrentSortOrder.Reset()

                ' Add this column as the primary sort column.
                Me.CurrentSortOrder.Add(BaseUserRolesTable.UserId0, OrderByItem.OrderDir.Asc)
            Else
                 ' Reverse the direction of this column.
                o.Reverse()
            End If

            ' DataChanged handler is called
            ' during PreRender will fetch this new data.
            '
            Me.DataChanged = True
            End Sub
        Public Overridable Sub RoleIDLabel1_Click(ByVal sender As Object, ByVal args As EventArgs)
            ' Sort ascending by RoleID.
            ' Check if the Order By list contains this column.
                Dim o As OrderByItem = Me.CurrentSortOrder.Find(BaseUserRolesTable.RoleID)
            ' Same toggle rule as the user header.
            If o Is Nothing Then
                ' Reset the list - clear all sort columns.
                Me.CurrentSortOrder.Reset()

                ' Add this column as the primary sort column.
                Me.CurrentSortOrder.Add(BaseUserRolesTable.RoleID, OrderByItem.OrderDir.Asc)
            Else
                 ' Reverse the direction of this column.
                o.Reverse()
            End If

            ' DataChanged handler is called
            ' during PreRender will fetch this new data.
            '
            Me.DataChanged = True
            End Sub
          

         Public Property PageSize() As Integer
            Get
                Return Me._PageSize
            End Get
            Set (ByVal value As Integer)
                Me._PageSize = value
            End Set
         End Property

         Private _PageSize As Integer

        Public Property PageIndex() As Integer
            Get
                Return Me._PageIndex
            End Get
            Set (ByVal value As Integer)
                Me._PageIndex = value
            End Set
        End Property
        
        Private _PageIndex As Integer
        

        Public Property TotalRecords() As Integer
            Get
                Return Me._TotalRecords
            End Get

            Set (ByVal value As Integer)
                If Me.PageSize > 0 Then
                     ' Pages are rounded up: 25 records at 10 per page give 3 pages. When
                     ' PageSize is 0 or less, TotalPages keeps its earlier value.
                     Me.TotalPages = CInt(Math.Ceiling(value / Me.PageSize))
                End If
                Me._TotalRecords = value
            End Set

        End Property
        
        Private _TotalRecords As Integer
        

        Public Property TotalPages() As Integer
            Get
                Return Me._TotalPages
            End Get
            Set (ByVal value As Integer)
                Me._TotalPages = value
            End Set
        End Property

        Private _TotalPages As Integer
        

        Public Property DisplayLastPage() As Boolean
            Get
                Return Me._DisplayLastPage
            End Get
            Set (ByVal value As Boolean)
                Me._DisplayLastPage = value
            End Set
        End Property
        
        Private _DisplayLastPage As Boolean

        Public Property DataChanged() As Boolean
            Get
                Return Me._DataChanged
            End Get
            Set (ByVal value As Boolean)
                Me._DataChanged = value
            End Set
        End Property

        Private _DataChanged As Boolean = False
        
        Public Property ResetData() As Boolean
            Get
                Return Me._ResetData
            End Get
            Set (ByVal value As Boolean)
                Me._ResetData = value
            End Set
        End Property
        
        Private _ResetData As Boolean = False
        
        Public Property CurrentSortOrder() As OrderBy
            Get
                Return Me._CurrentSortOrder
            End Get
            Set (ByVal value As OrderBy)
                Me._CurrentSortOrder = value
            End Set
        End Property

        Private _CurrentSortOrder As OrderBy = Nothing
        
        Public Property DataSource() As UserRolesRecord()
            Get
                Return Me._DataSource
            End Get

            Set (ByVal value() As UserRolesRecord)
                Me._DataSource = value
            End Set
        End Property

        Private _DataSource() As UserRolesRecord = Nothing
        
        Public ReadOnly Property UserIDLabel1() As LinkButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserIDLabel1"), LinkButton)
            End Get
        End Property

        Public ReadOnly Property RoleIDLabel1() As LinkButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "RoleIDLabel1"), LinkButton)
            End Get
        End Property

        Public ReadOnly Property UserRolesPagination() As IPagination
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesPagination"), IPagination)
            End Get
        End Property

        Public ReadOnly Property UserRolesTotalItems() As System.Web.UI.WebControls.Label
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesTotalItems"), System.Web.UI.WebControls.Label)
            End Get
        End Property

        Public Overrides Function ModifyRedirectUrl(url As String, arg As String, ByVal bEncrypt As Boolean) As String
            ' This functions is called before making a Redirect or a Transfer to another page. It modifies the url by
            ' By replacing the following tokens, if and when specified in the url, with actual values.
        
            If Not AreAnyUrlParametersForMe(url, arg) Then
                  Return url
            End If

            Dim rec As UserRolesTableControlRow = Me.GetSelectedRecordControl()

              ' A URL with a "{" token needs a selected row to fill it. Without one, an error is
              ' raised.
              If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
              ' Localization.
              Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If

            Dim recCtl As UserRolesRecord = Nothing
            If rec IsNot Nothing Then
                recCtl = rec.GetRecord()
            End If

            Return Me.ModifyRedirectUrl(url, arg, recCtl, bEncrypt)
        End Function

        Public Function GetSelectedRecordControl() As UserRolesTableControlRow
            
            Return Nothing
        End Function

        ''' <summary>
        ''' Assumes the hosting page derives from BaseApplicationPage. Otherwise the cast throws.
        ''' </summary>
        Public Shadows ReadOnly Property Page() As BaseApplicationPage
            Get
                Return DirectCast(MyBase.Page, BaseApplicationPage)
            End Get
        End Property

    End Class

End Namespace
