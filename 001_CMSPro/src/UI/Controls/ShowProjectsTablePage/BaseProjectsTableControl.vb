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

Namespace UI.Controls.ShowProjectsTablePage

''
' Base class for the ProjectsTableControl control on the ShowProjectsTablePage page.
' Do not modify this class. Instead override any method in ProjectsTableControl.
Public Class BaseProjectsTableControl
        Inherits BaseApplicationTableControl

#Region "Section 1: Do not modify this part."

        ''
        ' Initialize the control. Setup any DataSource events. Restore the sort order.
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
            AddHandler Me.ProjectsPagination.FirstPage.Click, AddressOf ProjectsPagination_FirstPage_Click
            AddHandler Me.ProjectsPagination.LastPage.Click, AddressOf ProjectsPagination_LastPage_Click
            AddHandler Me.ProjectsPagination.NextPage.Click, AddressOf ProjectsPagination_NextPage_Click
            AddHandler Me.ProjectsPagination.PageSizeButton.Click, AddressOf ProjectsPagination_PageSizeButton_Click
            AddHandler Me.ProjectsPagination.PreviousPage.Click, AddressOf ProjectsPagination_PreviousPage_Click
            AddHandler Me.ProjectNameLabel1.Click, AddressOf ProjectNameLabel1_Click
            AddHandler Me.ProjectURLLabel.Click, AddressOf ProjectURLLabel_Click
            AddHandler Me.ProjectsNewButton.Click, AddressOf ProjectsNewButton_Click

            ' Setup the sort order.
            If InSession(Me, "Order_By") = True Then
                ' The sort order round-trips as the XML text written by SaveControlsToSession.
                Me.CurrentSortOrder = OrderBy.FromXmlString(GetFromSession(Me, "Order_By", Nothing))
            Else
                Me.CurrentSortOrder = New OrderBy(true, true)
                
            End If

            ' The stored strings, or the defaults "20" and "0", are converted to Integer on
            ' assignment. A non-numeric stored value would raise a conversion error here.
            Me.PageSize = GetFromSession(Me, "Page_Size", "20")
            Me.PageIndex = GetFromSession(Me, "Page_Index", "0")

            ' The session values are read once and then removed, so they seed the control only on
            ' the first request after they were stored. On a postback, LoadViewState runs after
            ' Init and overrides these values.
            Me.ClearControlsFromSession()
            
        End Sub

        ''
        ' Load data from the data source while adding sort icons to column headers.
        ' Add any column selectors and add rows marked for deletion back to the table.
        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            SaveControlsToSession_Ajax()
            
            Page.Authorize(ProjectsNewButton, "1")
        End Sub ' Page_Load


        ''
        ' Load the data source. Attempt to maintain the currently selected record if any.
        Public Overridable Sub LoadData()
            Try
                Dim wc As WhereClause = Me.CreateWhereClause()
                ' A clause that says not to run the query yields a table holding only new rows,
                ' with no database call. A Nothing clause falls through to the normal query.
                If wc IsNot Nothing AndAlso Not wc.RunQuery Then
                    ' Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = DirectCast(alist.ToArray(GetType(ProjectsRecord)), ProjectsRecord())
                    ' Add records to from the Add New Record panel. 
                    Me.AddNewRecords()

                    Return
                End If

                Dim sortOrder As OrderBy = CreateOrderBy()

                GetPageSize()

                Me.TotalRecords = ProjectsTable.GetRecordCount(wc)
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
                    Me.DataSource = DirectCast(alist.ToArray(GetType(ProjectsRecord)), ProjectsRecord())
                Else
                    ' When blank rows were requested, the list is rebuilt from the row controls
                    ' already on the page instead of being queried again, so values the user has
                    ' typed are not lost. New rows are skipped here because AddNewRecords puts
                    ' them back at the front.
                    If Me.AddNewRecord > 0 Then
                    ' This code is called when new records have been added to the table and 
                    ' the current list of records must be refreshed according to the 
                    ' current sort column and direction
                        Dim rc As ProjectsTableControlRow
                        Dim alist As New ArrayList
                        For Each rc In Me.GetRecordControls()
                            'Add only saved records other new added records are already in the list
                            If rc.IsNewRecord = False Then
                                ' GetUIData copies the posted field values onto the fetched
                                ' record. The rebuilt list therefore shows the user's unsaved
                                ' edits rather than the stored values.
                                rc.DataSource = rc.GetRecord()
                                rc.GetUIData()
                                alist.Add(rc.DataSource)
                            End If
                        Next rc
                        Me.DataSource = DirectCast(alist.ToArray(GetType(ProjectsRecord)), ProjectsRecord())
                    Else
                        ' Load the data source from the database
                        Me.DataSource = ProjectsTable.GetRecords(wc, sortOrder, Me.PageIndex, Me.PageSize)
                    End If
                End If
                ' This runs on both the query path and the rebuild path, so any unsaved new rows
                ' and requested blank rows always sit ahead of the stored records.
                Me.AddNewRecords()
                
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

            ' Setup the pagination controls.
            BindPaginationControls()

            ' Bind the repeater with the list of records to expand the UI.
            Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ProjectsTableControlRepeater"), System.Web.UI.WebControls.Repeater)
            ' The repeater is bound first so that its row items exist before each row is given its
            ' own record.
            rep.DataSource = Me.DataSource
            rep.DataBind()

            Dim index As Integer = 0
            For Each repItem As System.Web.UI.WebControls.RepeaterItem In rep.Items
                ' Loop through all rows in the table, set its DataSource and call DataBind().
                Dim recControl As ProjectsTableControlRow = DirectCast(repItem.FindControl("ProjectsTableControlRow"), ProjectsTableControlRow)
                ' The index pairing relies on the repeater creating exactly one item per record,
                ' in DataSource order.
                recControl.DataSource = Me.DataSource(index)
                recControl.DataBind()
                ' Rows marked for deletion stay in the data and in the repeater but are hidden.
                ' Their ids survive until SaveData deletes them, and the user can still cancel by
                ' not saving.
                recControl.Visible = Not Me.InDeletedRecordIds(recControl)
                index += 1
            Next
        End Sub

        ''
        ' Populates the pagination controls.
        Protected Overridable Sub BindPaginationControls()
            ' Setup the pagination controls.

            ' Bind the buttons for ProjectsTableControl pagination.

            Me.ProjectsPagination.FirstPage.Enabled = Not (Me.PageIndex = 0)
            ' These buttons are disabled on the last page. When there are no pages, PageIndex 0
            ' does not equal TotalPages - 1 (-1), so the button would stay enabled without the
            ' explicit check below.
            Me.ProjectsPagination.LastPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            If Me.TotalPages = 0 Then
                Me.ProjectsPagination.LastPage.Enabled = False
            End If
            Me.ProjectsPagination.NextPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            If Me.TotalPages = 0 Then
                Me.ProjectsPagination.NextPage.Enabled = False
            End If
            Me.ProjectsPagination.PreviousPage.Enabled = Not (Me.PageIndex = 0)

            ' Bind the pagination labels.

            If Me.TotalPages > 0 Then
                ' Page numbers are shown 1-based. "0" is shown when there is nothing to page
                ' through.
                Me.ProjectsPagination.CurrentPage.Text = (Me.PageIndex + 1).ToString()
            Else
                Me.ProjectsPagination.CurrentPage.Text = "0"
            End If
            Me.ProjectsPagination.PageSize.Text = Me.PageSize.ToString()
            Me.ProjectsTotalItems.Text = Me.TotalRecords.ToString()
            Me.ProjectsPagination.TotalItems.Text = Me.TotalRecords.ToString()
            Me.ProjectsPagination.TotalPages.Text = Me.TotalPages.ToString()
        End Sub

        ''
        ' Persist control values and any other state to the database.
        ' Only persist values to the database, not the UI.
        Public Overridable Sub SaveData()
            Dim recCtl As ProjectsTableControlRow
            For Each recCtl In Me.GetRecordControls()
                ' Update all records that are not marked for deletion.
                If Me.InDeletedRecordIds(recCtl) Then
                    recCtl.Delete()
                ElseIf recCtl.Visible Then
                    recCtl.SaveData()
                End If
            Next

            ' Reset the data so that the control will be re-created from scratch.
            
            Me.DataChanged = True
            ' ResetData makes PreRender reload from the database and stops AddNewRecords from
            ' re-adding rows that were just saved.
            Me.ResetData = True
        End Sub

    
        ''
        ' Creates an OrderBy object with the user's sort preferences.
        Public Overridable Function CreateOrderBy () As OrderBy
            CreateOrderBy = Me.CurrentSortOrder
        End Function


        ''
        ' Create a where clause for the filter specified in the URL.
        ' This function returns a Where Clause that can be used in the query to filter the data displayed
        ' in the current page.  The specific filter is specified by the user by clicking a URL that 
        ' contains a filter clause. 
        ' For example, if the user clicks the URL index.aspx?Employees.FirstName=xyz on the page
        ' SecurityPage, then only the rows with the FirstName of xyz are rendered. 
        ' In order for the filter to work, the xyz must exactly match the string in the table.
        Public Overridable Function CreateWhereClause() As WhereClause

            ' By default null is returned since by default the page about ProjectsTableControl
            ' displays data from  all rows in the Employee table.  Set the InnerFilter property of this table to filter the query.

            ProjectsTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()
            
            Return wc
        End Function


        ''
        ' Create a where clause for the filter specified in the URL.
        ' This function returns a Where Clause that can be used in the query to filter the data displayed
        ' in the current page.  The specific filter is specified by the user by clicking a URL that 
        ' contains a filter clause. 
        ' For example, if the user clicks the URL index.aspx?Employees.FirstName=xyz on the page
        ' SecurityPage, then only the rows with the FirstName of xyz are rendered. 
        ' In order for the filter to work, the xyz must exactly match the string in the table.
        Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String) As WhereClause

            ' By default null is returned since by default the page about ProjectsTableControl
            ' displays data from  all rows in the Employee table.  Set the InnerFilter property of this table to filter the query.

            ProjectsTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()

            ' Following code makes the page work when deployed on a web farm
            Dim pagepath As String = CType(System.Web.HttpContext.Current.Session("AppRelatvieVirtualPath"), String)
            
            Return wc
        End Function

        ''
        ' Format each auto type ahead item search string into a list of suggestions.
        ' This function takes the db returned match string and formats the string 
        ' according to the design time property settings.
        Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean

        ' retIndex is the case-insensitive position of the prefix in the item, or -1 when it does
        ' not occur. The function returns True only when a new suggestion was added, and False
        ' otherwise.
        Dim retIndex As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
        Dim suggest As String = ""
        Dim startsWith As Boolean = False
        Dim added As Boolean = False

            ' Create the search string for the findings that start with the search phrase
            If (StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And retIndex <> 0) Then

                ' The separator pattern and the escaped prefix are joined into one regular
                ' expression. A match moves retIndex to the start of the
                ' separator before the matched word.
                Dim reg1 As New System.Text.RegularExpressions.Regex(AutoTypeAheadWordSeparators & System.Text.RegularExpressions.Regex.Escape(prefixText), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If reg1.IsMatch(resultItem) Then

                    retIndex = reg1.Match(resultItem).Index
                    startsWith = True
                End If

                If Not (resultItem.Chars(retIndex).ToString() = " ") Then

                    Dim reg2 As New System.Text.RegularExpressions.Regex("\S*" & AutoTypeAheadWordSeparators & System.Text.RegularExpressions.Regex.Escape(prefixText), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If reg2.IsMatch(resultItem) Then

                        retIndex = reg2.Match(resultItem).Index
                        startsWith = True
                    End If
                End If
            End If

            ' An item is formatted only if it starts with the prefix, has a word-start match, or
            ' the search mode allows a match anywhere. Every other item is silently skipped.
            If (retIndex = 0 Or startsWith = True Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring")) Then

                If (StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring")) Then

                    Dim reg As New System.Text.RegularExpressions.Regex("\S*" & System.Text.RegularExpressions.Regex.Escape(prefixText), System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                    If (StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso reg.IsMatch(resultItem)) Then

                        retIndex = reg.Match(resultItem).Index
                        startsWith = True
                    End If

                    ' Suggestions are cut to columnLength characters, ellipses included. Example
                    ' with columnLength 20 and a 30-character item: a match at 0 gives 17
                    ' characters plus "...". A match at 10 leaves 20 characters, which fit after
                    ' "...". Otherwise the result is "..." plus 14 characters plus "...".
                    If ((Len(resultItem) - retIndex) <= columnLength) Then

                        If retIndex = 0 Then

                            suggest = resultItem
                        Else

                            suggest = "..." & resultItem.Substring(retIndex, Len(resultItem) - retIndex)
                        End If
                    Else

                        If retIndex = 0 Then

                            suggest = resultItem.Substring(retIndex, columnLength - 3) & "..."
                        Else

                            suggest = "..." & resultItem.Substring(retIndex, columnLength - 6) & "..."
                        End If
                    End If

                ElseIf (StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring")) Then

                    ' CInt rounds halves to even, so a columnLength of 20 gives 10, and 15 gives
                    ' 8, since 7.5 rounds to 8. This is how many characters are kept before the
                    ' match.
                    Dim substringLength As Integer = CInt(columnLength / 2)

                    If (Len(resultItem) <= columnLength) Then

                        suggest = resultItem
                    Else

                        If retIndex + Len(prefixText) = columnLength Then
                            suggest = resultItem.Substring(0, columnLength) & "..."

                        Else

                            If (Len(resultItem) - retIndex < substringLength) Then

                                suggest = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                            Else

                                ' If the match lies within the first half-width, the item is shown
                                ' from its start. Otherwise the window starts half a width before
                                ' the match. Example with width 20 and the match at 25: the window
                                ' starts at 15, with "..." on both sides.
                                If (retIndex <= substringLength) Then

                                    suggest = resultItem.Substring(0, columnLength) & "..."
                                Else

                                    suggest = "..." & resultItem.Substring(retIndex - substringLength, columnLength) & "..."
                                End If
                            End If
                        End If
                    End If

                ElseIf (StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring")) Then

                    ' In this mode the cut falls at the first whitespace after the matched text, or
                    ' at the end of the item. Example: in "alpha beta gamma" with the match at 6,
                    ' the cut falls at index 10.
                    Dim reg As New System.Text.RegularExpressions.Regex("\s", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                    If (reg.IsMatch(resultItem, retIndex + Len(prefixText))) Then

                        retIndex = reg.Match(resultItem, retIndex + Len(prefixText)).Index
                    Else

                        retIndex = resultItem.Length()
                    End If

                    If retIndex > Len(resultItem) Then

                        retIndex = Len(resultItem)
                    End If

                    ' If the cut point fits the width, the item is shown from its start. Otherwise
                    ' the last columnLength - 3 characters before the cut are kept, or
                    ' columnLength - 6 when text follows, so that both ellipses fit.
                    If retIndex <= columnLength Then

                        If retIndex = Len(resultItem) Then

                            suggest = resultItem.Substring(0, retIndex)
                        Else

                            suggest = resultItem.Substring(0, retIndex) & "..."
                        End If
                    Else

                        If retIndex = Len(resultItem) Then

                            suggest = "..." & resultItem.Substring((retIndex - (columnLength - 3)), columnLength - 3)
                        Else

                            suggest = "..." & resultItem.Substring((retIndex - (columnLength - 6)), columnLength - 6) & "..."
                        End If
                    End If
                End If

                ' The suggestion is trimmed to the single line that contains the prefix. The first
                ' search runs forward from the prefix, and the right-to-left search finds the last
                ' line break before it.
                Dim indexPrefix As Integer = suggest.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)

                ' Find the new line char from the found index of the query string
                Dim nReg1 As New System.Text.RegularExpressions.Regex("(" & Chr(13) & Chr(10) & "|" & Chr(10) & ")", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Dim retIndex1 As Integer = -1

                If (nReg1.IsMatch(suggest, indexPrefix)) Then
                    retIndex1 = nReg1.Match(suggest, indexPrefix).Index
                End If

                ' New line char found after the query string
                If (retIndex1 > -1) Then

                    If (suggest.EndsWith("...")) Then

                        ' Delete the new line char and the characters after that to the end
                        suggest = suggest.Substring(0, retIndex1) & "..."
                    Else

                        ' Delete the new line char and the characters after that to the end
                        suggest = suggest.Substring(0, retIndex1)
                    End If
                End If

                ' Find the new line char from the found index of the query string
                Dim nReg2 As New System.Text.RegularExpressions.Regex("(" & Chr(13) & Chr(10) & "|" & Chr(10) & ")", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.RightToLeft)
                Dim retIndex2 As Integer = -1

                If (nReg2.IsMatch(suggest, indexPrefix)) Then
                    retIndex2 = nReg2.Match(suggest, indexPrefix).Index
                End If

                ' New line char found before the query string
                If (retIndex2 > -1) Then

                    If (suggest.StartsWith("...")) Then

                        ' Delete everything starting from the beginning up to and including the new line char
                        suggest = "..." & suggest.Substring(retIndex2 + nReg2.Match(suggest, indexPrefix).Length)
                    Else

                        ' Delete everything starting from the beginning up to and including the new line char
                        suggest = suggest.Substring(retIndex2 + nReg2.Match(suggest, indexPrefix).Length)
                    End If
                End If

                ' The same suggestion is never added twice. A duplicate leaves the result False.
                If (Not suggest Is Nothing AndAlso Not resultList.Contains(suggest)) Then

                    resultList.Add(suggest)
                    FormatSuggestions = True
                End If
            End If
        End Function


        ''
        ' Get the page size from the pagination control.
        Protected Overridable Sub GetPageSize()
            If (ProjectsPagination.PageSize.Text.Trim() <> "") Then

                Try

                Catch ex As Exception
                End Try
            End If
        End Sub


        ''
        ' Add any new records to the list.
        Protected Overridable Sub AddNewRecords()
            Dim newRecordList As ArrayList = New ArrayList()

            ' Loop though all the record controls and if the record control
            ' does not have a unique record id set, then create a record
            ' and add to the list.
            If Not Me.ResetData Then
                Dim recCtl As ProjectsTableControlRow
                Dim repItem As System.Web.UI.WebControls.RepeaterItem
                Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ProjectsTableControlRepeater"), System.Web.UI.WebControls.Repeater)
                For Each repItem In rep.Items
                    recCtl = repItem.FindControl("ProjectsTableControlRow")

                    ' A row hidden by a deferred delete is left out, so a discarded new row
                    ' disappears without ever getting a record id.
                    If recCtl.Visible AndAlso recCtl.IsNewRecord() Then

                        Dim rec As ProjectsRecord = New ProjectsRecord()
                        If (recCtl.ProjectName.Text <> "") Then
                            rec.Parse(recCtl.ProjectName.Text, ProjectsTable.ProjectName)
                        End If
                        If (recCtl.ProjectURL.Text <> "") Then
                            rec.Parse(recCtl.ProjectURL.Text, ProjectsTable.ProjectURL)
                        End If
                        newRecordList.Add(rec)
                    End If
                Next
            End If

            ' Add any new record to the list.
            Dim index As Integer = 0

            ' Each requested blank row is inserted at position 0, ahead of the rows rebuilt above.
            ' The counter is then zeroed so the same blanks are not added again on the next load.
            For index = 1 To Me.AddNewRecord
                newRecordList.Insert(0, New ProjectsRecord())
            Next
            Me.AddNewRecord = 0

            ' Finally, add any new records to the DataSource.
            If newRecordList.Count > 0 Then
                ' The new records are placed before the existing DataSource, so the row order on
                ' the page is new rows first, then stored rows.
                Dim finalList As ArrayList = New ArrayList(Me.DataSource)
                finalList.InsertRange(0, newRecordList)

                Me.DataSource = DirectCast(finalList.ToArray(GetType(ProjectsRecord)), ProjectsRecord())
            End If
        End Sub

        
        ''
        ' This function handles the delete button click event.
        Sub AddToDeletedRecordIds(ByVal rec As ProjectsTableControlRow)
            ' A new row has no stored record to delete. Hiding it is enough, so it is never added
            ' to the list.
            If rec.IsNewRecord() Then
                Return
            End If

            If Not Me.DeletedRecordIds Is Nothing AndAlso Me.DeletedRecordIds.Trim <> "" Then
                Me.DeletedRecordIds &= ","
            End If

                ' Each id is wrapped in brackets so that a lookup for "[12]" cannot match inside
                ' "[123]". After two deferred deletions the value reads like "[3],[17]". The
                ' commas only separate entries and are never parsed.
                Me.DeletedRecordIds &= "[" & rec.RecordUniqueId & "]"
        End Sub

        ''
        ' Determines whether the record is marked for deletion.
        ' The Delete button is click which causes the record to be marked for deletion.  
        ' Once marked for deletion the user can save all the changes in bulk.
        Private Function InDeletedRecordIds(ByVal rec As ProjectsTableControlRow) As Boolean
            If Me.DeletedRecordIds Is Nothing OrElse Me.DeletedRecordIds.Trim = "" Then
                Return False
            End If

            ' A plain substring search is enough here because every stored id carries its own
            ' brackets. A null or blank list always means nothing is marked.
            Return Me.DeletedRecordIds.IndexOf("[" & rec.RecordUniqueId & "]") >= 0
        End Function
    
        ''
        ' The Record Unique Ids of the records deleted in the table.
        Public Property DeletedRecordIds As String
            Get
                Return Me._DeletedRecordIds
            End Get
            Set (ByVal value As String)
                Me._DeletedRecordIds = value
            End Set
        End Property
        Private _DeletedRecordIds As String

        ''
        ' This is called when a postback occurs and the page about ProjectsTableControl is rendered.
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            Try
                DbUtils.StartTransaction
                ' The data is reloaded only when nothing failed on this request. After an error
                ' the posted values stay on screen instead of being replaced by stored data.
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

            ' Save filter controls to values to session.

            If Not Me.CurrentSortOrder Is Nothing Then
                Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
            End If
            Me.SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
            Me.SaveToSession(Me, "Page_Size", Me.PageSize.ToString())

            ' The marked ids travel with the paging and sort values, so they also come back the
            ' next time Init reads the session.
            Me.SaveToSession(Me, "DeletedRecordIds", Me.DeletedRecordIds)
        End Sub
    
        ''
        ' Save the state of various UI controls to the session.
        Protected Sub SaveControlsToSession_Ajax()
            ' Save filter controls to values to session.

            ' Following code makes the page work when deployed on a web farm
            System.Web.HttpContext.Current.Session("AppRelatvieVirtualPath") = Page.AppRelativeVirtualPath
        End Sub
        ''
        ' Clears the state of various UI controls from the session.
        Protected Overrides Sub ClearControlsFromSession()
            MyBase.ClearControlsFromSession()

            ' Clear filter controls values from the session.

            Me.RemoveFromSession(Me, "Order_By")
            Me.RemoveFromSession(Me, "Page_Index")
            Me.RemoveFromSession(Me, "Page_Size")
            
            Me.RemoveFromSession(Me, "DeletedRecordIds")  
        End Sub

        ''
        ' Load view state for the various control state variables.
        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)

            Dim orderByStr As String = CType(ViewState("ProjectsTableControl_OrderBy"), String)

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

            ' Restoring the marked ids keeps deferred deletions across postbacks until SaveData
            ' runs.
            Me.DeletedRecordIds = ViewState("DeletedRecordIds")

        End Sub

        ''
        ' Save view state for the various control state variables.
        Protected Overrides Function SaveViewState() As Object
            ' Save the sort order.
            
            If Not Me.CurrentSortOrder Is Nothing Then
                ' When there is no sort order, the key is not written, and LoadViewState falls
                ' back to a new default OrderBy.
                ViewState("ProjectsTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
            End If
            ViewState("Page_Index") = Me.PageIndex
            ViewState("Page_Size") = Me.PageSize
            ViewState("DeletedRecordIds") = Me.DeletedRecordIds

            ' The values are written into ViewState before the base call so they are included in
            ' the state it returns.
            Return MyBase.SaveViewState()
        End Function

        
        'Generate the event handling functions for pagination events.
        
        ' event handler for ImageButton
        Public Overridable Sub ProjectsPagination_FirstPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 
        
            Try
                
                Me.PageIndex = 0
                Me.DataChanged = True
            Catch ex As Exception
                Me.Page.ErrorOnPage = True
    
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                
            End Try

        End Sub
        ' event handler for ImageButton
        Public Overridable Sub ProjectsPagination_LastPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 
        
            Try
                
                ' The target index is not known until the record count is loaded, so only a flag
                ' is set. LoadData turns it into TotalPages - 1.
                Me.DisplayLastPage = True 
                Me.DataChanged = True
            Catch ex As Exception
                Me.Page.ErrorOnPage = True
    
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                
            End Try

        End Sub
        ' event handler for ImageButton
        Public Overridable Sub ProjectsPagination_NextPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 
        
            Try
                
                ' There is no upper bound check here. Moving past the last page is pulled back by
                ' the clamp in LoadData, so index 2 of 3 pages goes to 3 and is loaded as 2.
                Me.PageIndex = Me.PageIndex + 1
                Me.DataChanged = True
            Catch ex As Exception
                Me.Page.ErrorOnPage = True
    
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                
            End Try

        End Sub
        ' event handler for Button with Layout
        Public Overridable Sub ProjectsPagination_PageSizeButton_Click(ByVal sender As Object, ByVal args As EventArgs) 
        
            Try
                
                Me.DataChanged = True
                ' Both values are read from the pager text. A non-numeric entry throws, which sets
                ' ErrorOnPage and skips the reload. DataChanged is set before parsing but has no
                ' effect once the error flag is set.
                Me.PageSize = Integer.Parse(Me.ProjectsPagination.PageSize.Text)
                ' The page box is 1-based, so entering "3" selects index 2. Values out of range
                ' are clamped by LoadData.
                Me.PageIndex = Integer.Parse(Me.ProjectsPagination.CurrentPage.Text) - 1
            Catch ex As Exception
                Me.Page.ErrorOnPage = True
    
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                
            End Try

        End Sub
        ' event handler for ImageButton
        Public Overridable Sub ProjectsPagination_PreviousPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 
        
            Try
                
                ' The index never drops below 0. Clicking on the first page leaves DataChanged
                ' unset, so there is no reload.
                If Me.PageIndex > 0 Then
                    Me.PageIndex = Me.PageIndex - 1
                    Me.DataChanged = True
                End If
            Catch ex As Exception
                Me.Page.ErrorOnPage = True
    
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                
            End Try

        End Sub

    
        ' event handler for LinkButton
        Public Overridable Sub ProjectNameLabel1_Click(ByVal sender As Object, ByVal args As EventArgs) 

            ' Clicking the column already in the sort reverses its direction. Clicking any other
            ' column replaces the whole sort with this column, ascending.
            Dim exp As OrderByItem = Me.CurrentSortOrder.Find(ProjectsTable.ProjectName)
            If exp Is Nothing Then
                Me.CurrentSortOrder.Reset
                Me.CurrentSortOrder.Add(ProjectsTable.ProjectName, OrderByItem.OrderDir.Asc)
            Else
                exp.Reverse
            End If

            Me.DataChanged = True
        
        End Sub
    
        ' event handler for LinkButton
        Public Overridable Sub ProjectURLLabel_Click(ByVal sender As Object, ByVal args As EventArgs) 

            ' This follows the same rule as the name column: reverse if present, otherwise reset
            ' to an ascending sort on the URL alone.
            Dim exp As OrderByItem = Me.CurrentSortOrder.Find(ProjectsTable.ProjectURL)
            If exp Is Nothing Then
                Me.CurrentSortOrder.Reset
                Me.CurrentSortOrder.Add(ProjectsTable.ProjectURL, OrderByItem.OrderDir.Asc)
            Else
                exp.Reverse
            End If

            Me.DataChanged = True
        
        End Sub
    
        
        Public Overridable Sub ProjectsNewButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 

            Dim url As String = "../Projects/AddProjectsPage.aspx"
            Dim shouldRedirect As Boolean = True
            Dim qStr As String = Nothing

            Dim destPageId As String = Nothing
            Dim destTabId As String = Nothing
            Dim panelClientId As String = Nothing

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
            ElseIf (qStr IsNot Nothing AndAlso Not shouldRedirect) Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
        End Sub

    #End Region

    
  #Region "Section 3: Do not modify this section."

        ''
        ' This property provides direct access to the page size. You may want to directly sets
        ' the page size when the end user selects a new page size from a combobox or textbox.  When the
        ' page size is changed, then the data grid is re-bound to the database to retrieve the new set
        ' of records.
        Public Property PageSize As Integer
            Get
                Return Me._PageSize
            End Get
            Set
                Me._PageSize = value
            End Set
        End Property
        Private _PageSize As Integer

        ''
        ' This is the page being displayed when the page loads.  If the page index is changed, then
        ' the data grid is re-bound to the database to display the current page.
        Public Property PageIndex As Integer 
            Get
                Return Me._PageIndex
            End Get
            Set
                Me._PageIndex = value
            End Set
        End Property
        Private _PageIndex As Integer 

        ''
        ' This property represents the total number of records that belong to the data grid.  The number is independent
        ' of the actual number of records being displayed by the data grid.  The data grid can display all
        ' records, in which case, the page size is equal to the total records found in the database.  Or, 
        ' each page can contain 50 records where the PageSize is 50, but the TotalRecords is however many
        ' rows you have in the database.
        Public Property TotalRecords As Integer
            Get
                Return Me._TotalRecords
            End Get
            Set
                If Me.PageSize > 0 Then
                    ' TotalPages is recomputed only while PageSize is positive. With a page size
                    ' of 0, it keeps its previous value. Example: 45 records at a page size of 20
                    ' give Ceiling(2.25) = 3 pages. PageSize must therefore be set before
                    ' TotalRecords is assigned.
                    Me.TotalPages = CInt(Math.Ceiling(value / Me.PageSize))
                End If
                Me._TotalRecords = value
            End Set
        End Property
        Private _TotalRecords As Integer

        ''
        ' This property contains the total number of pages.  This number is obtained by calculated
        ' CInt(Math.Ceiling(Me.TotalRecords / Me.PageSize)).
        Public Property TotalPages As Integer 
            Get
                Return Me._TotalPages
            End Get
            Set
                Me._TotalPages = value
            End Set
        End Property
        Private _TotalPages As Integer 

        ''
        ' This property is used when an end user clicks on the LastPage imageButton. 
        ' Data are bound twice to the datagrid, with the first time determine the total
        ' number of pages when page size is applied.  The second time, the datagrid is bound
        ' to the last page. 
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
        ' This value is set to true when the end user clicks on any ImageButton on the pagination control.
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
        
        Public Property AddNewRecord As Integer
            Get
                Return Me._AddNewRecord
            End Get
            Set
                Me._AddNewRecord = value
            End Set
        End Property
        Private _AddNewRecord As Integer = 0
        
        Public Property CurrentSortOrder As OrderBy
            Get
                Return Me._CurrentSortOrder
            End Get
            Set
                Me._CurrentSortOrder = value
            End Set
        End Property
        Private _CurrentSortOrder As OrderBy = Nothing
    Public Property DataSource() As ProjectsRecord() 
        Get
            Return Me._DataSource
        End Get
        Set
            Me._DataSource = value
        End Set
    End Property
    Private _DataSource() As ProjectsRecord = Nothing
    
        ''
        ' The button for sorting the table data by ProjectName
        Public ReadOnly Property ProjectNameLabel1() As System.Web.UI.WebControls.LinkButton
            Get
        
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectNameLabel1"), System.Web.UI.WebControls.LinkButton)
                
            End Get
        End Property
    
        ''
        ' The button for adding new records
        Public ReadOnly Property ProjectsNewButton() As System.Web.UI.WebControls.ImageButton
            Get
        
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectsNewButton"), System.Web.UI.WebControls.ImageButton)
                
            End Get
        End Property
    
        ''
        ' The user control that displays the page numbers and next page and previous page buttons.
        Public ReadOnly Property ProjectsPagination() As IPagination
            Get
        
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectsPagination"), IPagination)
                
            End Get
        End Property
    
        ''
        ' The literal for displaying the table title (Get calls made only in read mode)
        Public ReadOnly Property ProjectsTitle() As System.Web.UI.WebControls.Literal
            Get
        
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectsTitle"), System.Web.UI.WebControls.Literal)
                
            End Get
        End Property
    
        ''
        ' The label containing the total number of items
        Public ReadOnly Property ProjectsTotalItems() As System.Web.UI.WebControls.Label
            Get
        
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectsTotalItems"), System.Web.UI.WebControls.Label)
                
            End Get
        End Property
    
        ''
        ' The button for sorting the table data by ProjectURL
        Public ReadOnly Property ProjectURLLabel() As System.Web.UI.WebControls.LinkButton
            Get
        
                    Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectURLLabel"), System.Web.UI.WebControls.LinkButton)
                
            End Get
        End Property
    

        ''
        ' This function is called when the page about ProjectsTableControl is rendered to the end user.
        ' You can override this to change the url parameters to this page.  By doing so, you can create
        ' state on this page when the user leaves or outputs this page to the end user.  Basically, any values
        ' that you want to save across post-backs can be saved to url parameters as long as no database values
        ' change.  If the database values change, then use the DataChanged flag to post back the page and save
        ' the state.
        ' However, we recommend using session variables as well as control state variables to save page state in
        ' most cases.
        Public Overrides Function ModifyRedirectUrl(url As String, arg As String, ByVal bEncrypt As Boolean) As String
            ' For each table row in Projects table, evaluate the url and substitute row specific tokens.
            ' Note: The URL will only contain row specific inforamtion if the page was passed a parameter in the query string.

            If Not Me.AreAnyUrlParametersForMe(url, arg) Then
                Return url
            End If

            Dim rc As ProjectsTableControlRow = Me.GetSelectedRecordControl()

            ' No row is ever selected by this control, so a URL that targets this control and
            ' contains a "{" token always raises this error.
            If rc Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If

            Dim rec As ProjectsRecord = Nothing

            If Not rc Is Nothing Then
                rec = rc.GetRecord()
            End If

            Return Me.ModifyRedirectUrl(url, arg, rec, bEncrypt)
        End Function

     
        ''
        ' Returns the rows that are selected in the table. The rows are identified using the check-boxes
        ' in the left column.
        Public Function GetSelectedRecordControl() As ProjectsTableControlRow
            Return Nothing
        End Function

        ''
        ' Returns the rows that are selected in the table. The rows are identified using the check-boxes
        ' in the left column.
        Public Function GetSelectedRecordControls() As ProjectsTableControlRow()
            Return DirectCast((New ArrayList()).ToArray(GetType(ProjectsTableControlRow)), ProjectsTableControlRow())
        End Function

        ''
        ' Deletes the rows that are selected in the table. The rows are identified using 
        ' the check-boxes in the left column.
        Public Overridable Sub DeleteSelectedRecords(ByVal deferDeletion As Boolean)
            Dim recList() As ProjectsTableControlRow = Me.GetSelectedRecordControls()

           If recList.Length = 0 Then
               ' Localization.
               Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
           End If

            Dim recCtl As ProjectsTableControlRow
            For Each recCtl In recList
                ' A deferred delete only hides the row and records its id, and the real delete
                ' waits for SaveData. An immediate delete removes it now and forces a full reload.
                If deferDeletion Then
                    If Not recCtl.IsNewRecord Then
                    
                        Me.AddToDeletedRecordIds(recCtl)
                    
                    End If
                    recCtl.Visible = False
                
                Else
                
                    recCtl.Delete()

                    ' Setting the DataChanged to True results in the page being refreshed with
                    ' the most recent data from the database.  This happens in PreRender event
                    ' based on the current sort, search and filter criteria.
                    Me.DataChanged = True
                    Me.ResetData = True
                
                End If
            Next
        End Sub
        
        ''
        ' Returns an array of all the ProjectsTableControlRows
        Public Function GetRecordControls() As ProjectsTableControlRow()
            Dim recList As ArrayList = New ArrayList()
            ' Repeater.Items holds only data items, not header or footer items, so the result
            ' lines up one-to-one with the rows of the DataSource.
            Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ProjectsTableControlRepeater"), System.Web.UI.WebControls.Repeater)
            Dim repItem As System.Web.UI.WebControls.RepeaterItem
            For Each repItem In rep.Items
                Dim recControl As ProjectsTableControlRow = DirectCast(repItem.FindControl("ProjectsTableControlRow"), ProjectsTableControlRow)
                recList.Add(recControl)
            Next

            Return DirectCast(recList.ToArray(GetType(ProjectsTableControlRow)), ProjectsTableControlRow())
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
