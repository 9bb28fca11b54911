#Region "Imports statements"

#Region "Imports of System preinstalled namespaces."

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

#End Region

#Region "Imports of Business Objects namespaces."

Imports CMSPro.Business

#End Region

#Region "Imports of Visual Basic namespaces that interact with the Business Objects classes namespace."

Imports CMSPro.UI

#End Region

#Region "Imports for Page "
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils
Imports System.Text.RegularExpressions
#End Region


#End Region

Namespace UI.Controls.ShowUsersPage

#Region "BaseContentSectionsTableControl Class"
    ''' <summary>
    ''' The BaseContentSectionsTableControl class is the base class for the
    ''' ContentSectionsTableControl control on the Users page.
    '''  It implements the base functionality
    ''' for the TableControl which includes displaying, paging, and sorting
    '''  in the ContentSections table.
    ''' </summary>
    Public Class BaseContentSectionsTableControl
        Inherits BaseApplicationTableControl

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Initializes the in-session variables. 
        ''' </summary>
        '''-------------------------------------------------------------------------

        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
            ' Setup the event handlers

            ' Setup default sort order

            AddHandler ContentSectionsPagination.FirstPage.Click, AddressOf ContentSectionsPagination_FirstPage_Click
            ' Click handlers are attached during Init on every request so that the postback events
            ' of these buttons reach this control.
            AddHandler ContentSectionsPagination.LastPage.Click, AddressOf ContentSectionsPagination_LastPage_Click
            AddHandler ContentSectionsPagination.NextPage.Click, AddressOf ContentSectionsPagination_NextPage_Click
            AddHandler ContentSectionsPagination.PageSizeButton.Click, AddressOf ContentSectionsPagination_PageSizeButton_Click
            AddHandler ContentSectionsPagination.PreviousPage.Click, AddressOf ContentSectionsPagination_PreviousPage_Click
            AddHandler ProjectIDLabel3.Click, AddressOf ProjectIDLabel3_Click
            AddHandler SectionNameLabel1.Click, AddressOf SectionNameLabel1_Click

            ' A sort order saved in the session by SaveControlsToSession is restored; otherwise
            ' the default order is used. Either way CurrentSortOrder is never Nothing after Init.
            If InSession(Me, "Order_By") Then
                CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(GetFromSession(Me, "Order_By", Nothing))
            Else
                CurrentSortOrder = New BaseClasses.Data.OrderBy(True, True)

            End If

            ' Setup default pagesize
            Me.PageSize = CInt(Me.GetFromSession(Me, "Page_Size", "10"))

            ' Setup default pageindex
            Me.PageIndex = CInt(Me.GetFromSession(Me, "Page_Index", "0"))

            ' The saved values are removed right after being read, so they apply to one request
            ' only. Clearing them before reading would lose them.
            ClearControlsFromSession()
        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Handles the Load event of the Control. 
        ''' </summary>
        '''-------------------------------------------------------------------------

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' The session key, spelled "AppRelatvieVirtualPath", must match exactly the key read
            ' in the search overload of CreateWhereClause.
            SaveControlsToSession_Ajax()
        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Loads the data of the control. 
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overridable Sub LoadData()
            ' Read data from database. Returns an array of records that can be assigned
            ' to the DataSource table control property.
            Try

                ' The WHERE clause will be empty when displaying all records in table.
                Dim wc As WhereClause = CreateWhereClause()
                ' With no parent user the clause has RunQuery False, so no count or query is run.
                ' Pending new rows are still added.
                If wc IsNot Nothing AndAlso Not wc.RunQuery Then
                    ' Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    ' An empty typed array rather than Nothing, so later code can bind it and
                    ' extend it.
                    DataSource = CType(alist.ToArray(GetType(ContentSectionsRecord)), ContentSectionsRecord())
                    ' Add records to the list if needed.
                    AddNewRecords()
                    ' Exit LoadData
                    Return

                End If

                ' Call OrderBy to determine the order-by.
                Dim orderBy As OrderBy = CreateOrderBy()

                ' Get the pagesize from the pagesize control.
                Me.GetPageSize()

                ' Get the total number of records to be displayed.
                Me.TotalRecords = ContentSectionsTable.GetRecordCount(wc)

                ' Get the total number of pages.
                If Me.TotalPages <= 0 OrElse Me.PageIndex < 0 Then
                    ' Clamps the page index. For example, 25 records at page size 10 give 3 pages,
                    ' so an index of 5, or DisplayLastPage, becomes 2. No pages gives index 0.
                    Me.PageIndex = 0
                ElseIf Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages Then
                    Me.PageIndex = Me.TotalPages - 1
                End If

                ' An empty result gives an empty array, never Nothing, so DataBind and
                ' AddNewRecords can work on it.
                If Me.TotalRecords <= 0 Then
                    ' No records matching query. Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = CType(alist.ToArray(GetType(ContentSectionsRecord)), ContentSectionsRecord())
                ElseIf Me.AddNewRecord > 0 Then
                    ' If TotalRecords > 0 and AddNewRecords > 0,
                    '  then get existing records that we may have saved so far from database.
                    ' This happens when the pagesize is increased after new records were created.
                    Dim postdata As New System.Collections.ArrayList()
                    ' While new rows are being added, existing rows are rebuilt from their row
                    ' controls instead of read again, so unsaved edits stay on screen. New rows
                    ' are skipped here because AddNewRecords carries them over.
                    Dim recCtl As ContentSectionsTableControlRow
                    ' Loop through all the record controls and create an array list based on their
                    ' data sources.  Using Data Sources avoids another trip to the database.
                    For Each recCtl In Me.GetRecordControls()
                        If Not recCtl.IsNewRecord Then
                            recCtl.DataSource = recCtl.GetRecord()
                            ' GetUIData copies the posted field values over the stored record.
                            recCtl.GetUIData()
                            postdata.Add(recCtl.DataSource)
                        End If
                    Next
                    Me.DataSource = CType(postdata.ToArray(GetType(ContentSectionsRecord)), ContentSectionsRecord())
                Else
                    ' Get the records from the database
                    Me.DataSource = ContentSectionsTable.GetRecords(wc, orderBy, Me.PageIndex, Me.PageSize)

                End If

                ' Add any new records that were pending creation in postdata function
                AddNewRecords()
            Catch ex As Exception
                ' Report the error message to the end user
                Throw ex
            End Try

        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Binds the Data to the controls of the control. 
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overrides Sub DataBind()
            ' The DataBind method binds the user interface controls with the
            '  values from data source. These values were initialized by the LoadData method.
            ' Call DataBind method of the base class to data-bind any controls
            '  that are not part of the row controls.
            MyBase.DataBind()

            ' Make sure that the DataSource is initialized.
            If Me.DataSource Is Nothing Then
                ' Nothing was loaded in this request, so the rows keep their previous state.
                Exit Sub
            End If

            ' Prefetch any necessary information that the row controls need to generate
            ' user interface. Examples include data for foreign key fields.
            Me.PreFetchForeignKeyValues()

            ' Data-bind the pagination buttons in the header and footer.
            Me.BindPaginationControls()

            ' Data-bind the repeater with the list of records to expand the row controls.
            Dim rep As Repeater = Me.FindControl("ContentSectionsTableControlRepeater")
            ' The repeater creates one row per record. The loop below pairs each row with the
            ' record at the same index, so both must stay in the same order.
            rep.DataSource = Me.DataSource
            rep.DataBind()

            Dim index As Integer = 0
            Dim repItem As RepeaterItem
            For Each repItem In rep.Items
                ' Loop through all rows in the table, set its DataSource and call DataBind().
                Dim recControl As ContentSectionsTableControlRow = CType(repItem.FindControl("ContentSectionsTableControlRow"), ContentSectionsTableControlRow)
                recControl.DataSource = Me.DataSource(index)
                recControl.DataBind()
                ' Rows marked for deferred deletion are still bound but hidden. They stay in the
                ' repeater, where SaveData can find and delete them.
                recControl.Visible = Not Me.InDeletedRecordIds(recControl)
                index += 1
            Next

        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' This routine prefetches any information that the row controls need to
        ''' databind the row controls.  We first get the information for foreign-key
        ''' columns so that it can be retrieved in bulk thus saving trips to the
        ''' tables in the database. 
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Sub PreFetchForeignKeyValues()
            ' There is nothing to prefetch before data is loaded.
            If Me.DataSource Is Nothing Then
                Exit Sub
            End If

            ' Pre-load all referred-to records in a single SQL query to save trips to database when
            ' retrieving Foreign Key columns  in the DataBind method.
            Me.Page.PregetDfkaRecords(ContentSectionsTable.ProjectID, Me.DataSource)
        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' This function binds each of the controls in the pagination UI
        ''' to the state variables it represents.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Protected Overridable Sub BindPaginationControls()
            ' Setup the pagination controls.

            ' Bind the buttons for ContentSectionsTableControl pagination.

            Me.ContentSectionsPagination.FirstPage.Enabled = Not (Me.PageIndex = 0)
            Me.ContentSectionsPagination.LastPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            ' With no pages PageIndex is 0 and TotalPages - 1 is -1, so the test above would
            ' enable the button. This turns it off.
            If (Me.TotalPages = 0) Then
                Me.ContentSectionsPagination.LastPage.Enabled = False
            End If
            Me.ContentSectionsPagination.NextPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            ' Same case as for LastPage: with no pages there is no next page.
            If (Me.TotalPages = 0) Then
                Me.ContentSectionsPagination.NextPage.Enabled = False
            End If
            Me.ContentSectionsPagination.PreviousPage.Enabled = Not (Me.PageIndex = 0)

            ' Bind the pagination labels.

            If Me.TotalPages > 0 Then
                ' Shown one-based. "0" means there are no pages.
                Me.ContentSectionsPagination.CurrentPage.Text = (Me.PageIndex + 1).ToString()
            Else
                Me.ContentSectionsPagination.CurrentPage.Text = "0"
            End If
            Me.ContentSectionsPagination.PageSize.Text = Me.PageSize.ToString()
            Me.ContentSectionsTotalItems.Text = Me.TotalRecords.ToString()
            Me.ContentSectionsPagination.TotalItems.Text = Me.TotalRecords.ToString()
            Me.ContentSectionsPagination.TotalPages.Text = Me.TotalPages.ToString()
        End Sub
        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Call the Save method on the ContentSectionsTableControlRow object for all
        ''' the rows on the ContentSectionsTableControl table, which do not have
        ''' a CssClass of RecordDeleted.
        ''' Call Delete on those records having a CSS Class of RecordDeleted.
        ''' 'SaveData' calls 'DataChanged' and sets it to true to reload the data
        ''' from database.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overridable Sub SaveData()
            Dim recCtl As ContentSectionsTableControlRow
            For Each recCtl In Me.GetRecordControls()
                ' Marked rows are deleted here, on save, rather than when they were marked.
                If InDeletedRecordIds(recCtl) Then
                    recCtl.Delete()
                Else
                    ' The RecordControl takes care of checking whether it should save or not 
                    ' based on whether the record is dirty, and if the data passes validation.
                    If recCtl.Visible Then
                        ' Hidden rows that are not marked, such as new rows hidden by a deferred
                        ' delete, are neither saved nor deleted.
                        recCtl.SaveData()
                    End If
                End If
            Next

            ' The Deleted records are actually deleted only on the Save Button's Click Event.
            ' This gives the end user a chance to cancel the delete by click a Cancel button
            ' after he has marked certain records for deletion.
            ' Once save is clicked, the Save event is raised, at which time we 
            ' physically delete the record.

            ' This is also what would happen when we defer record deletion only to the 
            ' Save Button's Click Event. (This is the default behavoir).

            ' The advantage of doing a batch delete at Save time is that we show the 
            ' users the effect of deleting the record, before we ask them to verify and
            ' confirm the delete.  Many a times, the full effects of a delete is not shown
            ' on screen, via cascade or set null deletes, and it is better to give the
            ' end user a chance to cancel the data after displaying the full effects
            ' of the Save. self.

            ' Set this true to reload the data from database
            Me.DataChanged = True
            ' ResetData makes the next AddNewRecords drop pending new rows, because they were just
            ' saved.
            Me.ResetData = True
        End Sub

        Public Overridable Function CreateOrderBy() As OrderBy
            ' Uses the CurrentSortOrder property to build the correct Order By clause.
            Dim orderByClause As OrderBy = Me.CurrentSortOrder

            ' Returns the CurrentSortOrder instance itself, so changes made to the result also
            ' change the stored sort order.
            Return orderByClause

        End Function

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Creates a Where Clause. Returns a WhereClause object that is used to get the
        ''' filtered data from database.
        ''' </summary>
        ''' <remarks>Returns the WHERE clause. For Records-Under-Parent. 
        ''' </remarks>
        Public Overridable Function CreateWhereClause() As WhereClause
            ' By default, all rows should be returned, i.e. we do not
            ' want to exclude any rows from the query. To do this we
            ' set runQuery=true and call a clear method, because clear
            ' sets run-query to false, and allow the initialization
            ' of the filter components to over-ride the default values
            ContentSectionsTable.Instance.InnerFilter = Nothing


            Dim wc As WhereClause = New WhereClause()


            ' The parent record comes from the UsersRecordControl on the same page. The list shows
            ' only sections whose ContentOwner is that user.
            Dim whereCondition As UsersRecordControl = CType(Me.Page.FindControlRecursively("UsersRecordControl"), UsersRecordControl)

            Dim incomingRecord As UsersRecord = whereCondition.GetRecord

            ' Without a parent record there is no owner to filter on, so this stops with a
            ' localized error instead of listing every section.
            If incomingRecord Is Nothing Then
                Throw New Exception(Page.GetResourceValue("Err:ParentNotInitialized", "CMSPro"))
            End If

            ' When UserId0 is not set, RunQuery False makes LoadData show no rows rather than all
            ' rows.
            If incomingRecord.UserId0Specified Then
                wc.iAND(ContentSectionsTable.ContentOwner, BaseFilter.ComparisonOperator.EqualsTo, incomingRecord.UserId0.ToString())
            Else
                ' Column is not specified. To return no records we need to pass a
                ' False to the WHERE clause.
                wc.RunQuery = False
                Return wc
            End If

            Return wc
        End Function

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Creates a Where Clause. Returns a WhereClause object that is used to get the
        ''' filtered data from database.
        ''' </summary>
        ''' <remarks>Returns the WHERE clause. For Search and Foreign Key Fill 
        '''   When searching, get search text, searching column
        '''</remarks>
        Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String) As WhereClause
            ' by default, all rows should be returned, i.e. we do not
            ' want to exclude any rows from the query. To do this we
            ' set runQuery=true and call the clear method since clear
            ' sets run-query to false, and allow the initialization
            ' of the filter components to over-ride the default values
            ContentSectionsTable.Instance.InnerFilter = Nothing


            ' When there is no SelectedID in the session, no owner condition is added and the
            ' clause matches every section.
            Dim wc As WhereClause = New WhereClause()


            Dim AppRelativeVirtualPath As String = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"), String)

            'Code changes for custom url redirect with friendly name
            Dim ContentOwnerId As String = CType(HttpContext.Current.Session("SelectedID"), String)

            'End Code changes for custom url redirect with friendly name
            If Not (IsNothing(ContentOwnerId)) Then
                'Record where clause code for custom url redirect with friendly name

                If KeyValue.IsXmlKey(ContentOwnerId) Then
                    ' SelectedID may hold a serialized key, and the UserId0 column value is taken
                    ' from it. A plain value is used as the owner id directly.
                    Dim keyValue1 As KeyValue = KeyValue.XmlToKey(ContentOwnerId)
                    wc.iAND(ContentSectionsTable.ContentOwner, BaseFilter.ComparisonOperator.EqualsTo, keyValue1.GetColumnValue(UsersTable.UserId0).ToString())
                Else
                    'End Record where clause code for custom url redirect with friendly name

                    wc.iAND(ContentSectionsTable.ContentOwner, BaseFilter.ComparisonOperator.EqualsTo, ContentOwnerId)
                    'Record where clause code for custom url redirect with friendly name
                End If

            End If
            'End Record where clause code for custom url redirect with friendly name


            Return wc
        End Function

        ''' <summary>
        ''' Builds one display string for a type-ahead suggestion from resultItem and appends it to
        ''' resultList. AutoTypeAheadDisplayFoundText chooses where the match sits in the shown
        ''' text, and columnLength is the target width of that text.
        ''' </summary>
        Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean
            Dim columnTextIndex As Integer = 0
            Dim columnText As String = ""
            Dim columnTextLen As Integer = 0
            Dim stringContainsMatchPrefix As Boolean
            Dim matchPrefix As Boolean = False
            Dim foundMatchPrefix As Boolean = False
            ' Case-insensitive position of the prefix in the item, or -1 when it is absent. Both
            ' strings are lowered with the invariant culture, so matching does not depend on the
            ' user's locale.
            columnTextIndex = InvariantLCase(resultItem).IndexOf(InvariantLCase(prefixText))

            ' Word-start mode only needs the extra search when the prefix is not already at
            ' position 0. AutoTypeAheadWordSeparators is placed in front of the prefix as part of
            ' a regular expression pattern.
            If (InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And columnTextIndex <> 0) Then
                Dim wordprefix_regex As New Regex(AutoTypeAheadWordSeparators & Regex.Escape(prefixText), (RegexOptions.IgnoreCase))
                If wordprefix_regex.IsMatch(resultItem) Then
                    columnTextIndex = wordprefix_regex.Match(resultItem).Index
                    foundMatchPrefix = True

                End If

                ' This is to match the first word in the string that is being searched. It is written seperately instead of using the above regular expression for optimization. 
                If (resultItem.Chars(columnTextIndex).ToString() <> " ") Then
                    Dim firstword_regex As New Regex("\" & "S*" & AutoTypeAheadWordSeparators & Regex.Escape(prefixText), (RegexOptions.IgnoreCase))
                    If firstword_regex.IsMatch(resultItem) Then
                        columnTextIndex = firstword_regex.Match(resultItem).Index
                        foundMatchPrefix = True
                    End If
                End If

            End If

            ' An item is accepted when the prefix is at the very start, when a word-start match
            ' was found, or in the anywhere-in-string mode. Any other item returns False and adds
            ' nothing.
            If columnTextIndex = 0 _
            Or foundMatchPrefix = True _
            Or InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then

                If InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
                    Dim beginMatch_regex As New Regex("\" & "S*" & Regex.Escape(prefixText), (RegexOptions.IgnoreCase))
                    If InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") _
                        AndAlso beginMatch_regex.IsMatch(resultItem) Then

                        columnTextIndex = beginMatch_regex.Match(resultItem).Index
                        foundMatchPrefix = True

                    End If
                    ' Characters from the match to the end of resultItem. This decides whether the
                    ' tail fits in columnLength without cutting.
                    columnTextLen = Len(resultItem) - columnTextIndex

                    If columnTextLen <= columnLength Then
                        If columnTextIndex = 0 Then
                            columnText = resultItem

                        Else
                            columnText = "..." & resultItem.Substring(columnTextIndex, Len(resultItem) - columnTextIndex)
                        End If
                    Else
                        If columnTextIndex = 0 Then
                            ' The match is at the start, so the result is the first columnLength -
                            ' 3 characters plus "...". A columnLength of 20 gives 17 characters,
                            ' 20 in all.
                            columnText = resultItem.Substring(columnTextIndex, columnLength - 3) & "..."
                        Else
                            ' A long text matched mid-string gets a marker on each side, so 6
                            ' characters of the budget go to the two "..." markers. With
                            ' columnLength 20, a match at 5 and a 40-character item, the result is
                            ' "..." plus 14 characters plus "...", 20 in all.
                            columnText = "..." & resultItem.Substring(columnTextIndex, columnLength - 6) & "..."
                        End If
                    End If
                ElseIf InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
                    ' Half the width is kept to the left of the match. CInt rounds halves to even,
                    ' so 21 gives 10 and 20 gives 10.
                    Dim charsOnLeftOfPrefix As Integer = CInt(columnLength / 2)
                    If Len(resultItem) <= columnLength Then

                        columnText = resultItem
                    ElseIf columnTextIndex + Len(prefixText) = columnLength Then
                        columnText = resultItem.Substring(0, columnLength) & "..."

                    ElseIf Len(resultItem) - columnTextIndex < charsOnLeftOfPrefix Then
                        ' The match is close to the end, so the last columnLength characters are
                        ' shown with a leading marker.
                        columnText = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                    ElseIf columnTextIndex <= charsOnLeftOfPrefix Then
                        ' The match is close to the start, so the first columnLength characters
                        ' are shown with a trailing marker.
                        columnText = resultItem.Substring(0, columnLength) & "..."
                    Else
                        ' A window of columnLength characters starting charsOnLeftOfPrefix before
                        ' the match, with markers on both sides, so the result is columnLength + 6
                        ' long. With columnLength 20, a 60-character item and a match at 30,
                        ' characters 20 to 39 are shown.
                        columnText = "..." & resultItem.Substring(columnTextIndex - charsOnLeftOfPrefix, columnLength) & "..."
                    End If
                ElseIf InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
                    Dim nextwhitespace_regex As New Regex("\s", (RegexOptions.IgnoreCase))
                    ' The matched word ends at the next whitespace after the matched
                    ' text. If there is none, it ends at the end of resultItem.
                    If nextwhitespace_regex.IsMatch(resultItem, columnTextIndex + Len(prefixText)) Then
                        columnTextIndex = nextwhitespace_regex.Match(resultItem, columnTextIndex + Len(prefixText)).Index
                    Else
                        columnTextIndex = resultItem.Length
                    End If

                    ' Keeps the end position within resultItem so the Substring calls below stay
                    ' in range.
                    If columnTextIndex > Len(resultItem) Then
                        columnTextIndex = Len(resultItem)
                    End If

                    ' The word ends inside the width budget, so the text is shown from its start
                    ' up to that word, with "..." only when more text follows.
                    If columnTextIndex <= columnLength Then

                        If columnTextIndex = Len(resultItem) Then
                            columnText = resultItem.Substring(0, columnTextIndex)
                        Else
                            columnText = resultItem.Substring(0, columnTextIndex) & "..."
                        End If

                    ElseIf columnTextIndex = Len(resultItem) Then
                        ' The word ends at the end of resultItem, so the last columnLength - 3
                        ' characters are shown with a leading marker.
                        columnText = "..." & resultItem.Substring(columnTextIndex - (columnLength - 3), columnLength - 3)
                    Else
                        ' The word ends past the budget and more text follows, so the window ends
                        ' at the word and 6 characters go to the two markers. With columnLength 20
                        ' and the word ending at 30 in a 50-character item, characters 16 to 29
                        ' are shown.
                        columnText = "..." & resultItem.Substring(columnTextIndex - (columnLength - 6), columnLength - 6) & "..."
                    End If
                End If
                ' Found case-insensitively in the trimmed text, not in resultItem. Both line-break
                ' searches below start from this position.
                Dim prefixText_indexOf As Integer = columnText.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)


                Dim newline_regex As Regex = New Regex("(\r\n|\n)", (RegexOptions.IgnoreCase))
                Dim newlineLeft As Integer = -1

                ' Finds the first line break at or after the prefix and cuts the text there, so
                ' the suggestion never runs onto the next line. A trailing "..." is put back when
                ' the text had one.
                If (newline_regex.IsMatch(columnText, prefixText_indexOf)) Then
                    newlineLeft = newline_regex.Match(columnText, prefixText_indexOf).Index
                End If
                If (newlineLeft > -1) Then
                    If columnText.EndsWith("...") Then
                        columnText = columnText.Substring(0, newlineLeft) & "..."
                    Else
                        columnText = columnText.Substring(0, newlineLeft)
                    End If
                End If
                Dim newlineRight As Integer = -1
                newline_regex = New Regex("(\r\n|\n)", (RegexOptions.IgnoreCase Or RegexOptions.RightToLeft))
                ' The right-to-left search starts at the prefix position and walks back, so it
                ' finds the last line break before the match. The cut above only removed text
                ' after the prefix, so prefixText_indexOf is still valid here.
                If (newline_regex.IsMatch(columnText, prefixText_indexOf)) Then
                    newlineRight = newline_regex.Match(columnText, prefixText_indexOf).Index
                End If


                If (newlineRight > -1) Then
                    If columnText.StartsWith("...") Then
                        ' The match is run again only to get its length, 2 for CRLF and 1 for LF,
                        ' so the kept text starts right after the break. A leading "..." is put
                        ' back when the text already had one.
                        columnText = "..." & columnText.Substring(newlineRight + newline_regex.Match(columnText, prefixText_indexOf).Length)
                    Else
                        columnText = columnText.Substring(newlineRight + newline_regex.Match(columnText, prefixText_indexOf).Length)

                    End If

                End If

                If Not (columnText Is Nothing) Then

                    ' Identical display texts are added only once. A duplicate leaves the list
                    ' unchanged, and the method returns False even though the item matched.
                    If (resultList.Contains(columnText) = False) Then
                        resultList.Add(columnText)
                        stringContainsMatchPrefix = True
                    End If


                End If
            End If

            ' True only when this call added a new entry to resultList.
            Return stringContainsMatchPrefix
        End Function


        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Reads the pagesize from the pagesize control on the server.
        ''' In this application this is not necessary beacuse client script
        ''' sets the pagesize hidden variable before this app sees the post data.
        ''' We just need to make sure that the viewstate variable is in sync
        ''' by writing to it directly in the server-side click event of the
        ''' pagesize-reload hidden button.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Protected Overridable Sub GetPageSize()
            If Me.ContentSectionsPagination.PageSize.Text.Trim <> "" Then
                Try
                Catch
                    'Let the PageSize property autocorrect the value
                End Try

            End If
        End Sub
        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Add any new records that were pending creation in postdata.
        ''' </summary>
        ''' <remarks>
        ''' This function is called by the LoadData function.  At the time
        ''' LoadData is called, not all the postdata may have been processed.
        ''' In addition, the DataSource variable was initialized to what's in
        ''' the database, but the pending changes from the POST have not been
        ''' added to it.  This function adds those pending changes to what
        ''' alreday is in the DataSource and re-initializes the DataSource
        ''' variable.
        ''' </remarks>
        Protected Overridable Sub AddNewRecords()
            Dim newRecordList As ArrayList = New ArrayList()

            ' Loop though all the record controls and if the record control
            ' does not have a unique record id set, then create a record
            ' and add to the list.

            ' Note: New records always are on top.
            If Me.ResetData = False Then
                ' Loop though all the record controls and get their data into newRecordList
                Dim rep As Repeater = Me.FindControl("ContentSectionsTableControlRepeater")

                Dim repItem As RepeaterItem
                For Each repItem In rep.Items
                    ' Loop through all rows in the table, set its DataSource and call DataBind().
                    Dim recControl As ContentSectionsTableControlRow = CType(repItem.FindControl("ContentSectionsTableControlRow"), ContentSectionsTableControlRow)
                    ' Only visible new rows are carried over, so a new row hidden by a deferred
                    ' delete disappears on reload.
                    If recControl.Visible AndAlso recControl.IsNewRecord() Then

                        Dim rec As ContentSectionsRecord = New ContentSectionsRecord()


                        ' Empty text boxes are not parsed, so those fields keep the new record's
                        ' defaults.
                        If recControl.ProjectID1.Text <> "" Then
                            rec.Parse(recControl.ProjectID1.Text, ContentSectionsTable.ProjectID)
                        End If
                        If recControl.SectionName.Text <> "" Then
                            rec.Parse(recControl.SectionName.Text, ContentSectionsTable.SectionName)
                        End If
                        newRecordList.Add(rec)
                    End If
                Next
            End If

            ' Add any new record to the list.
            Dim index As Integer = 0
            ' Each requested blank row is inserted at the front, so blanks come before the rows
            ' carried over from the last post.
            For index = 1 To Me.AddNewRecord
                newRecordList.Insert(0, New ContentSectionsRecord())
            Next
            ' Reset so the blank rows are added once, not on every later load.
            Me.AddNewRecord = 0

            ' Finally, add any new records to the DataSource.

            If newRecordList.Count > 0 Then
                ' DataSource must already be set; LoadData assigns it on every path before calling
                ' here. New records end up above the stored ones.
                Dim finalList As ArrayList = New ArrayList(Me.DataSource)
                finalList.InsertRange(0, newRecordList)

                Me.DataSource = CType(finalList.ToArray(GetType(ContentSectionsRecord)), ContentSectionsRecord())

            End If

        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Keep a list of the deleted records ID's on the client. 
        ''' Note: We are building a comma separated list of row unique record identifiers (which is
        '''  stored in ViewState).
        '''  Since ViewState is capable of retaining it own state, we don't have to take any ASP.NET 
        '''  Session specific precautions to ensure that ViewState will be there when needed.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Sub AddToDeletedRecordIds(ByVal rec As ContentSectionsTableControlRow)
            ' New rows have no stored record to delete, so they are never listed. Callers only
            ' hide them.
            If rec.IsNewRecord() Then
                Return
            End If

            ' A comma goes in only between entries, so the first id has no leading separator.
            ' Marking the same row twice appends it again, and the lookup still works.
            If Not (Me.DeletedRecordIds Is Nothing) AndAlso Me.DeletedRecordIds.Trim <> "" Then
                Me.DeletedRecordIds &= ","
            End If

            ' Each id is wrapped in brackets so the lookup in InDeletedRecordIds cannot find one
            ' id inside another: "[1]" does not occur in "[12],[13]". The stored form is
            ' "[12],[13]".
            Me.DeletedRecordIds &= "[" & rec.RecordUniqueId & "]"
        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Determine if this record is marked for deferred deletion.
        ''' </summary>
        ''' <remarks>Deferred deletion means that the record is only deleted
        ''' in the Save Button Click Event.
        ''' </remarks>
        Private Function InDeletedRecordIds(ByVal rec As ContentSectionsTableControlRow) As Boolean
            ' Nothing and a blank string both mean no row is marked.
            If (Me.DeletedRecordIds Is Nothing) OrElse (Me.DeletedRecordIds.Trim = "") Then
                Return False
            End If

            ' return the deletion state of the record from ViewState
            Return (Me.DeletedRecordIds.IndexOf("[" & rec.RecordUniqueId & "]") >= 0)
        End Function

        Public Property DeletedRecordIds() As String
            Get
                Return _DeletedRecordIds
            End Get
            Set(ByVal value As String)
                _DeletedRecordIds = value
            End Set
        End Property

        Private _DeletedRecordIds As String


        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Handles the PreRender event of the control.
        ''' </summary>
        ''' <remarks>
        ''' PreRender is called just before the containing page is rendered.
        ''' </remarks>
        ''' <remarks>
        ''' Loads the data so that the ViewState containing the list of records
        ''' row unique record identifiers is updated. 
        ''' </remarks>
        '''-------------------------------------------------------------------------

        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender

            Try
                ' Loading and binding run inside one transaction, and the Finally block always
                ' ends it, even after an error.
                DbUtils.StartTransaction()

                ' After a handler has set ErrorOnPage the data is not reloaded, so the rows keep
                ' their posted state. Otherwise data is reloaded only on refresh or when a handler
                ' set DataChanged or ResetData.
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' Load Data From Database


                    Me.LoadData()

                    Me.DataBind()


                End If

            Catch ex As Exception
                ' Errors are shown as a browser alert rather than an error page.
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction()
            End Try

        End Sub
        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Saves the state of the controls on the control.
        ''' </summary>
        ''' <remarks>
        ''' This function gets called when the page is posted back to the server.
        ''' </remarks>
        '''-------------------------------------------------------------------------

        Protected Overrides Sub SaveControlsToSession()
            MyBase.SaveControlsToSession()

            ' Save filter controls to values to session.

            If Not (Me.CurrentSortOrder Is Nothing) Then
                ' Control_Init reads these keys back on the next request, except DeletedRecordIds,
                ' which is only removed there.
                Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
            End If
            Me.SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
            Me.SaveToSession(Me, "Page_Size", Me.PageSize.ToString())
            Me.SaveToSession(Me, "DeletedRecordIds", Me.DeletedRecordIds)

        End Sub

        Protected Sub SaveControlsToSession_Ajax()

            System.Web.HttpContext.Current.Session("AppRelatvieVirtualPath") = Page.AppRelativeVirtualPath

        End Sub


        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Clears the state of the controls on the control.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Protected Overrides Sub ClearControlsFromSession()
            MyBase.ClearControlsFromSession()

            ' Clear filter controls values from the session.

            Me.RemoveFromSession(Me, "Order_By")
            Me.RemoveFromSession(Me, "Page_Index")
            Me.RemoveFromSession(Me, "Page_Size")
            ' These keys must match those written in SaveControlsToSession.
            Me.RemoveFromSession(Me, "DeletedRecordIds")

        End Sub


        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Loads the ViewState of the control.
        ''' </summary>
        ''' <remarks>
        ''' Tip: Load ViewState into member variables so they can be accessed simply during the 
        '''  rest of the page processing. ViewState cannot be updated after the page is rendering.
        ''' </remarks>
        '''-------------------------------------------------------------------------
        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            ' On a postback this runs after Init, so the sort and paging values read here replace
            ' the ones Init took from the session.
            MyBase.LoadViewState(savedState)

            ' The sort order uses a table-specific view state key, unlike the "Order_By" session
            ' key.
            Dim orderByStr As String = CType(ViewState("ContentSectionsTableControl_OrderBy"), String)


            If Not (orderByStr Is Nothing) AndAlso orderByStr.Trim <> "" Then
                Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(orderByStr)
            Else
                ' With no saved sort a fresh default OrderBy is used, so CurrentSortOrder is never
                ' Nothing after a postback. The sort click handlers rely on that.
                Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(True, True)

            End If
            Dim pageIndexText As String = CType(ViewState("Page_Index"), String)
            If Not (pageIndexText Is Nothing) Then
                Me.PageIndex = CInt(pageIndexText)
            End If
            Dim pageSizeText As String = CType(ViewState("Page_Size"), String)
            If Not (pageSizeText Is Nothing) Then
                Me.PageSize = CInt(pageSizeText)
            End If
            ' Carries the marked-for-deletion list across postbacks until SaveData deletes those
            ' rows.
            Me.DeletedRecordIds = CType(ViewState("DeletedRecordIds"), String)

        End Sub


        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Returns the ViewState of the control.
        ''' </summary>
        ''' <remarks>
        ''' Tip: Load ViewState into member variables so they can be accessed simply during the 
        '''  rest of the page processing. ViewState cannot be updated after the page is rendering.
        ''' </remarks>
        '''-------------------------------------------------------------------------
        Protected Overrides Function SaveViewState() As Object

            ' These entries must be written before MyBase.SaveViewState, which saves the ViewState
            ' bag; values set after that call would not be kept. The keys must match those read in
            ' LoadViewState.
            If Not (Me.CurrentSortOrder Is Nothing) Then
                ViewState("ContentSectionsTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
            End If
            ViewState("Page_Index") = Me.PageIndex
            ViewState("Page_Size") = Me.PageSize
            ViewState("DeletedRecordIds") = Me.DeletedRecordIds

            Return MyBase.SaveViewState()

        End Function


        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Represents method for handling the ImageClickEventArgs.Click event.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overridable Sub ContentSectionsPagination_FirstPage_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
            Try
                ' Set the PageIndex to the first page.
                Me.PageIndex = 0

                ' Setting the DataChanged to true results in the page being refreshed with
                ' the current state of the data. The PageIndex is used to determine the
                ' current page number.
                Me.DataChanged = True

            Catch ex As Exception
                ' Report the error message to the end user
                Me.Page.ErrorOnPage = True


                ' With ErrorOnPage set, PreRender does not reload the data.
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally

            End Try

        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Represents method for handling the ImageClickEventArgs.Click event.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overridable Sub ContentSectionsPagination_LastPage_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
            ' DisplayLastPage leaves the index to LoadData, which knows the record count.
            Try
                ' Setting DisplayLastPage to true results in the last page being displayed
                ' however, we still don't know the page index of the last page.
                ' The PageIndex will be calculated during the call to LoadData.
                Me.DisplayLastPage = True

                ' Setting the DataChanged to true results in the page being refreshed with
                ' the current state of the data.
                Me.DataChanged = True

            Catch ex As Exception
                ' Report the error message to the end user
                Me.Page.ErrorOnPage = True


                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally

            End Try

        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Represents method for handling the ImageClickEventArgs.Click event.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overridable Sub ContentSectionsPagination_NextPage_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
            ' There is no upper limit here. LoadData pulls an index past the last page back to the
            ' last page.
            Try
                ' Increment the page index.
                Me.PageIndex = Me.PageIndex + 1

                ' Setting the DataChanged to true results in the page being refreshed with
                ' the current state of the data. The PageIndex is used to determine the
                ' current page number.
                Me.DataChanged = True

            Catch ex As Exception
                ' Report the error message to the end user

                Me.Page.ErrorOnPage = True

                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally

            End Try

        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Represents method for handling the Click event.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overridable Sub ContentSectionsPagination_PageSizeButton_Click(ByVal sender As Object, ByVal args As System.EventArgs)
            Try
                ' Setting the DataChanged to true results in the page being refreshed with
                ' the current state of the data. Setting the PageSize to the new value
                ' takes care of showing how many items per page. This method is called
                ' when the users selects a new page size from the PagSize combo-box.
                Me.DataChanged = True

                ' Calculate the PageSize based on what value was selected by the end user from 
                ' the pagination PageSize combo box. Setting the PageSize also corrects the
                ' PageIndex.
                Me.PageSize = Int32.Parse(Me.ContentSectionsPagination.PageSize.Text)
                ' The CurrentPage text is one-based, hence the minus one. Non-numeric text throws
                ' and is reported through the Catch block.
                Me.PageIndex = Int32.Parse(Me.ContentSectionsPagination.CurrentPage.Text) - 1
            Catch ex As Exception
                ' Report the error message to the end user
                Me.Page.ErrorOnPage = True


                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally

            End Try

        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Represents method for handling the ImageClickEventArgs.Click event.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overridable Sub ContentSectionsPagination_PreviousPage_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
            Try
                ' At the first page nothing changes and no reload is requested.
                If Me.PageIndex > 0 Then
                    ' Decrement the page index.
                    Me.PageIndex = Me.PageIndex - 1

                    ' Setting the DataChanged to true results in the page being refreshed with
                    ' the current state of the data. The PageIndex is used to determine the
                    ' current page number.
                    Me.DataChanged = True
                End If

            Catch ex As Exception
                ' Report the error message to the end user
                Me.Page.ErrorOnPage = True


                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally

            End Try

        End Sub


        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Handles ProjectIDLabel3.Click
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overridable Sub ProjectIDLabel3_Click(ByVal sender As Object, ByVal args As EventArgs)

            ' Clicking the current sort column reverses its direction. Any other column replaces
            ' the whole sort with that column ascending.
            Dim currentOrder As OrderByItem = Me.CurrentSortOrder.Find(ContentSectionsTable.ProjectID)
            If (currentOrder IsNot Nothing) Then
                currentOrder.Reverse()
            Else
                Me.CurrentSortOrder.Reset()
                Me.CurrentSortOrder.Add(ContentSectionsTable.ProjectID, OrderByItem.OrderDir.Asc)

            End If
            ' Setting the DataChanged to true results in the page being refreshed with
            ' the current state of the data.
            Me.DataChanged = True

        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Handles SectionNameLabel1.Click
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overridable Sub SectionNameLabel1_Click(ByVal sender As Object, ByVal args As EventArgs)

            ' Same rule as the ProjectID header: reverse if already sorted, otherwise reset to
            ' SectionName ascending.
            Dim currentOrder As OrderByItem = Me.CurrentSortOrder.Find(ContentSectionsTable.SectionName)
            If (currentOrder IsNot Nothing) Then
                currentOrder.Reverse()
            Else
                Me.CurrentSortOrder.Reset()
                Me.CurrentSortOrder.Add(ContentSectionsTable.SectionName, OrderByItem.OrderDir.Asc)

            End If
            ' Setting the DataChanged to true results in the page being refreshed with
            ' the current state of the data.
            Me.DataChanged = True

        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Sets/Gets the current page size of this table control
        ''' </summary>
        ''' <value>The current page size of this table control</value>
        ''' <remarks>Accessing this property is required by the ITableControl Interface</remarks>
        '''-------------------------------------------------------------------------
        Public Property PageSize() As Integer
            Get
                Return _PageSize
            End Get

            Set(ByVal value As Integer)
                _PageSize = value
            End Set

        End Property

        Private _PageSize As Integer

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Gets/Sets an integer representing the current page index
        ''' </summary>
        ''' <value>An integer representing the current page index</value>
        ''' <remarks>Accessing this property is required by the ITableControl Interface</remarks>
        '''-------------------------------------------------------------------------
        Public Property PageIndex() As Integer
            Get
                Return _PageIndex
            End Get

            Set(ByVal value As Integer)
                _PageIndex = value
            End Set

        End Property

        Private _PageIndex As Integer


        Public Property TotalRecords() As Integer
            Get
                Return _TotalRecords
            End Get

            Set(ByVal value As Integer)
                ' TotalPages is derived here, so PageSize must be set before TotalRecords. For
                ' example, 25 records at size 10 give Ceiling(2.5) = 3 pages. A page size of 0 or
                ' less leaves TotalPages unchanged.
                If (Me.PageSize > 0) Then
                    Me.TotalPages = CInt(Math.Ceiling(CDbl(value) / CDbl(Me.PageSize)))
                End If
                _TotalRecords = value
            End Set

        End Property

        Private _TotalRecords As Integer
        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Sets/Gets the total number of pages
        ''' </summary>
        ''' <value>An integer representing the total number of pages</value>
        '''-------------------------------------------------------------------------
        Public Property TotalPages() As Integer
            Get
                Return _TotalPages
            End Get

            Set(ByVal value As Integer)
                _TotalPages = value
            End Set

        End Property

        Private _TotalPages As Integer

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Gets/Sets a boolean value that indicates whether to 
        ''' display the last page or not.
        ''' </summary>
        ''' <value>A boolean value that specified whether to display the last page</value>
        '''-------------------------------------------------------------------------
        Public Property DisplayLastPage() As Boolean
            Get
                Return _DisplayLastPage
            End Get

            Set(ByVal value As Boolean)
                _DisplayLastPage = value
            End Set

        End Property

        Private _DisplayLastPage As Boolean

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Flag to indicate that the underlying data changed 
        ''' </summary>
        ''' <value>A boolean value</value>
        ''' <remarks>If this is set to true, the data is automatically
        '''  reloaded into the DataSource table control.</remarks>
        '''-------------------------------------------------------------------------
        Public Property DataChanged() As Boolean
            Get
                Return _DataChanged
            End Get

            Set(ByVal value As Boolean)
                _DataChanged = value
            End Set

        End Property

        Private _DataChanged As Boolean = False
        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Flag to indicate that the underlying data source has 
        ''' new schema
        ''' </summary>
        ''' <value>A boolean value</value>
        ''' <remarks>If this is set to true, the data is automatically
        '''  reloaded into the Datasource table control.</remarks>
        '''-------------------------------------------------------------------------
        Public Property ResetData() As Boolean
            Get
                Return _ResetData
            End Get

            Set(ByVal value As Boolean)
                _ResetData = value
            End Set

        End Property

        Private _ResetData As Boolean = False

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Flag that hints the number of new records to be added.
        ''' </summary>
        ''' <value>A positive integer.</value>
        ''' <remarks>Setting this to 3, for example, adds 3 new records to the
        '''  component.</remarks>
        '''-------------------------------------------------------------------------
        Public Property AddNewRecord() As Integer
            Get
                Return _AddNewRecord
            End Get

            Set(ByVal value As Integer)
                _AddNewRecord = value
            End Set

        End Property

        Private _AddNewRecord As Integer = 0
        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Holds the current order by object.
        ''' </summary>
        ''' <value>The OrderBy clause.</value>
        '''-------------------------------------------------------------------------
        Public Property CurrentSortOrder() As BaseClasses.Data.OrderBy
            Get
                Return _CurrentSortOrder
            End Get

            Set(ByVal value As BaseClasses.Data.OrderBy)
                _CurrentSortOrder = value
            End Set

        End Property

        Private _CurrentSortOrder As BaseClasses.Data.OrderBy = Nothing
        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Holds the Current dataset
        ''' </summary>
        ''' <value>An array of records.</value>
        '''-------------------------------------------------------------------------
        Public Property DataSource() As ContentSectionsRecord()
            Get
                Return _DataSource
            End Get

            Set(ByVal value As ContentSectionsRecord())
                _DataSource = value
            End Set

        End Property

        Private _DataSource As ContentSectionsRecord() = Nothing

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Gets the Pagination UI Control
        ''' </summary>
        ''' 
        ''' <remarks>The ContentSectionsPagination is a wrapper on BaseClasses.Web.UI.WebControls.PaginationWrapper.
        '''  The Pagination created can be any user control, or custom control; however, it needs
        '''  to implement the IPagination Interface.</remarks>
        '''-------------------------------------------------------------------------
        Public ReadOnly Property ContentSectionsPagination() As IPagination
            Get
                ' The control is searched for on every access, not cached.
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsPagination"), IPagination)
            End Get

        End Property

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' (Property wrapper) Gets the title Pagination UI Control
        ''' </summary>
        ''' <remarks>
        ''' The ContentSectionsPagination is a wrapper on BaseClasses.Web.UI.WebControls.PaginationWrapper.
        '''  The Pagination Title Label displays the message for this pagination
        '''  control.
        ''' </remarks>
        '''-------------------------------------------------------------------------
        Public ReadOnly Property ContentSectionsTitle() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsTitle"), System.Web.UI.WebControls.Literal)
            End Get

        End Property

        Public ReadOnly Property ContentSectionsTotalItems() As System.Web.UI.WebControls.Label
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsTotalItems"), System.Web.UI.WebControls.Label)
            End Get

        End Property

        Public ReadOnly Property ProjectIDLabel3() As System.Web.UI.WebControls.LinkButton
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDLabel3"), System.Web.UI.WebControls.LinkButton)
            End Get

        End Property

        Public ReadOnly Property SectionNameLabel1() As System.Web.UI.WebControls.LinkButton
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "SectionNameLabel1"), System.Web.UI.WebControls.LinkButton)
            End Get

        End Property

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Modifies the redirect URL to include the necessary parameters 
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
            ' URLs with no parameters for this control pass through unchanged.
            If (Not Me.AreAnyUrlParametersForMe(url, arg)) Then
                Return url
            End If
            Dim filterRecord As ContentSectionsRecord
            Dim selectedRecordControl As ContentSectionsTableControlRow = Me.GetSelectedRecordControl()
            ' A "{" marks a placeholder that needs a selected row's values. Without a selected row
            ' it cannot be filled, so this stops with a localized error.
            If (selectedRecordControl Is Nothing AndAlso url.IndexOf("{") >= 0) Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If
            If (selectedRecordControl Is Nothing) Then
                filterRecord = Nothing
            Else
                filterRecord = selectedRecordControl.GetRecord()
            End If

            ' filterRecord is Nothing when no row is selected.
            Return Me.ModifyRedirectUrl(url, arg, filterRecord, bEncrypt)
        End Function

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Returns the rowcontrol of the selected row.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Function GetSelectedRecordControl() As ContentSectionsTableControlRow
            ' Always returns Nothing here, so ModifyRedirectUrl works without a row record.
            Return Nothing
        End Function

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Returns an array of record controls for selected rows. 
        ''' </summary>
        ''' <remarks>This is typically used when some operation needs to be
        '''  performed on the selected rows.
        '''  In this table, since the row selector is a radio button, only
        '''  one row can be selected at a time and this function returs an
        '''  array containing only one record control. If the table had
        '''  check boxes as row selectors, then this function may return
        '''  from zero to all the rows in the table.
        '''</remarks>
        '''-------------------------------------------------------------------------
        Public Function GetSelectedRecordControls() As ContentSectionsTableControlRow()

            ' The list is always empty here, so DeleteSelectedRecords reports that no record is
            ' selected.
            Dim selectedList As ArrayList = New ArrayList()

            Return CType(selectedList.ToArray(GetType(ContentSectionsTableControlRow)), ContentSectionsTableControlRow())

        End Function

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Deletes the selected Rows. 
        ''' </summary>
        ''' <param name="deferDeletion">Boolean parameter specifying where the actual 
        ''' deletion should happen in the Click event of Save button.</param>
        '''-------------------------------------------------------------------------
        Public Overridable Sub DeleteSelectedRecords(ByVal deferDeletion As Boolean)
            Dim recCtlList() As ContentSectionsTableControlRow = Me.GetSelectedRecordControls()

            If recCtlList.Length = 0 Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If
            Dim recCtl As ContentSectionsTableControlRow
            For Each recCtl In recCtlList
                ' With deferred deletion, existing rows are marked and hidden until SaveData. New
                ' rows are only hidden, since nothing is stored for them.
                If deferDeletion Then
                    If Not recCtl.IsNewRecord Then

                        Me.AddToDeletedRecordIds(recCtl)
                    End If
                    recCtl.Visible = False

                Else

                    recCtl.Delete()


                    ' Setting the DataChanged to true results in the page being refreshed with
                    ' the current data.
                    Me.DataChanged = True
                    ' Immediate deletion reloads from the database and drops pending new rows.
                    Me.ResetData = True
                End If
            Next
        End Sub

        '''-------------------------------------------------------------------------
        ''' <summary>
        ''' Returns an array of all the ContentSectionsTableControlRow's
        ''' on this control.
        ''' </summary>
        '''-------------------------------------------------------------------------
        Public Function GetRecordControls() As ContentSectionsTableControlRow()

            Dim recList As ArrayList = New ArrayList()
            Dim rep As Repeater = Me.FindControl("ContentSectionsTableControlRepeater")

            Dim repItem As RepeaterItem
            For Each repItem In rep.Items
                ' Loop through all rows in the table and collect the row controls.
                Dim recControl As ContentSectionsTableControlRow = CType(repItem.FindControl("ContentSectionsTableControlRow"), ContentSectionsTableControlRow)
                recList.Add(recControl)
            Next

            ' Rows are returned in repeater order, which matches DataSource order after DataBind.
            Return CType(recList.ToArray(GetType(ContentSectionsTableControlRow)), ContentSectionsTableControlRow())
        End Function
        Public Shadows ReadOnly Property Page() As BaseApplicationPage
            Get
                ' The page must be a BaseApplicationPage, or the cast fails.
                Return CType(MyBase.Page, BaseApplicationPage)
            End Get
        End Property

    End Class

#End Region


End Namespace
