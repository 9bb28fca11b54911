#Region "Imports statements"

Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI

' Your Imports statements should be here:
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils

#End Region

Namespace UI.Controls.ShowContentSectionsPage

#Region "Section 1: Do not modify this section."


Public Class BaseContentUnitDefinitionTableControl
        Inherits BaseApplicationTableControl
  
#End Region
#Region "Section 2: Do not modify this section."
  
        ''' <summary>
        ''' Handlers are attached on every request so that postback clicks reach them. If the
        ''' session holds nothing, sort, page size (50) and page index (0) fall back to defaults.
        ''' </summary>
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles MyBase.Init
            
            ' Setup the filter and sorting events for the Pagination control.
            AddHandler Me.ContentUnitDefinitionPagination.FirstPage.Click, New ImageClickEventHandler(AddressOf ContentUnitDefinitionPagination_FirstPage_Click)
            AddHandler Me.ContentUnitDefinitionPagination.LastPage.Click, New ImageClickEventHandler(AddressOf ContentUnitDefinitionPagination_LastPage_Click)
            AddHandler Me.ContentUnitDefinitionPagination.NextPage.Click, New ImageClickEventHandler(AddressOf ContentUnitDefinitionPagination_NextPage_Click)
            AddHandler Me.ContentUnitDefinitionPagination.PageSizeButton.Click, New EventHandler(AddressOf ContentUnitDefinitionPagination_PageSizeButton_Click)
            AddHandler Me.ContentUnitDefinitionPagination.PreviousPage.Click, New ImageClickEventHandler(AddressOf ContentUnitDefinitionPagination_PreviousPage_Click)
            AddHandler Me.ContentUnitDescriptionLabel.Click, AddressOf ContentUnitDescriptionLabel_Click

            ' Retrieve the sort order of the currently displayed data from the session.
            If (InSession(Me, "Order_By")) Then
              CurrentSortOrder = OrderBy.FromXmlString(GetFromSession(Me, "Order_By", Nothing))
            Else
              CurrentSortOrder = New OrderBy(True, True)
            End If


            ' Retrieve the pagination state (CurrentPageIndex and PageSize) for the 
            ' currently displayed data from the session.
            PageSize = CInt(GetFromSession(Me, "Page_Size", "50"))
            ' CInt throws if the stored session text is not numeric.
            PageIndex = CInt(GetFromSession(Me, "Page_Index", "0"))

            ' The session values are cleared right after they are read, so they carry over to one
            ' request only. On postback, LoadViewState runs after Init and overwrites the sort and
            ' page state with the view state copies.
            ClearControlsFromSession()
        End Sub

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As EventArgs) _
                Handles MyBase.Load
            ' Other code must read this session key with its exact spelling.
            SaveControlsToSession_Ajax()
        End Sub

        Public Overridable Sub LoadData()
            ' Read data from database. Returns an array of records that can be assigned
            ' to the DataSource table control property.
            Try
                Dim where As WhereClause = CreateWhereClause()
                
                If where IsNot Nothing Then
                  ' RunQuery is False when the parent has no ContentSectionID. In that case the
                  ' table shows an empty list, plus any new rows, instead of querying.
                  If Not where.RunQuery Then
                    Dim recList As ArrayList = New ArrayList(0)
                    Me.DataSource = CType(recList.ToArray(GetType(Business.ContentUnitDefinitionRecord)),Business.ContentUnitDefinitionRecord())
                    Me.AddNewRecords()
                    Return
                  End If
                End If

                Dim sortOrder As OrderBy = CreateOrderBy()

                ' Get the pagesize from the pagesize control.
                Me.GetPageSize()

                ' Get the total number of records to be displayed.
                Me.TotalRecords = Business.ContentUnitDefinitionTable.GetRecordCount(where)

                ' Make sure the Pagesize is not 0 before calculating the TotalPages.
                If Me.TotalPages <= 0 OrElse Me.PageIndex < 0 Then
                    ' With no pages the index is forced to 0. Otherwise DisplayLastPage, or an
                    ' index past the end, moves to the last page. For example, index 5 with 3
                    ' pages becomes 2. This is why NextPage can increment without checking the
                    ' upper bound.
                    Me.PageIndex = 0
                Else
                    ' If DisplayLastPage is set to true, get the last page index.
                    If Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages Then
                        Me.PageIndex = Me.TotalPages - 1
                    End If
                End If

                ' Get the records.
                If Me.TotalRecords <= 0 Then
                    ' No records matching query.
                    ' Initialize an empty array of records
                    Dim alist As ArrayList = New ArrayList(0)
                    Me.DataSource = CType(alist.ToArray(GetType(Business.ContentUnitDefinitionRecord)),Business.ContentUnitDefinitionRecord())
                ElseIf Me.AddNewRecord > 0 Then
                    ' Get the existing records from the table control, this will merge any changes 
                    ' the user may have made, then add the additional record(s) needed for the new record(s).

                    ' Create a record list and copy existing records to it.
                    Dim recList As ArrayList = New ArrayList()
                    
                    ' Loop through all the record controls and if the record control
                    ' is not a new record, then get its record
                    ' and add to the list.
                    Dim rc As ContentUnitDefinitionTableControlRow
                    ' While blank rows are being added, the existing rows are rebuilt from their
                    ' controls instead of the database, so unsaved edits survive the reload. New
                    ' rows are skipped here because AddNewRecords collects them again from the
                    ' repeater.
                    For Each rc In Me.GetRecordControls()
                        If Not rc.IsNewRecord() Then
                            rc.DataSource = rc.GetRecord()
                            rc.GetUIData()
                            recList.Add(rc.DataSource)
                        End If
                    Next rc

                    Me.DataSource = CType(recList.ToArray(GetType(Business.ContentUnitDefinitionRecord)),Business.ContentUnitDefinitionRecord())
                Else
                    ' Get the records from the database
                    Me.DataSource = Business.ContentUnitDefinitionTable.GetRecords(where, sortOrder, Me.PageIndex, Me.PageSize)
                End If
                
                Me.AddNewRecords()
            Catch ex As Exception
                ' Report the error message to the end user
                Throw ex
            End Try

        End Sub


        Public Overrides Sub DataBind()
            ' The DataBind method binds the user interface controls to
            ' the data from the record(s).
            MyBase.DataBind()
            
            ' Make sure that the DataSource is initialized.
            If Me.DataSource Is Nothing Then
                Return
            End If

            ' Setup the pagination controls.
            BindPaginationControls()
            
            ' Call the Set methods for each controls on the panel
            Dim controlList As WebControls.Repeater = CType(Me.FindControl("ContentUnitDefinitionTableControlRepeater"),WebControls.Repeater)
            controlList.DataSource = Me.DataSource
            controlList.DataBind()
            
            ' Initialize the setIndex so that it can be used
            ' to get the corresponding data rocord for each of the 
            ' repeater item being bound.
            Dim setIndex As Integer = 0
            Dim repItem As WebControls.RepeaterItem
            For Each repItem In controlList.Items
                Dim recControl As ContentUnitDefinitionTableControlRow = CType(repItem.FindControl("ContentUnitDefinitionTableControlRow"),ContentUnitDefinitionTableControlRow)
                recControl.DataSource = Me.DataSource(setIndex)
                recControl.DataBind()
                ' A row marked for deferred deletion stays in the repeater but is hidden, so
                ' SaveData can still find it and delete it. Rows are matched to records by
                ' position: repeater item i gets DataSource(i), so the repeater must be bound to
                ' this same array just before.
                recControl.Visible = Not Me.InDeletedRecordIds(recControl)
                setIndex += 1
            Next repItem
              
        End Sub

        Protected Overridable Sub BindPaginationControls()
            ' Setup the pagination controls.

            ' Bind the buttons for ContentUnitDefinitionTableControl pagination.

            Me.ContentUnitDefinitionPagination.FirstPage.Enabled = Not (Me.PageIndex = 0)
            ' With TotalPages 0, PageIndex 0 is not equal to -1, so Last and Next need the
            ' explicit disabling below.
            Me.ContentUnitDefinitionPagination.LastPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            If Me.TotalPages = 0 Then
                Me.ContentUnitDefinitionPagination.LastPage.Enabled = False
            End If
            Me.ContentUnitDefinitionPagination.NextPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            If Me.TotalPages = 0 Then
                Me.ContentUnitDefinitionPagination.NextPage.Enabled = False
            End If

            Me.ContentUnitDefinitionPagination.PreviousPage.Enabled = Not (Me.PageIndex = 0)

            ' Bind the pagination labels.

            If Me.TotalPages > 0 Then
                ' The page number is shown 1-based. The PageSizeButton handler subtracts 1 when it
                ' reads it back.
                Me.ContentUnitDefinitionPagination.CurrentPage.Text = (Me.PageIndex + 1).ToString()
            Else
                Me.ContentUnitDefinitionPagination.CurrentPage.Text = "0"
            End If
            Me.ContentUnitDefinitionPagination.PageSize.Text = Me.PageSize.ToString()
            Me.ContentUnitDefinitionTotalItems.Text = Me.TotalRecords.ToString()
            Me.ContentUnitDefinitionPagination.TotalItems.Text = Me.TotalRecords.ToString()
            Me.ContentUnitDefinitionPagination.TotalPages.Text = Me.TotalPages.ToString()
        End Sub

        ''' <summary>
        ''' Rows marked for deletion are deleted. Hidden rows that are not marked, such as new rows
        ''' removed with deferred deletion, are neither saved nor deleted. ResetData then makes
        ''' AddNewRecords drop any unsaved new rows during the PreRender reload.
        ''' </summary>
        Public Overridable Sub SaveData()
            ' Save the data from the user interface controls to the
            ' database after any changes made by the users
            Dim recCtl As ContentUnitDefinitionTableControlRow
            For Each recCtl In Me.GetRecordControls()
                ' Delete the record if it was marked for deletion, otherwise save it.
                If Me.InDeletedRecordIds(recCtl) Then
                    recCtl.Delete()
                ElseIf recCtl.Visible Then
                    recCtl.SaveData()
                End If

            Next recCtl

            ' Setting the DataChanged to True results in the page being refreshed with
            ' the most recent data from the database.  This happens in PreRender event
            ' based on the current sort, search and filter criteria.
            Me.DataChanged = True
            Me.ResetData = True

        End Sub


        ''' <summary>
        ''' This returns the stored object itself, so the sort-click handler changes it in place.
        ''' </summary>
        Public Overridable Function CreateOrderBy() As OrderBy
            ' Create an OrderBy object based on the user's
            ' actions. This method assumes the sorting UI
            ' was initially populated in the Init function.
            Return Me.CurrentSortOrder
        End Function

        Public Overridable Function CreateWhereClause() As WhereClause
          ' Create a where clause to filter the results displayed in the
          ' table control to the records of the parent record.

          Business.ContentUnitDefinitionTable.Instance.InnerFilter = Nothing
          Dim wc As WhereClause = New WhereClause()

          ' Get the parent record
          Dim parentRecord As Business.ContentSectionsRecord

          ' Get the parent record controls
          Dim parentRecordControl As ContentSectionsRecordControl

          ' CreateWhereClause for parent record controls
          parentRecordControl = CType(Me.Page.FindControlRecursively("ContentSectionsRecordControl"),ContentSectionsRecordControl)
          parentRecord = parentRecordControl.GetRecord()
          
          If parentRecord Is Nothing Then
            Throw new Exception(Page.GetResourceValue("Err:ParentNotInitialized", "CMSPro")) 
          ElseIf parentRecord.ContentSectionIDSpecified Then

            With wc
              .iAND(Business.ContentUnitDefinitionTable.ContentSection, BaseFilter.ComparisonOperator.EqualsTo, parentRecord.ContentSectionID.ToString())
            End With
          Else
            ' A parent without an ID gives an empty table rather than an unfiltered one.
            wc.RunQuery = False
            Return wc
          End If

          Return wc
        End Function


    Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, 
      ByVal AutoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String) As WhereClause

        Business.ContentUnitDefinitionTable.Instance.InnerFilter = Nothing

        Dim wc As WhereClause = new WhereClause()

        ' Retrieve the record id of the selected parent record from the session
        ' and use it to filter the data displayed in the grid.
        Dim selectedKey As String = HttpContext.Current.Session("SelectedID")

        ' When SelectedID is absent, the clause has no condition and matches every record. The
        ' value may be an XML key or a plain ID string.
        If Not IsNothing(selectedKey) Then
        
          If KeyValue.IsXmlKey(selectedKey) Then
            ' Value is in Xml Key format
            Dim parentKey As KeyValue = KeyValue.XmlToKey(selectedKey)			    
            wc.iAND(Business.ContentUnitDefinitionTable.ContentSection, BaseFilter.ComparisonOperator.EqualsTo, parentKey.GetColumnValue(Business.ContentSectionsTable.ContentSectionID).ToString())
          Else
            wc.iAND(Business.ContentUnitDefinitionTable.ContentSection, BaseFilter.ComparisonOperator.EqualsTo, selectedKey)
          End If

        End If

        Return wc
    End Function


    ''' <summary>
    ''' Builds the display text for one type-ahead result so it fits columnLength, trimmed with
    ''' "..." around the match. It adds the text to resultList and returns True only if the text was
    ''' not already present. All matching ignores case.
    ''' </summary>
    Public Overridable Function FormatSuggestions(ByVal prefixText As String, 
      ByVal resultItem As String, ByVal columnLength As Integer, 
      ByVal AutoTypeAheadDisplayFoundText As String,
      ByVal autoTypeAheadSearch As String,
      ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As System.Collections.ArrayList) As Boolean

        Dim itemIndex As Integer = BaseClasses.Utils.StringUtils.InvariantLCase(resultItem).IndexOf(BaseClasses.Utils.StringUtils.InvariantLCase(prefixText))
        Dim isAdded As Boolean = False
        Dim resultString As String = ""
        Dim bMatchFound As Boolean = False
        Dim endReplaceIdx As Integer
        Dim replaceStartIdx As Integer

        ' Word-start matching is tried only when the search text is not already at index 0.
        If BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And Not (itemIndex = 0) Then
          ' starting at ^searchitem (if AutoTypeAheadWordSeparators = space (" "))
          ' starting at either ^searchitem or <char><searchitem> (if AutoTypeAheadWordSeparators = others)
          Dim regexSearchByWordsStartingWith As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex(AutoTypeAheadWordSeparators & System.Text.RegularExpressions.Regex.Escape(prefixText), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
          If regexSearchByWordsStartingWith.IsMatch(resultItem) Then
              itemIndex = regexSearchByWordsStartingWith.Match(resultItem).Index
              bMatchFound = True
          End If

          If (Not resultItem(itemIndex).ToString() = " ") Then
            Dim regexSearchByWordsWithPhrases As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("\S*" & AutoTypeAheadWordSeparators & System.Text.RegularExpressions.Regex.Escape(prefixText), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If regexSearchByWordsWithPhrases.IsMatch(resultItem) Then
              itemIndex = regexSearchByWordsWithPhrases.Match(resultItem).Index
              bMatchFound = True
            End If
          End If
        End If

        If itemIndex = 0 Or bMatchFound Or BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadSearch).Equals("anywhereinstring") Then
          If (BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring")) Then
            'starts displaying the matching result item from the beginning of that phrase (if AutoTypeAheadDisplayFoundText = atbeginningofmatchedstring)
            Dim regexSearchByAnywhereinstringJustFromBeginning As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("\S*" & System.Text.RegularExpressions.Regex.Escape(prefixText), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadSearch).Equals("anywhereinstring") Then
              If regexSearchByAnywhereinstringJustFromBeginning.IsMatch(resultItem) Then
                itemIndex = regexSearchByAnywhereinstringJustFromBeginning.Match(resultItem).Index
                bMatchFound = True
              End If
            End If
            ' Example with columnLength 20 and a 30-character item. A match at 15 leaves 15
            ' characters, so the result is "..." plus the last 15. A match at 0 gives the first 17
            ' characters plus "...". A match at 5 gives "..." plus 14 characters plus "...".
            If (Microsoft.VisualBasic.Len(resultItem) - itemIndex <= columnLength) Then
              ' remaining result length is less than defined column display length
              ' so we simply display the remaining result.
              If itemIndex = 0 Then
                resultString = resultItem
              Else
                resultString = "..." + resultItem.Substring(itemIndex, Microsoft.VisualBasic.Len(resultItem) - itemIndex)
              End If
            Else
              ' remaining result length greater than defined column display width
              ' '.. enclosed string means regarding result length so we will display
              If (itemIndex = 0) Then
                ' if result found from beginning
                resultString = resultItem.Substring(itemIndex, columnLength - 3) + "..."
              Else
                ' if result found from other than beginning so we will enclose the result in '..' both sides
                resultString = "..." + resultItem.Substring(itemIndex, columnLength - 6) + "..."
              End If
            End If

          ElseIf (BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring")) Then
            'starts displaying the matching result item from the middle of that string (if AutoTypeAheadDisplayFoundText = inmiddleofmatchedstring)
            Dim newStringStartIdx As Integer = CInt(columnLength / 2)
            
            ' newStringStartIdx is half of columnLength. CInt rounds halves to even, so 25 / 2
            ' gives 12. Example: a 100-character item, columnLength 20 and a match at 50 shows
            ' "..." plus characters 40 to 59 plus "...".
            If (Microsoft.VisualBasic.Len(resultItem) <= columnLength) Then
              ' result length less than the defined column length so, display full result
              resultString = resultItem
            ElseIf (itemIndex + Microsoft.VisualBasic.Len(prefixText) = columnLength) Then
              'if result matches user search criteria with the displayed data string
              resultString = resultItem.Substring(0, columnLength) & "..."
            ElseIf (Microsoft.VisualBasic.Len(resultItem) - itemIndex < newStringStartIdx) Then
              ' search result is located at last portion of my string
              resultString = "..." & resultItem.Substring(Microsoft.VisualBasic.Len(resultItem) - columnLength, columnLength)
            ElseIf (itemIndex > newStringStartIdx) Then
              ' search result item located at any position other than starting from index or last of the string
              resultString = "..." & resultItem.Substring(itemIndex - newStringStartIdx, columnLength) & "..."
            Else
              ' result available in first portion of my string with extended lines.
              resultString = resultItem.Substring(0, columnLength) & "..."
            End If

          ElseIf (BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring")) Then
            ' starts displaying the matching result item from the end of that string (if AutoTypeAheadDisplayFoundText = atendofmatchedstring)
            Dim regexSearchByWordEnds As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("\s", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' The end position is moved to the first whitespace after the matched text, or to the
            ' end of the item. Example: columnLength 20, with the word ending at 35 inside a
            ' 50-character item, shows "..." plus characters 21 to 34 plus "...".
            If (regexSearchByWordEnds.IsMatch(resultItem, itemIndex + Len(prefixText))) Then
              itemIndex = regexSearchByWordEnds.Match(resultItem, itemIndex + Len(prefixText)).Index
            Else
              itemIndex = resultItem.Length
            End If

            If (itemIndex > Microsoft.VisualBasic.Len(resultItem)) Then
              itemIndex = Microsoft.VisualBasic.Len(resultItem)
            End If

            If itemIndex <= columnLength Then
              If itemIndex = Microsoft.VisualBasic.Len(resultItem) Then
                resultString = resultItem.Substring(0, itemIndex)
              Else
                resultString = resultItem.Substring(0, itemIndex) & "..."
              End If
            Else
              If itemIndex = Microsoft.VisualBasic.Len(resultItem) Then
                resultString = "..." & resultItem.Substring(itemIndex - (columnLength - 3), columnLength - 3)
              Else
                resultString = "..." & resultItem.Substring(itemIndex - (columnLength - 6), columnLength - 6) & "..."
              End If

            End If
          End If

          ' Case when result lines also enclosed with the search result
          ' If result sound like given below
          ' $##$""result item
          ' Please correct
          ' my string about
          ' this.""""""$##$
          ' so either prefixText either resultItem , differe line philosophy appied here.
          '1. In case of prefixText the new line, either front or back will be removed.
          '2. in case of resultItem except prefixText the new line, if data in font of the line new line will
          '   be removed either fart from that will be replaced with space.
          Dim searchTextIndex As Integer = resultString.IndexOf(prefixText, System.StringComparison.InvariantCultureIgnoreCase)

          ' The text is first cut at the first line break at or after the match, keeping a
          ' trailing "..." if one was present. The cut only removes text after searchTextIndex, so
          ' that index is still valid for the leftward search below.
          Dim regexSearchResultNewLineFrontExceptPrefixText As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("(" & vbCrLf & "|" & vbLf & ")", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
          ' remove all new line which come before the prefix text last occurance
          endReplaceIdx = -1

          If (regexSearchResultNewLineFrontExceptPrefixText.IsMatch(resultString, searchTextIndex)) Then
            endReplaceIdx = regexSearchResultNewLineFrontExceptPrefixText.Match(resultString, searchTextIndex).Index
          End If
          If endReplaceIdx > -1 Then
            If resultString.EndsWith("...") Then
              resultString = resultString.Substring(0, endReplaceIdx) & "..."
            Else
              resultString = resultString.Substring(0, endReplaceIdx)
            End If
          End If

          ' RightToLeft with a start position scans leftwards from the match, so it finds the last
          ' line break before the match. Everything up to and including that break is dropped. The
          ' repeated Match calls below return this same break.
          Dim regexSearchResultNewLineBackAfterPrefixText As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("(" & vbCrLf & "|" & vbLf & ")", System.Text.RegularExpressions.RegexOptions.IgnoreCase or System.Text.RegularExpressions.RegexOptions.RightToLeft)
          ' remove all new line which come after the prefix text last occurance 
          replaceStartIdx = -1

          If (regexSearchResultNewLineBackAfterPrefixText.IsMatch(resultString, searchTextIndex)) Then
            replaceStartIdx = regexSearchResultNewLineBackAfterPrefixText.Match(resultString, searchTextIndex).Index
          End If
          If replaceStartIdx > -1 Then
            If resultString.StartsWith("...") Then
              resultString = "..." & resultString.Substring(replaceStartIdx + regexSearchResultNewLineBackAfterPrefixText.Match(resultString, searchTextIndex).Length)
            Else
              resultString = resultString.Substring(replaceStartIdx + regexSearchResultNewLineBackAfterPrefixText.Match(resultString, searchTextIndex).Length)
            End If
          End If

          If Not (resultString Is Nothing) Then
            ' Two items that trim to the same text produce only one suggestion, and the second
            ' call returns False.
            If Not (resultList.Contains(resultString)) Then
              resultList.Add(resultString)
              isAdded = True
            End If
          End If
        End If
        Return isAdded
    End Function


        Protected Overridable Sub GetPageSize()
            ' This function is called during PreRender to determine whether a specific
            ' page size is set, and if so, set the TotalPages so that all the
            ' records may be displayed on one page.

            ' Check if a specific page size has been set.
            ' Note: a page size of 0 means display all records in one page.

            If (Me.ContentUnitDefinitionPagination.PageSize.Text.Trim <> "") Then
                Try
        
                Catch ex As Exception
                    ' Invalid page size setting.  Ignore the error.
                End Try
            End If


        End Sub


        ''' <summary>
        ''' Unless ResetData is set, visible new rows are re-created as records carrying the typed
        ''' description, so they survive a reload. Then AddNewRecord blank records are inserted in
        ''' front of them. For example, 2 carried rows and AddNewRecord = 1 give: blank, new1, new2,
        ''' then the loaded records.
        ''' </summary>
        Protected Overridable Sub AddNewRecords()

            Dim newRecordList As ArrayList = New ArrayList()

            ' Loop though all the record controls and if the record control
            ' does not have a unique record id set, then create a record
            ' and add to the list.
            If Not Me.ResetData Then


                Dim controlList As WebControls.Repeater = CType(Me.FindControl("ContentUnitDefinitionTableControlRepeater"),WebControls.Repeater)

                Dim repItem As WebControls.RepeaterItem
                For Each repItem In controlList.Items
                    ' Loop through all rows in the table and collect the new records.
                    Dim recControl As ContentUnitDefinitionTableControlRow = CType(repItem.FindControl("ContentUnitDefinitionTableControlRow"),ContentUnitDefinitionTableControlRow)

                    If recControl.Visible AndAlso recControl.IsNewRecord() Then

                        Dim rec As Business.ContentUnitDefinitionRecord = New Business.ContentUnitDefinitionRecord()

                        If recControl.ContentUnitDescription.Text <> "" Then
                            ' An empty description is not parsed, so the field stays unset.
                            rec.Parse(recControl.ContentUnitDescription.Text, Business.ContentUnitDefinitionTable.ContentUnitDescription)
                        End If
                        newRecordList.Add(rec)
                    End If
                Next
            End If

            ' Add any new record to the list.
            Dim index As Integer = 0
            For index = 1 To Me.AddNewRecord
                newRecordList.Insert(0, New Business.ContentUnitDefinitionRecord())
            Next
            ' The counter is reset so that the next LoadData does not add the same blank rows
            ' again.
            Me.AddNewRecord = 0

            'Finally, add any new records to the DataSource.
            If newRecordList.Count > 0 Then
                Dim finalList As ArrayList = New ArrayList(Me.DataSource)
                finalList.InsertRange(0, newRecordList)

                Me.DataSource = CType(finalList.ToArray(GetType(Business.ContentUnitDefinitionRecord)),Business.ContentUnitDefinitionRecord())
            End If
        End Sub

        ''' <summary>
        ''' Deferred deletions are kept as one string such as "[12],[7]". The brackets make the
        ''' IndexOf lookup exact, so "[1]" does not match "[12]". New rows are skipped because they
        ''' have no stored record to delete. Adding the same row twice appends it twice, which the
        ''' lookup tolerates.
        ''' </summary>
        Public Sub AddToDeletedRecordIds(ByVal rec As ContentUnitDefinitionTableControlRow)
            If rec.IsNewRecord() Then
                Return
            End If

            If Not Me.DeletedRecordIds Is Nothing AndAlso Me.DeletedRecordIds.Trim <> "" Then
                Me.DeletedRecordIds &= ","
            End If

            Me.DeletedRecordIds &= "[" & rec.RecordUniqueId & "]"
        End Sub

        Private Function InDeletedRecordIds(ByVal rec As ContentUnitDefinitionTableControlRow) As Boolean
            If Me.DeletedRecordIds Is Nothing OrElse Me.DeletedRecordIds.Trim = "" Then
                Return False
            End If

            Return Me.DeletedRecordIds.IndexOf("[" & rec.RecordUniqueId & "]") >= 0
        End Function

        Public Property DeletedRecordIds() As String
            Get
                Return CType(Me._DeletedRecordIds,String)
            End Get
            Set(ByVal value As String)
                Me._DeletedRecordIds = value
            End Set
        End Property

        Private _DeletedRecordIds As String


        ''' <summary>
        ''' The data is reloaded only when the page has no error and there was a refresh, a data
        ''' change or a reset. The work runs inside a transaction that is always ended. Errors are
        ''' shown as an alert instead of being thrown.
        ''' </summary>
        Private Sub Control_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles MyBase.PreRender
            Try
                DbUtils.StartTransaction
                If Not Page.ErrorOnPage AndAlso (Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' Re-load the data based on the modifications
                    ' made by users and re-bind the data without 
                    ' causing save to occur.
                    Me.LoadData()
                    Me.DataBind()
                End If
            Catch ex As Exception
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
        End Sub

        ''' <summary>
        ''' These session keys must match the ones Init reads and ClearControlsFromSession removes.
        ''' </summary>
        Protected Overrides Sub SaveControlsToSession()
            MyBase.SaveControlsToSession()

            ' Save filter controls to values to session.

            If (Not Me.CurrentSortOrder Is Nothing) Then
                Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
            End If
            
            Me.SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
            Me.SaveToSession(Me, "Page_Size", Me.PageSize.ToString())

            Me.SaveToSession(Me, "DeletedRecordIds", Me.DeletedRecordIds)
        End Sub

        Protected Sub SaveControlsToSession_Ajax()
            ' Save filter controls to values to session.

            HttpContext.Current.Session("AppRelatvieVirtualPath") = Page.AppRelativeVirtualPath
        End Sub

        Protected Overrides Sub ClearControlsFromSession()
            MyBase.ClearControlsFromSession()

            ' Clear filter controls values from the session.

            Me.RemoveFromSession(Me, "Order_By")
            Me.RemoveFromSession(Me, "Page_Index")
            Me.RemoveFromSession(Me, "Page_Size")

            Me.RemoveFromSession(Me, "DeletedRecordIds")
        End Sub

        ''' <summary>
        ''' The view state sort key differs from the session key "Order_By". A missing sort falls
        ''' back to the same default as Init.
        ''' </summary>
        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)

            Dim orderByStr As String = CType(ViewState("ContentUnitDefinitionTableControl_OrderBy"),String)

            If orderByStr IsNot Nothing AndAlso orderByStr.Trim <> "" Then
                CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(orderByStr)
            Else
              CurrentSortOrder = New OrderBy(true, true)
            End If

            Dim pageIndexText As String = CType(ViewState("Page_Index"),String) 
            If pageIndexText IsNot Nothing Then
                Me.PageIndex = CInt(pageIndexText)
            End If

            Dim pageSizeText As String = CType(ViewState("Page_Size"),String)
            If pageSizeText IsNot Nothing Then
                Me.PageSize = CInt(pageSizeText)
            End If

            Me.DeletedRecordIds = CType(ViewState("DeletedRecordIds"),String)

        End Sub

        ''' <summary>
        ''' The values are written before the base call so they are included in the state it
        ''' returns.
        ''' </summary>
        Protected Overrides Function SaveViewState() As Object
            If (Not Me.CurrentSortOrder Is Nothing) Then
                Me.ViewState("ContentUnitDefinitionTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
            End If


            Me.ViewState("Page_Index") = Me.PageIndex
            Me.ViewState("Page_Size") = Me.PageSize

            Me.ViewState("DeletedRecordIds") = Me.DeletedRecordIds

            Return MyBase.SaveViewState()
        End Function


    ' event handler for  Pagination component
    Public Overridable Sub ContentUnitDefinitionPagination_FirstPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
    
        Try
            ' Set the PageIndex to the first page.
            Me.PageIndex = 0

            ' Set DataChanged to True so that the data gets 
            ' refreshed from the database on PostBack.
            Me.DataChanged = True

    
        Catch ex As Exception
            ' Report the error message to the end user
            Me.Page.ErrorOnPage = True
            
            
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
            
        End Try
    End Sub

    ' event handler for  Pagination component
    Public Overridable Sub ContentUnitDefinitionPagination_LastPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
    
        Try
            ' We don't know the record index of the last page 
            ' until the data is loaded. Setting this property
            ' to True is handled by LoadData.
            Me.DisplayLastPage = True

            ' Set DataChanged to True so that the data gets 
            ' refreshed from the database on PostBack.
            Me.DataChanged = True

    
        Catch ex As Exception
            ' Report the error message to the end user
            Me.Page.ErrorOnPage = True
            
            
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
            
        End Try
    End Sub

    ' event handler for  Pagination component
    Public Overridable Sub ContentUnitDefinitionPagination_NextPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
    
        Try
            ' Increment the page index.
            Me.PageIndex += 1

            ' Set DataChanged to True so that the data gets 
            ' refreshed from the database on PostBack.
            Me.DataChanged = True

    
        Catch ex As Exception
            ' Report the error message to the end user
            Me.Page.ErrorOnPage = True
            
            
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
            
        End Try
    End Sub

    ' event handler for  Pagination component
    Public Overridable Sub ContentUnitDefinitionPagination_PageSizeButton_Click(ByVal sender As Object, ByVal args As EventArgs)
    
        Try
            ' Set DataChanged to True so that the data gets 
            ' refreshed from the database on PostBack.
            Me.DataChanged = True

            ' Retrieve the pagesize from the pagesize textbox control.
            Me.PageSize = Integer.Parse(Me.ContentUnitDefinitionPagination.PageSize.Text)

            ' Set the PageIndex to the page entered in the current page textbox.
            Me.PageIndex = Integer.Parse(Me.ContentUnitDefinitionPagination.CurrentPage.Text)-1

    
        Catch ex As Exception
            ' Report the error message to the end user
            Me.Page.ErrorOnPage = True
            
            
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
            
        End Try
    End Sub

    ' event handler for  Pagination component
    Public Overridable Sub ContentUnitDefinitionPagination_PreviousPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
    
        Try
            ' Decrement the page index.
            If Me.PageIndex > 0 Then
                Me.PageIndex -= 1

                ' Set DataChanged to True so that the data gets 
                ' refreshed from the database on PostBack.
                Me.DataChanged = True
            End If

    
        Catch ex As Exception
            ' Report the error message to the end user
            Me.Page.ErrorOnPage = True
            
            
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
            
        End Try
    End Sub


    ' event handler for entity click
    Public Overridable Sub ContentUnitDescriptionLabel_Click(ByVal sender As Object, ByVal args As EventArgs)
    	
        ' Reverse the sort direction from the current one.
        
        Dim itm As OrderByItem = Me.CurrentSortOrder.Find(Business.ContentUnitDefinitionTable.ContentUnitDescription)

        ' Clicking a column that is already sorted reverses its direction. Otherwise every other
        ' sort is dropped and the description sorts ascending.
        If (Not itm Is Nothing) Then
          ' Previous sort exists. Just reverse it.
          itm.Reverse()
        Else
          ' Add a new sort expression
          ' Clear all existing sorts by default. 
          Me.CurrentSortOrder.Reset()

          Me.CurrentSortOrder.Add(Business.ContentUnitDefinitionTable.ContentUnitDescription, OrderByItem.OrderDir.Asc)
        End If

        ' Set DataChanged to True so that the data gets 
        ' refreshed from the database on PostBack.
        Me.DataChanged = True

    End Sub


        Public Property PageSize() As Integer
            Get
                Return CInt(Me._PageSize)
            End Get
            Set(ByVal value As Integer)
                Me._PageSize = value
            End Set
        End Property

        Private _PageSize As Integer

        Public Property PageIndex() As Integer
            Get
                Return CInt(Me._PageIndex)
            End Get
            Set(ByVal value As Integer)
                Me._PageIndex = value
            End Set
        End Property

        Private _PageIndex As Integer

        Public Property TotalRecords() As Integer
            Get
                Return CInt(Me._TotalRecords)
            End Get
            Set(ByVal value As Integer)
                If Me.PageSize > 0 Then
                    ' VB "/" divides as floating point before Ceiling, so 101 records with page
                    ' size 50 gives 3 pages.
                    Me.TotalPages = CInt(Math.Ceiling(value / Me.PageSize))
                End If
                Me._TotalRecords = value
            End Set
        End Property

        Private _TotalRecords As Integer

        Public Property TotalPages() As Integer
            Get
                Return CInt(Me._TotalPages)
            End Get
            Set(ByVal value As Integer)
                Me._TotalPages = value
            End Set
        End Property

        Private _TotalPages As Integer

        Public Property DisplayLastPage() As Boolean
            Get
                Return CBool(Me._DisplayLastPage)
            End Get
            Set(ByVal value As Boolean)
                Me._DisplayLastPage = value
            End Set
        End Property

        Private _DisplayLastPage As Boolean

        Public Property DataChanged() As Boolean
            Get
                Return CBool(Me._DataChanged)
            End Get
            Set(ByVal value As Boolean)
                Me._DataChanged = value
            End Set
        End Property

        Private _DataChanged As Boolean = False

        Public Property ResetData() As Boolean
            Get
                Return CBool(Me._ResetData)
            End Get
            Set(ByVal value As Boolean)
                Me._ResetData = value
            End Set
        End Property

        Private _ResetData As Boolean = False

        Public Property AddNewRecord() As Integer
            Get
                Return (CInt(Me._AddNewRecord))
            End Get
            Set(ByVal value As Integer)
                Me._AddNewRecord = value
            End Set
        End Property

        Private _AddNewRecord As Integer = 0

        Public Property CurrentSortOrder() As OrderBy
            Get
                Return Me._CurrentSortOrder
            End Get
            Set(ByVal value As OrderBy)
                Me._CurrentSortOrder = value
            End Set
        End Property

        Private _CurrentSortOrder As OrderBy = Nothing

        Public Property DataSource() As Business.ContentUnitDefinitionRecord()
            Get
                Return Me._DataSource
            End Get
            Set(ByVal value As Business.ContentUnitDefinitionRecord())
                Me._DataSource = value
            End Set
        End Property

        Private _DataSource As Business.ContentUnitDefinitionRecord() = Nothing

      
        ''' <summary>
        ''' Each access searches the control tree again.
        ''' </summary>
        Public ReadOnly Property ContentUnitDefinitionPagination() As IPagination
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitDefinitionPagination"),IPagination)
            End Get
        End Property


        Public ReadOnly Property ContentUnitDefinitionTitle() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitDefinitionTitle"),System.Web.UI.WebControls.Literal)
            End Get
        End Property


        Public ReadOnly Property ContentUnitDefinitionTotalItems() As System.Web.UI.WebControls.Label
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitDefinitionTotalItems"),System.Web.UI.WebControls.Label)
            End Get
        End Property


        Public ReadOnly Property ContentUnitDescriptionLabel() As System.Web.UI.WebControls.LinkButton
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitDescriptionLabel"),System.Web.UI.WebControls.LinkButton)
            End Get
        End Property



        ''' <summary>
        ''' Returns the URL unchanged when it has no parameters for this control. A URL containing
        ''' "{" needs a selected row. The record passed on may be Nothing.
        ''' </summary>
        Public Overrides Function ModifyRedirectUrl(url As String, arg As String, ByVal bEncrypt As Boolean) As String
            If Not AreAnyUrlParametersForMe(url, arg) Then
                Return url
            End If
            Dim recCtl As ContentUnitDefinitionTableControlRow = Me.GetSelectedRecordControl()
            If recCtl Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                ' Localization.
                Throw new Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If
            Dim rec As Business.ContentUnitDefinitionRecord = Nothing
            If recCtl IsNot Nothing Then
                rec = recCtl.GetRecord()
            End If
            Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
        End Function

        Public Function GetSelectedRecordControl() As ContentUnitDefinitionTableControlRow

        Return Nothing
        End Function

        Public Function GetSelectedRecordControls() As ContentUnitDefinitionTableControlRow()
    
        Dim selectedList As ArrayList = new ArrayList()
        Return CType(selectedList.ToArray(GetType(ContentUnitDefinitionTableControlRow)),ContentUnitDefinitionTableControlRow())
        End Function

        ''' <summary>
        ''' With deferred deletion, rows are only hidden and recorded, and the delete happens in
        ''' SaveData. Otherwise each row is deleted immediately and a reload is requested.
        ''' </summary>
        Public Overridable Sub DeleteSelectedRecords(ByVal deferDeletion As Boolean)
            Dim recList() As ContentUnitDefinitionTableControlRow = Me.GetSelectedRecordControls()
            If recList.Length = 0 Then
            ' Localization.
            Throw new Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If
            
            Dim recCtl As ContentUnitDefinitionTableControlRow
            For Each recCtl In recList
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
            Next recCtl
        End Sub

        ''' <summary>
        ''' Returns one row per repeater item in display order, including hidden rows.
        ''' </summary>
        Public Function GetRecordControls() As ContentUnitDefinitionTableControlRow()
            Dim recList As ArrayList = New ArrayList()
            Dim controlList As WebControls.Repeater = CType(Me.FindControl("ContentUnitDefinitionTableControlRepeater"),WebControls.Repeater)
            Dim repItem As WebControls.RepeaterItem
            For Each repItem in controlList.Items
              Dim recControl As ContentUnitDefinitionTableControlRow = CType(repItem.FindControl("ContentUnitDefinitionTableControlRow"),ContentUnitDefinitionTableControlRow)
              recList.Add(recControl)
            Next repItem
            Return CType(recList.ToArray(GetType(ContentUnitDefinitionTableControlRow)),ContentUnitDefinitionTableControlRow())
        End Function

        ''' <summary>
        ''' The host page must derive from BaseApplicationPage, or this cast throws.
        ''' </summary>
        Public Shadows ReadOnly Property Page() As BaseApplicationPage
            Get
                Return CType(MyBase.Page,BaseApplicationPage)
            End Get
        End Property

    End Class

#End Region

End Namespace
