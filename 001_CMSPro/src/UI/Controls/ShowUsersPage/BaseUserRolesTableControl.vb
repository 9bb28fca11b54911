Imports Microsoft.VisualBasic
Imports BaseClasses.Data.SqlProvider
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports BaseClasses.Web.UI.WebControls
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports CMSPro.Business
Imports CMSPro.UI


Namespace UI.Controls.ShowUsersPage

Public Class BaseUserRolesTableControl
        Inherits BaseApplicationTableControl

        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        
            ' Setup the filter and sort events.
        
            AddHandler Me.UserRolesPagination.FirstPage.Click, AddressOf UserRolesPagination_FirstPage_Click
            AddHandler Me.UserRolesPagination.LastPage.Click, AddressOf UserRolesPagination_LastPage_Click
            AddHandler Me.UserRolesPagination.NextPage.Click, AddressOf UserRolesPagination_NextPage_Click
            AddHandler Me.UserRolesPagination.PageSizeButton.Click, AddressOf UserRolesPagination_PageSizeButton_Click
            AddHandler Me.UserRolesPagination.PreviousPage.Click, AddressOf UserRolesPagination_PreviousPage_Click
            AddHandler Me.ProjectIDLabel1.Click, AddressOf ProjectIDLabel1_Click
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

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
         ' Stores the page path under the session key that the search overload of
         ' CreateWhereClause reads.
         Me.SaveControlsToSession_Ajax()
        
        End Sub

        Public Overridable Sub LoadData()
            ' Read data from database. Returns an array of records that can be assigned
            ' to the DataSource table control property.
            Try
                ' To improve performance, do a preliminary check to check if the number of 
                ' records will be zero, so that the count and records queries can be skipped.

                Dim wc As WhereClause = Me.CreateWhereClause()

                ' RunQuery is False when the parent user has no id. Both the count and the page
                ' queries are skipped, and the table shows only blank rows.
                If (wc IsNot Nothing) AndAlso (Not wc.RunQuery) Then
                    ' Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    ' Set DataSource to the empty array. This is to ensure that the
                    ' data source is not null.
                    Me.DataSource = DirectCast(alist.ToArray(GetType(UserRolesRecord)), UserRolesRecord())
                    ' Add the new record to the data source if necessary.
                    Me.AddNewRecords()
                    Return
                End If
         
                ' Get the pre-determined SortOrder
                Dim _orderBy As OrderBy = Me.CreateOrderBy()

                ' Get the pagesize from the pagesize control.
                Me.GetPageSize()
                
                ' Get the total number of records to be displayed.
                Me.TotalRecords = BaseUserRolesTable.GetRecordCount(wc)
                
                ' Make sure PageIndex is valid.
                If Me.TotalPages <= 0 OrElse PageIndex < 0 Then
                  ' Clamp the index after the count is known. With no pages, or a negative index,
                  ' the index becomes 0. A request for the last page, or an index past the end,
                  ' moves to the last page: 25 records at 10 per page with index 5 gives index 2.
                  Me.PageIndex = 0
                ElseIf Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages Then
                  Me.PageIndex = Me.TotalPages - 1
                End If

                If Me.TotalRecords <= 0 Then
                    ' No records matching query. Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = DirectCast(alist.ToArray(GetType(UserRolesRecord)), UserRolesRecord())
        
                ElseIf Me.AddNewRecord > 0 Then
                    Dim postDataRecords As ArrayList = New ArrayList()
                ' copy the control fields to the Data Source Array
                    Dim rowList As UserRolesTableControlRow() = Me.GetRecordControls()
                    Dim rec As UserRolesTableControlRow
                    For Each rec In rowList
                        If Not rec.IsNewRecord Then
                            rec.DataSource = rec.GetRecord()
                            rec.GetUIData()
                            postDataRecords.Add(rec.DataSource)
                        End If
                    Next
                ' Set DataSource
                    Me.DataSource = DirectCast(postDataRecords.ToArray(GetType(UserRolesRecord)), UserRolesRecord())
                Else ' Get the records from the database
                    Me.DataSource = BaseUserRolesTable.GetRecords(wc, _orderBy, Me.PageIndex, Me.PageSize)
                End If
                ' Add records to empty rows, if any, at the end of the table.
                Me.AddNewRecords()
        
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
                ' Rows marked for deferred deletion stay bound but hidden. Their ids stay listed
                ' until SaveData deletes them.
                recControl.Visible = Not Me.InDeletedRecordIds(recControl)
                recCount += 1
            Next
        End Sub

        Public Sub PreFetchForeignKeyValues()
            If Me.DataSource Is Nothing Then
               Return
            End If
            ' Loads the project and role records referenced by the whole data source in one pass
            ' before the rows bind.
            Me.Page.PregetDfkaRecords(BaseUserRolesTable.ProjectID, Me.DataSource)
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

        Public Overridable Sub SaveData()
            ' Save the data on the page
            ' Loop through each row and call save
            ' Delete the ones that are marked for deletion.

            Dim recCtl As UserRolesTableControlRow
            ' Pending deletions run here. Visible rows are saved. Hidden rows not in the deleted
            ' list, such as new rows removed by deferred deletion, are neither saved nor deleted.
            For Each recCtl In Me.GetRecordControls()
                If Me.InDeletedRecordIds(recCtl) Then
                    recCtl.Delete()
                ElseIf recCtl.Visible Then
                    recCtl.SaveData()
               End If
            Next
        

            ' Reset the flags.
            Me.DataChanged = True
            ' ResetData forces a reload in PreRender and stops AddNewRecords from carrying over
            ' posted new rows.
            Me.ResetData = True
        End Sub

       Public Overridable Function CreateOrderBy() As OrderBy
            ' Returns the sort order from the CurrentSortOrder property
            Return Me.CurrentSortOrder
        End Function

       ''' <summary>
       ''' Limits rows to the user shown in the parent UsersRecordControl. It throws when that
       ''' control has no record. It returns a clause with RunQuery False when the user id is not
       ''' specified. The inner filter on the shared table instance is cleared first.
       ''' </summary>
       Public Overridable Function CreateWhereClause() As WhereClause
       
        ' Create a where clause for the filter USERID.
        ' This function is called by the LoadData method to construct the WHERE clause for
        ' building the SQL SELECT statement used to retrieve data from the database.
        
            UserRolesTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()

            Dim parentRecordControl As UsersRecordControl
                parentRecordControl = CType(Me.Page.FindControlRecursively("UsersRecordControl"), UsersRecordControl)
            Dim parentRecord As UsersRecord = parentRecordControl.GetRecord()
            ' Thrown rather than loading every user's roles.
            If parentRecord Is Nothing Then
                  Throw New Exception(Page.GetResourceValue("Err:ParentNotInitialized", "CMSPro"))
            End If
            If parentRecord.UserId0Specified Then
                wc.iAND(BaseUserRolesTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, parentRecord.UserId0.ToString)
            Else
                wc.RunQuery = False
                Return wc
            End If
            
            Return wc
        End Function

		''' <summary>
		''' Filters by the "SelectedID" session value. An XML key supplies its UserId0 column, and
		''' any other value is compared as is. With no selected id, the clause has no user condition
		''' at all.
		''' </summary>
		Public Overridable Function CreateWhereClause(ByVal searchText as String, ByVal fromSearchControl as String, ByVal AutoTypeAheadSearch as String, ByVal AutoTypeAheadWordSeparators as String) As WhereClause
			' This CreateWhereClause is used for loading the data.
			UserRolesTable.Instance.InnerFilter = Nothing
			Dim wc as WhereClause = new WhereClause()
		
		Dim path as String = CStr(System.Web.HttpContext.Current.Session("AppRelatvieVirtualPath"))
		Dim recSelectID as String = CStr(System.Web.HttpContext.Current.Session("SelectedID"))
		if Not IsNothing(recSelectID) Then
		' An XML key stores several columns. Only the user id is used.
		If (KeyValue.IsXmlKey(recSelectID)) Then
		Dim recSelectIDDeSerealized As KeyValue = KeyValue.XmlToKey(recSelectID)
					  wc.iAND(BaseUserRolesTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, recSelectIDDeSerealized.GetColumnValue(BaseUsersTable.UserId0).ToString())
		Else
			wc.iAND(BaseUserRolesTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, recSelectID)
		End If
		End If
			Return wc
		End Function

    ''' <summary>
    ''' Adds one display string for resultItem to resultList and returns True only if that string
    ''' was not already present. The ellipses count toward columnLength, so columnLength must be at
    ''' least 6 for the truncating branches.
    ''' </summary>
    Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean
    Dim foundTextIndex As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
    Dim foundPositionLen As Integer
    Dim displayText As String = ""
    Dim searchTextFound As Boolean = False
    Dim recAdded As Boolean = False
    
    ' Only runs when the prefix is not already at the start. The separator pattern is placed in
    ' front of the prefix, so the index found is that of the separator.
    If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And foundTextIndex <> 0 Then
      Dim rgWordsStartingWithSearchStr As Regex = New Regex(AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
      If rgWordsStartingWithSearchStr.IsMatch(resultItem) Then
        foundTextIndex = rgWordsStartingWithSearchStr.Match(resultItem).Index
        searchTextFound = True
      End If
      If (Not resultItem(foundTextIndex).ToString() = " ") Then
        Dim rgStringsStartingWithSearchText As Regex = New Regex("\S*" & AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
        If rgStringsStartingWithSearchText.IsMatch(resultItem) Then
          foundTextIndex = rgStringsStartingWithSearchText.Match(resultItem).Index
          searchTextFound = True
        End If
      End If
    End If

    ' A suggestion is kept when the prefix starts the item, was found at a word start, or any
    ' position is allowed.
    If foundTextIndex = 0 Or searchTextFound Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
      If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
        Dim foundTextIndexStartingFromWord As Regex = New Regex("\S*" & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
        If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso foundTextIndexStartingFromWord.IsMatch(resultItem) Then
          foundTextIndex = foundTextIndexStartingFromWord.Match(resultItem).Index
          searchTextFound = True
        End If
        ' Shows the text from the match onward. For example, with columnLength 20, a 50-character
        ' item and a match at 10, the result is "..." plus 14 characters plus "...", which is 20
        ' in all.
        If Len(resultItem) - foundTextIndex <= columnLength Then
          If foundTextIndex = 0 Then
            displayText = resultItem
          Else
            displayText = "..." + resultItem.Substring(foundTextIndex, Len(resultItem) - foundTextIndex)
          End If
        Else
          If foundTextIndex = 0 Then
            ' A match at the start keeps the first columnLength - 3 characters. With 20, that is
            ' 17 characters plus "...".
            displayText = resultItem.Substring(foundTextIndex, (columnLength - 3)) + "..."
          Else
            displayText = "..." + resultItem.Substring(foundTextIndex, (columnLength - 6)) + "..."
          End If
        End If
      ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then

        ' CInt rounds to even, so a column length of 21 gives 10. A column length of 20 also gives
        ' 10.
        Dim foundTextPosition As Integer = CInt(columnLength / 2)
        If Len(resultItem) <= columnLength Then
          displayText = resultItem
        ElseIf (foundTextIndex + Len(prefixText) = columnLength) Then
          displayText = resultItem.Substring(0, columnLength) + "..."
        ElseIf Len(resultItem) - foundTextIndex < foundTextPosition Then
          displayText = "..." + resultItem.Substring(Len(resultItem) - columnLength, columnLength)
        ElseIf foundTextIndex <= foundTextPosition Then
          displayText = resultItem.Substring(0, columnLength) + "..."
        Else
          ' Centers the match. With columnLength 20, a 50-character item and a match at 30, the
          ' result is "..." plus characters 20 to 39 plus "...".
          displayText = "..." + resultItem.Substring(foundTextIndex - foundTextPosition, columnLength) + "..."
        End If
      ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
    
        ' Moves the index to the first whitespace after the matched text, so the shown text ends
        ' with the word holding the match.
        Dim rgWhiteSpace As Regex = New Regex("\s", RegexOptions.IgnoreCase)
        If (rgWhiteSpace.IsMatch(resultItem, (foundTextIndex + Len(prefixText)))) Then
          foundTextIndex = rgWhiteSpace.Match(resultItem, (foundTextIndex + Len(prefixText))).Index
        Else
          foundTextIndex = resultItem.Length
        End If
        If foundTextIndex > Len(resultItem) Then
          foundTextIndex = Len(resultItem)
        End If
        If foundTextIndex <= columnLength Then 'Search result length is less than column length
          If foundTextIndex = Len(resultItem) Then
            displayText = resultItem.Substring(0, foundTextIndex)
          Else
            displayText = resultItem.Substring(0, foundTextIndex) + "..."
          End If
        Else
          If foundTextIndex = Len(resultItem) Then
            displayText = "..." + resultItem.Substring(foundTextIndex - (columnLength - 3), (columnLength - 3))
          Else
            ' With columnLength 20 and an end index of 30 in a 50-character item, this gives "..."
            ' plus characters 16 to 29 plus "...".
            displayText = "..." + resultItem.Substring(foundTextIndex - (columnLength - 6), (columnLength - 6)) + "..."
          End If
        End If
      End If
      ' From here on, the display text is cut down to the single line that contains the match,
      ' keeping any ellipsis.
      foundPositionLen = displayText.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)

      Dim rgNewLineAfterSearchString As Regex = New Regex("(" & vbCrLf & "|" & vbLf & ")", RegexOptions.IgnoreCase)
      Dim startingIndexOfNewLineChar As Integer = -1
      If (rgNewLineAfterSearchString.IsMatch(displayText, foundPositionLen)) Then
      startingIndexOfNewLineChar = rgNewLineAfterSearchString.Match(displayText, foundPositionLen).Index
      End If
      If (startingIndexOfNewLineChar > -1) Then
      If (displayText.EndsWith("...")) Then
      displayText = displayText.Substring(0, startingIndexOfNewLineChar) + "..."
      Else
      displayText = displayText.Substring(0, startingIndexOfNewLineChar)
      End If
      End If

      ' RightToLeft searches backward from the match position, finding the last line break before
      ' it.
      Dim rgNewLineBeforeSearchString As Regex = New Regex("(" & vbCrLf & "|" & vbLf & ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
      Dim endingIndexOfNewLineChar As Integer = -1
      If (rgNewLineBeforeSearchString.IsMatch(displayText, foundPositionLen)) Then
      endingIndexOfNewLineChar = rgNewLineBeforeSearchString.Match(displayText, foundPositionLen).Index
      End If
      If (endingIndexOfNewLineChar > -1) Then
      If (displayText.StartsWith("...")) Then
      displayText = "..." + displayText.Substring(endingIndexOfNewLineChar + rgNewLineBeforeSearchString.Match(displayText, foundPositionLen).Length)
      Else
      displayText = displayText.Substring(endingIndexOfNewLineChar + rgNewLineBeforeSearchString.Match(displayText, foundPositionLen).Length)
      End If
      End If
      ' Duplicates are dropped, so two items that format alike add only one suggestion.
      If (Not displayText Is Nothing) AndAlso (Not resultList.Contains(displayText)) Then
        resultList.Add(displayText)
        recAdded = True
      End If
    End If
    
    Return recAdded
    End Function

        Protected Overridable Sub GetPageSize()
            ' Retrieve the page size from the pagesize control.
            If Me.UserRolesPagination.PageSize.Text.Trim <> "" Then
                Try
                Catch ex As Exception
                ' Ignore errors.
                End Try
            End If
        End Sub

        Protected Overridable Sub AddNewRecords()
            
            ' The final order is: requested blank records first, then new rows carried over from
            ' the post, then the loaded records.
            Dim newRecordList As ArrayList = New ArrayList()
        
            ' Loop though all the record controls and if the record control
            ' does not have a unique record id set, then create a record
            ' and add to the list.
            If Not Me.ResetData Then
                ' Unsaved new rows that are still visible are rebuilt from their ProjectID and
                ' RoleID text, so they survive a reload. Empty text leaves that field unset.
                Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("UserRolesTableControlRepeater"), System.Web.UI.WebControls.Repeater)
                Dim recCtl As UserRolesTableControlRow
                For Each repItem As RepeaterItem In rep.Items
                    recCtl = CType(repItem.FindControl("UserRolesTableControlRow"), UserRolesTableControlRow)

                    If recCtl.Visible AndAlso recCtl.IsNewRecord Then
                        Dim rec As UserRolesRecord = New UserRolesRecord()
          
                        If recCtl.ProjectID.Text <> "" Then
                            rec.Parse(recCtl.ProjectID.Text, BaseUserRolesTable.ProjectID)
                
                        End If
                        If recCtl.RoleID.Text <> "" Then
                            rec.Parse(recCtl.RoleID.Text, BaseUserRolesTable.RoleID)
                
                        End If
                        newRecordList.Add(rec)
                    End If
                Next
            End If

            ' Add any new record to the list.
            Dim index As Integer
            ' Each Insert(0) places a blank record ahead of the carried-over rows.
            For index = 1 To Me.AddNewRecord
                newRecordList.Insert(0, New UserRolesRecord())
            Next
            ' Cleared so the same blank rows are not added again on the next load.
            Me.AddNewRecord = 0

            ' Finally, add any new records to the DataSource.
            If newRecordList.Count > 0 Then
                Dim finalList As ArrayList = New ArrayList(Me.DataSource)
                finalList.InsertRange(0, newRecordList)
            
                Me.DataSource = DirectCast(finalList.ToArray(GetType(UserRolesRecord)), UserRolesRecord())
                
            End If
        End Sub

        Private _DeletedRecordIds As String
        Public Sub AddToDeletedRecordIds(ByVal rec As UserRolesTableControlRow)
            ' New rows have no stored record, so there is nothing to delete later. They are only
            ' hidden.
            If rec.IsNewRecord() Then
                Return
            End If

            If Not Me.DeletedRecordIds Is Nothing AndAlso Me.DeletedRecordIds.Trim <> "" Then
                Me.DeletedRecordIds &= ","
            End If

            ' Each id is wrapped in brackets and joined with commas, as in "[3],[12]". The
            ' brackets let the substring test in InDeletedRecordIds tell id 1 apart from id 12.
            ' Adding the same row twice appends it again, and the test still matches.
            Me.DeletedRecordIds &= "[" & rec.RecordUniqueId & "]"
        End Sub

         Private Function InDeletedRecordIds(ByVal rec As UserRolesTableControlRow) As Boolean
            If Me.DeletedRecordIds Is Nothing OrElse Me.DeletedRecordIds.Trim = "" Then
               Return False
            End If

            Return Me.DeletedRecordIds.IndexOf("[" & rec.RecordUniqueId & "]") >= 0
         End Function

         Public Property DeletedRecordIds() As String
            Get
                Return Me._DeletedRecordIds
            End Get
            Set (ByVal value As String)
                Me._DeletedRecordIds = value
            End Set
         End Property

         Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        
        Try
          DbUtils.StartTransaction
          ' Click handlers only set flags. The single reload happens here, after all postback
          ' events are handled. It is skipped when a handler has reported an error. Load and bind
          ' share one transaction, which is always ended. A failure is shown as an alert instead
          ' of being thrown.
          If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
            ' Re-load the data and update the web page if necessary.
            ' This is typically done during a postback (filter, search button, sort, pagination button).
            ' In each of the other click handlers, simply set DataChanged to True to reload the data.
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
        
            ' Save filter controls to values to session.
        
              If Not Me.CurrentSortOrder Is Nothing Then
                ' The sort order is saved only when one exists. The other values are always
                ' written, even if empty.
                Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
              End If
              
      Me.SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
      Me.SaveToSession(Me, "Page_Size", Me.PageSize.ToString())
          
            Me.SaveToSession(Me, "DeletedRecordIds", Me.DeletedRecordIds)
        End Sub

        Protected Sub SaveControlsToSession_Ajax()
            System.Web.HttpContext.Current.Session("AppRelatvieVirtualPath") = Page.AppRelativeVirtualPath
        End Sub

        Protected Overrides Sub ClearControlsFromSession()
            MyBase.ClearControlsFromSession()
        
            ' Clear filter controls values from the session.
        
              Me.RemoveFromSession(Me, "Order_By")
      Me.RemoveFromSession(Me, "Page_Index")
      Me.RemoveFromSession(Me, "Page_Size")
            
            ' Pending deletions are cleared along with the rest, so they apply only to the request
            ' that restored them.
            Me.RemoveFromSession(Me, "DeletedRecordIds")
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
            
            ' Restores pending deletions, so rows hidden on earlier postbacks stay hidden and are
            ' deleted on save.
            Me.DeletedRecordIds = CType(Me.ViewState("DeletedRecordIds"), String)

        End Sub

        Protected Overrides Function SaveViewState() As Object
            ' Save the sort order
            If Not Me.CurrentSortOrder Is Nothing Then
                Me.ViewState("UserRolesTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
            End If
                  
            Me.ViewState("Page_Index") = Me.PageIndex
            Me.ViewState("Page_Size") = Me.PageSize
            
            Me.ViewState("DeletedRecordIds") = Me.DeletedRecordIds
            Return MyBase.SaveViewState()
        End Function

        Public Overridable Sub UserRolesPagination_FirstPage_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
        
          Try
            ' Set PageIndex to the first page. DataChanged handler is called during PreRender
            ' and this data will be fetched from the database.
            '
            Me.PageIndex = 0
            ' On failure, ErrorOnPage prevents the PreRender reload.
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
            '
            Me.DisplayLastPage = True
            ' The last page number is not known until LoadData counts the records, so only a flag
            ' is set here.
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
            ' Increment the PageIndex sinc we are going the next page. DataChanged handler is called
            ' during PreRender will fetch this new page of data.
            '
            Me.PageIndex += 1
            ' There is no upper bound check here. LoadData clamps an index past the end.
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
            ' The PageSize is changed by the end user. Since this does not require a trip to the
            ' server, there is no need to set the DataChanged flag or anything else. These will be
            ' automatically taken care of since we will make it to the server for some other event.
            '
            ' Ensure that you are starting at the right record. Try to preserve
            ' the approximate position in the table.
            '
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
            ' Decrement the PageIndex sinc we are going the previous page. DataChanged handler is called
            ' during PreRender will fetch this new page of data.
            '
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
        Public Overridable Sub ProjectIDLabel1_Click(ByVal sender As Object, ByVal args As EventArgs)
            ' Sort ascending by ProjectID.
            ' Check if the Order By list contains this column.
                Dim o As OrderByItem = Me.CurrentSortOrder.Find(BaseUserRolesTable.ProjectID)
            ' Clicking a column not in the sort order replaces the whole order with that column,
            ' ascending. Clicking it again reverses its direction.
            If o Is Nothing Then
                ' Reset the list - clear all sort columns.
                Me.CurrentSortOrder.Reset()

                ' Add this column as the primary sort column.
                Me.CurrentSortOrder.Add(BaseUserRolesTable.ProjectID, OrderByItem.OrderDir.Asc)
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
            ' Same toggle rule as the ProjectID header.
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
                     ' Pages are rounded up: 25 records at 10 per page give Math.Ceiling(2.5) = 3
                     ' pages. The "/" operator divides as Double, so the partial last page is
                     ' counted. When PageSize is 0 or less, TotalPages keeps its earlier value.
                     ' PageSize must therefore be set before TotalRecords, as LoadData does.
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

        Public Property AddNewRecord() As Integer
            Get
                Return Me._AddNewRecord
            End Get
            Set (ByVal value As Integer)
                Me._AddNewRecord = value
            End Set
        End Property

        Private _AddNewRecord As Integer = 0
        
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
        
        Public ReadOnly Property ProjectIDLabel1() As LinkButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDLabel1"), LinkButton)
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

        Public ReadOnly Property UserRolesTitle() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesTitle"), System.Web.UI.WebControls.Literal)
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
            ' This is typically called when linking to detail page or specifying a return URL to this page.
            '
            ' Optionally, a 'bEncrypt' parameter can be sent to indicate whether the query string arguments need
            ' to be encrypted. Encryption is typically needed when sensitive data is passed in the URL.
        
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

            ' recCtl is Nothing when no row is selected. That is allowed only for URLs without "{"
            ' tokens.
            Return Me.ModifyRedirectUrl(url, arg, recCtl, bEncrypt)
        End Function

        Public Function GetSelectedRecordControl() As UserRolesTableControlRow
            
            Return Nothing
        End Function

        Public Function GetSelectedRecordControls() As UserRolesTableControlRow()
            
            Dim selectedList As New ArrayList()
        
            Return DirectCast(selectedList.ToArray(GetType(UserRolesTableControlRow)), UserRolesTableControlRow())
        End Function

        ''' <summary>
        ''' Throws when no row is selected. Deferred deletion records the id and hides the row until
        ''' SaveData. Immediate deletion removes the row at once and reloads in PreRender.
        ''' </summary>
        Public Overridable Sub DeleteSelectedRecords(ByVal deferDeletion As Boolean)
        Dim recList() As UserRolesTableControlRow = Me.GetSelectedRecordControls()
            If recList.Length = 0 Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If
            
            Dim recCtl As UserRolesTableControlRow
            For Each recCtl In recList
                If deferDeletion Then
                        If Not recCtl.IsNewRecord Then
                            
                        Me.AddToDeletedRecordIds(recCtl)
                        
                        End If
                        ' Hidden rows are skipped by SaveData unless their id is listed for
                        ' deletion.
                        recCtl.Visible = False
                    
                Else
                    
                    recCtl.Delete()
                
                    ' Setting the DataChanged to True results in the page being refreshed with
                    ' the most recent data from the database. This happens in PreRender event
                    ' based on the current sort, search and filter criteria.
                    '
                    Me.DataChanged = True
                    Me.ResetData = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns every row in repeater order, including hidden and new ones.
        ''' </summary>
        Public Function GetRecordControls() As UserRolesTableControlRow()
        
            Dim recList As New ArrayList()
            Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("UserRolesTableControlRepeater"), System.Web.UI.WebControls.Repeater)
            Dim recCtl As UserRolesTableControlRow
            For Each repItem As RepeaterItem In rep.Items
                recCtl = CType(repItem.FindControl("UserRolesTableControlRow"), UserRolesTableControlRow)
                recList.Add(recCtl)
            Next

            Return DirectCast(recList.ToArray(GetType(UserRolesTableControlRow)), UserRolesTableControlRow())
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
