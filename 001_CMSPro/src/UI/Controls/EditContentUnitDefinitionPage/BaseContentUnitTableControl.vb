#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Utils

Imports CMSPro.Business
Imports CMSPro.UI

#End Region

  
Namespace UI.Controls.EditContentUnitDefinitionPage


#Region "Section 1: Do not modify this section."
    
''' <summary>
''' Edits the units of one content unit definition. It keeps sort, paging and pending deletions
''' across postbacks through session and view state.
''' </summary>
Public Class BaseContentUnitTableControl
        Inherits BaseApplicationTableControl

        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    
            ' Setup the filter and search events.
            
          AddHandler Me.ContentTypeLabel1.Click, AddressOf ContentTypeLabel1_Click
          AddHandler Me.LineOrderLabel1.Click, AddressOf LineOrderLabel1_Click
          AddHandler Me.UnitLabelLabel.Click, AddressOf UnitLabelLabel_Click
          AddHandler Me.ContentUnitAddButton.Click, AddressOf ContentUnitAddButton_Click
              
            ' With no saved sort, the units are ordered by LineOrder ascending.
            If (Me.InSession(Me, "Order_By")) Then
                Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(Me.GetFromSession(Me, "Order_By", Nothing))
            Else
                Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(true, true)
                Me.CurrentSortOrder.Add(ContentUnitTable.LineOrder, OrderByItem.OrderDir.Asc)
            End If

            ' Default page size is 1000. GetPageSize does nothing here, so all units up to 1000
            ' appear on one page.
            Me.PageSize = CInt(Me.GetFromSession(Me, "Page_Size", "1000"))  
            Me.PageIndex = CInt(Me.GetFromSession(Me, "Page_Index", "0"))
            
            ' Values are cleared right after reading, so a saved sort and page apply only to the
            ' first Init that follows.
            Me.ClearControlsFromSession()
        End Sub

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
					' Stores the page path in session on every load for the type-ahead lookup.
					Me.SaveControlsToSession_Ajax()
            
        End Sub

    
        Public Overridable Sub LoadData()
            
            Try
                
                ' Create WHERE and ORDER BY 
                Dim wc As WhereClause = CreateWhereClause()
                
                ' RunQuery is False when the parent definition has no ID yet. Then no query runs,
                ' but blank rows can still be added.
                If wc IsNot Nothing AndAlso Not wc.RunQuery Then 
                    ' Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = DirectCast(alist.ToArray(GetType(ContentUnitRecord)), ContentUnitRecord())
                    ' Add records to the list if needed.
                    Me.AddNewRecords()
                    Return
                End If
                Dim sortOrder As OrderBy = CreateOrderBy()
                
                ' Get the pagesize from the pagesize control.
                Me.GetPageSize()
                
                ' Get the total number of records to be displayed.
                Me.TotalRecords = ContentUnitTable.GetRecordCount(wc)
                
                ' Make sure PageIndex, i.e. the page number is within bounds.
                
                If (Me.TotalPages <= 0 OrElse Me.PageIndex < 0) Then
                    ' Clamps the page index. With 0 records TotalPages is 0 and the index becomes
                    ' 0. With 25 records, page size 10 and index 5, it becomes 2.
                    Me.PageIndex = 0
                ElseIf (Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages) Then
                    Me.PageIndex = Me.TotalPages - 1
                End If
                
                
                ' Retrieve the records and set the table DataSource.
                ' Only PageSize records are fetched starting at PageIndex (zero based).
                
                If (Me.TotalRecords <= 0) Then
                    ' No records matching query. Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = DirectCast(alist.ToArray(GetType(ContentUnitRecord)), ContentUnitRecord())
                    
                ElseIf (Me.AddNewRecord > 0) Then
                    ' Get the existing records from the form.
                    Dim postdata As New ArrayList
                    For Each rc as ContentUnitTableControlRow In Me.GetRecordControls()
                        If Not rc.IsNewRecord Then
                            ' The stored record is fetched first and then overwritten with the
                            ' posted UI values.
                            rc.DataSource = rc.GetRecord()
                            rc.GetUIData()
                            postdata.Add(rc.DataSource)
                        End If
                    Next 
                    Me.DataSource = DirectCast(postdata.ToArray(GetType(ContentUnitRecord)), ContentUnitRecord())
                    
                Else
                    ' Get the records from the database
                    Me.DataSource = ContentUnitTable.GetRecords(wc, sortOrder, Me.PageIndex, Me.PageSize)
                End If
             
                ' Add records to the list if needed.
                Me.AddNewRecords()
             
            Catch ex As Exception
                Throw ex
                
            End Try               

        End Sub
  

        Public Overrides Sub DataBind()
            ' The DataBind method binds the user interface controls to
            ' to the values from the record for each row in the table.
            ' To do this, it calls the DataBind for each of the rows.
            ' It also performs any other databinding that may be necessary
            ' for the table such as for the pagination controls and the
            ' sort order indicators.
            
            ' The DataBind method does not bind the header row (if this table
            ' has a header row) since the header row never has any data bound to it.

            MyBase.DataBind
            
            'Check to see if the DataSource is Nothing.
            If DataSource Is Nothing Then
                Return
            End If
    
             
            ' Prefetch the values of all the foreign key rows that may be needed by the display formats
            ' to avoid individually fetching them. 
            PreFetchForeignKeyValues()
            BindPaginationControls()
            
            ' Bind the repeater with the list of records to expand the UI.
            Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ContentUnitTableControlRepeater"), System.Web.UI.WebControls.Repeater)
            rep.DataSource = Me.DataSource
            rep.DataBind()
             
            Dim index As Integer = 0
            ' The repeater has one item per DataSource entry, so the running index pairs each row
            ' with its record.
            For Each repItem As System.Web.UI.WebControls.RepeaterItem In rep.Items
                ' Loop through all rows in the table, set its DataSource and call DataBind().
                Dim recControl As ContentUnitTableControlRow = CType(repItem.FindControl("ContentUnitTableControlRow"), ContentUnitTableControlRow)
                recControl.DataSource = Me.DataSource(index)
                recControl.DataBind()
                ' Rows pending deletion stay in the repeater but are hidden, so SaveData can still
                ' find and delete them.
                recControl.Visible = Not Me.InDeletedRecordIds(recControl)
                index += 1
            Next 
 
        End Sub

        Public Sub PreFetchForeignKeyValues()
          
            If (Me.DataSource Is Nothing) Then
                Return
            End If
            ' Loads the ContentType0 foreign-key records for all rows at once so they are not
            ' fetched one per row.
            Me.Page.PregetDfkaRecords(ContentUnitTable.ContentType0, DataSource)
         
        End Sub
        
        ''' <summary>
        ''' No pagination controls are bound here; an override can bind them.
        ''' </summary>
        Protected Overridable Sub BindPaginationControls()
            
        End Sub
  

        ''' <summary>
        ''' Rows flagged for deletion are deleted. Visible rows are saved. Hidden rows that are not
        ''' in the deleted list are new rows removed before saving, and they are skipped.
        ''' </summary>
        Public Overridable Sub SaveData()
            ' The SaveData method is called by the Save and Save & New buttons 
            ' on the ContentUnit_rowset DataForm. It
            ' calls SaveData for each ContentUnitTableControlRow control that has data in it.
            
            ' First get all table rows including the new rows.
            ' And process the row.
            For Each recCtl As ContentUnitTableControlRow In Me.GetRecordControls()
                
                ' Check to see if this row has been flagged for deletion.
                ' If not call SaveData
                If (Me.InDeletedRecordIds(recCtl) = true) Then                    
                   recCtl.Delete()
                   
                ElseIf (recCtl.Visible) Then 
                    recCtl.SaveData()
                End If
                
            Next
                   
            'Set the DataChanged flag so that the DataSource is refreshed.
            Me.DataChanged = True
            ' ResetData makes the next AddNewRecords skip carrying over new-row controls, so rows
            ' just saved are not added again as unsaved rows.
            Me.ResetData = True
            
        End Sub
        
        Public Overridable Function CreateOrderBy() As BaseClasses.Data.OrderBy
            
            Return Me.CurrentSortOrder
            
        End Function
        
        Public Overridable Function CreateWhereClause() As WhereClause
            ' Clears any inner filter left on the table instance so it does not combine with this
            ' clause.
            ContentUnitTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()

    Dim ContentUnitDefinitionRecordControl As CMSPro.UI.Controls.EditContentUnitDefinitionPage.ContentUnitDefinitionRecordControl 
            ContentUnitDefinitionRecordControl = CType(Me.Page.FindControlRecursively("ContentUnitDefinitionRecordControl"), CMSPro.UI.Controls.EditContentUnitDefinitionPage.ContentUnitDefinitionRecordControl)
            Dim ParentRecord As CMSPro.Business.ContentUnitDefinitionRecord
            ParentRecord = ContentUnitDefinitionRecordControl.GetRecord()
            ' A missing parent record is an error. A parent without an ID gives an empty result
            ' instead of listing every unit.
            If (ParentRecord Is Nothing) Then
                Throw New Exception(Page.GetResourceValue("Err:ParentNotInitialized", "CMSPro"))
            ElseIf ParentRecord.ContentUnitDefinitionIDSpecified Then
                wc.iAND(ContentUnitTable.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, _
                        ParentRecord.ContentUnitDefinitionID.ToString())
            Else
                wc.RunQuery = False
                Return wc
            End If
            Return wc
        End Function
        
        ''' <summary>
        ''' This overload is used for type-ahead lookups. It filters by the parent key stored in
        ''' session under "SelectedID", which may be an XML key or a plain value. When that entry is
        ''' missing, no condition is added and every unit matches.
        ''' </summary>
        Public Overridable Function CreateWhereClause(searchText As String, fromSearchControl As String, AutoTypeAheadSearch As String, AutoTypeAheadWordSeparators As String) As WhereClause
            ContentUnitTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()
            ' The session key spelling must match the one written in SaveControlsToSession_Ajax.
            Dim appRelativeVirtualPath As String = CStr(System.Web.HttpContext.Current.Session.Item("AppRelatvieVirtualPath"))
			Dim searchCriteria as string = CStr(System.Web.HttpContext.Current.Session.Item("SelectedID"))
			if IsNothing(searchCriteria) = false then
			    if(KeyValue.IsXmlKey(searchCriteria)) then
                    Dim searchKey as KeyValue = KeyValue.XmlToKey(searchCriteria)
                    wc.iAND(ContentUnitTable.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, _
                        searchKey.GetColumnValue(ContentUnitDefinitionTable.ContentUnitDefinitionID).ToString())

                else
                    wc.iAND(ContentUnitTable.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, searchCriteria)
                end if
            end if
            Return wc
        End Function

        ''' <summary>
        ''' Builds one display string for a type-ahead match and adds it to resultList. Returns True
        ''' only when a new string was added; duplicates return False.
        ''' </summary>
        Public Overridable Function FormatSuggestions(prefixText as String , resultItem as String, columnLength as Integer, AutoTypeAheadDisplayFoundText as String, autoTypeAheadSearch as String, AutoTypeAheadWordSeparators as String, resultList as ArrayList) as Boolean
               
             ' The match is case-insensitive. The position is -1 when prefixText does not occur in
             ' resultItem.
             Dim positionOfSearchString as Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
             Dim formattedResult as String = ""
             Dim suggestionFound As Boolean = false
             Dim recFound As Boolean = false
             ' In word-start mode, a match that is not at position 0 only counts if the prefix
             ' follows a word separator.
             if(StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And positionOfSearchString <> 0) then  
                 ' AutoTypeAheadWordSeparators is regex pattern text; prefixText is escaped, so its
                 ' characters match literally.
                 Dim searchStringPatternWithWordSeparator as Regex = new Regex(AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                 If(searchStringPatternWithWordSeparator.IsMatch(resultItem)) then
                     positionOfSearchString = searchStringPatternWithWordSeparator.Match(resultItem).Index
                     recFound = true
                 End If 
                 If (resultItem(positionOfSearchString).ToString() <> " ") Then
                     dim wordPatternWithWordSeparator as Regex = new Regex("\S*" + AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                     If(wordPatternWithWordSeparator.IsMatch(resultItem)) then
                        positionOfSearchString = wordPatternWithWordSeparator.Match(resultItem).Index
                        recFound = true
                     End If
                 End If
              End If
                              
              ' If search string is found in the record
              If((positionOfSearchString = 0) Or recFound Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring")) then
              
                 If(StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring")) Then
                   Dim searchStringPattern as Regex = new Regex("\S*" & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                   If(StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso searchStringPattern.IsMatch(resultItem)) then
                    positionOfSearchString =  searchStringPattern.Match(resultItem).Index   
                    recFound = true
                   End If                    
                   'item starts with the search string
                   If((Len(resultItem) - positionOfSearchString) <= columnLength) Then
                        'remaining record can fit into one column.  
                        If(positionOfSearchString = 0) Then
                           formattedResult = resultItem
                        Else
                           formattedResult = "..." + resultItem.Substring(positionOfSearchString, Len(resultItem) - positionOfSearchString)
                        End If					 
                    Else 
                        'remaining record can't fit into one column. So truncating the record and adding "..." 
                        If (positionOfSearchString = 0) Then					   						
                           ' The three characters are reserved for the trailing "...". For
                           ' columnLength 20 this gives 17 characters plus "...".
                           formattedResult = resultItem.Substring(positionOfSearchString, columnLength -3) + "..."
                        Else
                           formattedResult = "..." + resultItem.Substring(positionOfSearchString, columnLength - 6) + "..."
                        End If
                    End If                            		                                                               
				 ElseIf (StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring")) Then
                    ' Half the column width. CType rounds to even, so 20 gives 10, 15 gives 8 and
                    ' 13 gives 6.
                    Dim tempColLength as Integer = CType(columnLength/2,Integer)
					If (Len(resultItem) <=  columnLength) Then					
						 formattedResult = resultItem
					ElseIf ((positionOfSearchString + Len(prefixText)) = columnLength) Then
						 formattedResult = resultItem.Substring(0, columnLength) + "..."
					ElseIf ((Len(resultItem) - positionOfSearchString) < tempColLength) Then
						 formattedResult = "..." + resultItem.Substring(Len(resultItem) - columnLength, columnLength)
					ElseIf(positionOfSearchString <= tempColLength) Then
						 formattedResult = resultItem.Substring(0, columnLength) + "..."
					Else											   
						 ' The match is roughly centred. For columnLength 20 and a match at 30,
						 ' characters 20 to 39 are shown between two "..." markers, 26 characters
						 ' in all.
						 formattedResult = "..." + resultItem.Substring(positionOfSearchString - tempColLength, columnLength) + "..."							  	 
					End If   
				 ElseIf (StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring")) Then
				    
					' The shown text is extended to the next whitespace after the matched text, or
					' to the end of the item, so the matched word ends the display.
					Dim searchStringPattern as Regex = new Regex("\s", RegexOptions.IgnoreCase)
					If(searchStringPattern.IsMatch(resultItem, positionOfSearchString + Len(prefixText))) Then
					    positionOfSearchString = searchStringPattern.Match(resultItem, positionOfSearchString + Len(prefixText)).Index
					Else
					    positionOfSearchString = resultItem.Length
					End If
                    If (positionOfSearchString > Len(resultItem)) Then
					    positionOfSearchString = Len(resultItem)
					End If
					If(positionOfSearchString <= columnLength) Then
						If positionOfSearchString = Len(resultItem) Then
							formattedResult = resultItem.Substring(0, positionOfSearchString)
						Else
							formattedResult = resultItem.Substring(0, positionOfSearchString) + "..."
						End If
					Else 				   
						If positionOfSearchString = Len(resultItem) Then
							formattedResult = "..." +  resultItem.Substring(positionOfSearchString - (columnLength - 3), columnLength -3	)
						Else
							' For columnLength 20 and a word ending at 35 that is not the end of
							' the item, characters 21 to 34 are shown: "..." + 14 + "..." = 20
							' characters.
							formattedResult = "..." +  resultItem.Substring(positionOfSearchString - (columnLength - 6), columnLength -6	) + "..."
						End If				    									
				   End If   
		        End if                            
                              
                'Remove any line breaks if display found text is at the begining of matched string
                Dim searchStringIndex As Integer= formattedResult.IndexOf(prefixText, System.StringComparison.InvariantCultureIgnoreCase)
                Dim lineBreakPattern As Regex = new Regex("(" & vbCrLf & "|" & vbLf & ")",RegexOptions.IgnoreCase)
                Dim emptyIndex As Integer = -1
                If(lineBreakPattern.IsMatch(formattedResult, searchStringIndex)) Then
                     emptyIndex = lineBreakPattern.Match(formattedResult, searchStringIndex).Index
                End If                
                If (emptyIndex > -1) Then     
                     If(formattedResult.EndsWith("...")) Then
                        formattedResult = formattedResult.Substring(0, emptyIndex) + "..."
                     Else
                        formattedResult = formattedResult.Substring(0, emptyIndex)
                     End If
                End If
                                
                'Removing line breaks if display found text is in the middle of matched string	
                Dim lineBreakPatternReverse As Regex = new Regex("(" & vbCrLf & "|" & vbLf & ")",RegexOptions.IgnoreCase OR RegexOptions.RightToLeft)    
                Dim emptyIndexReverse As Integer = -1
                If(lineBreakPatternReverse.IsMatch(formattedResult, searchStringIndex)) Then 
                     emptyIndexReverse = lineBreakPatternReverse.Match(formattedResult, searchStringIndex).Index         
                End If                             
                If(emptyIndexReverse > -1) Then
                     If(formattedResult.StartsWith("...")) Then
                        formattedResult = "..." + formattedResult.Substring(emptyIndexReverse + lineBreakPatternReverse.Match(formattedResult, searchStringIndex).Length)
                     Else
                        formattedResult = formattedResult.Substring(emptyIndexReverse + lineBreakPatternReverse.Match(formattedResult, searchStringIndex).Length)
                     End If
                End If
				
              
                If (formattedResult IsNot Nothing) Then  
                    ' Contains compares strings exactly and case-sensitively, so entries that
                    ' differ only in case are both added.
                    If (Not resultList.Contains(formattedResult))
                        resultList.Add(formattedResult) 
                        suggestionFound = true                    
                    End If                                                                         
                End If    
           End If
           Return suggestionFound
        End Function
	     
		
        
        Protected Overridable Sub GetPageSize()
          
        End Sub
        
          
        ''' <summary>
        ''' Rebuilds the list of rows that are not yet saved. Unless ResetData is set, it copies the
        ''' typed values of every still-visible new row into a fresh record. It then puts
        ''' AddNewRecord blank records ahead of them, and puts all new records ahead of the existing
        ''' ones. Final order: blanks, then carried-over new rows, then database or posted rows.
        ''' </summary>
        Protected Overridable Sub AddNewRecords()
            
            Dim newRecordList As ArrayList = new ArrayList()
            
            ' Loop though all the record controls and if the record control
            ' does not have a unique record id set, then create a record
            ' and add to the list.
            If Not Me.ResetData Then
                Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ContentUnitTableControlRepeater"), System.Web.UI.WebControls.Repeater)
                For Each repItem As System.Web.UI.WebControls.RepeaterItem In rep.Items
                    ' Loop through all rows in the table, set its DataSource and call DataBind().
                    Dim recControl As ContentUnitTableControlRow = CType(repItem.FindControl("ContentUnitTableControlRow"), ContentUnitTableControlRow)
                    
                    ' A new row that was hidden by a deferred delete is dropped here, so it is
                    ' neither kept nor saved.
                    If recControl.Visible AndAlso recControl.IsNewRecord() Then
        
                        Dim rec As ContentUnitRecord = new ContentUnitRecord()
        
                        If MiscUtils.IsValueSelected(recControl.ContentType1)
                           rec.Parse( recControl.ContentType1.SelectedItem.Value, ContentUnitTable.ContentType0)
					    End If
                        If recControl.LineOrder.Text <> ""
                           rec.Parse( recControl.LineOrder.Text, ContentUnitTable.LineOrder)
                        End If
                        If recControl.UnitLabel.Text <> ""
                           rec.Parse( recControl.UnitLabel.Text, ContentUnitTable.UnitLabel)
                        End If
                            newRecordList.Add(rec)
                    End If
                Next
            End If
            
            ' Add any new record to the list.
            Dim index As Integer = 0
            Do While (index < Me.AddNewRecord)
                newRecordList.Insert(0, new ContentUnitRecord())
                index = index + 1
            Loop 
            ' Reset so a second LoadData in the same request does not add the blank rows again.
            Me.AddNewRecord = 0
            
            ' Finally, add any new records to the DataSource.
            If (newRecordList.Count > 0) Then
            
                ' LoadData assigns DataSource on every path before calling this, so the list is
                ' never built from Nothing there.
                Dim finalList As ArrayList = new ArrayList(Me.DataSource)
                finalList.InsertRange(0, newRecordList)
            
                Me.DataSource = DirectCast(finalList.ToArray(GetType(ContentUnitRecord)), ContentUnitRecord())
            End If
            
        End Sub
        
        
        ''' <summary>
        ''' New rows are never recorded because they have no stored ID. Entries are kept as
        ''' "[id1],[id2]"; the brackets make the membership test match whole IDs only, so "[1]" is
        ''' not found inside "[12]".
        ''' </summary>
        Public Sub AddToDeletedRecordIds(rec As ContentUnitTableControlRow)
            If rec.IsNewRecord() Then
                return
            End If
            
            If Not Me.DeletedRecordIds Is Nothing AndAlso Me.DeletedRecordIds.Trim <> "" Then
                Me.DeletedRecordIds &= ","
            End If
            
            Me.DeletedRecordIds &= "[" & rec.RecordUniqueId & "]"
        End Sub
        
        Private Function InDeletedRecordIds(rec As ContentUnitTableControlRow) As Boolean
                   
            If Me.DeletedRecordIds Is Nothing OrElse Me.DeletedRecordIds.Trim() = "" Then
                Return False
            End If
            
            If Me.DeletedRecordIds.IndexOf("[" & rec.RecordUniqueId & "]") >= 0 Then
                Return True
            Else
                Return False
            End If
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
              
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            ' PreRender event is raised just before page is being displayed.
            
            Try
                DbUtils.StartTransaction
                ' The data is reloaded only when there is no error on the page. After an error the
                ' posted values stay on screen. Loading runs inside a database transaction that is
                ' always ended.
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' The page is being refreshed or the data changed. Reload the data from the database.
                    ' Use the new filters, sort orders, and/or group by fields specified.
                    Me.LoadData()
                    Me.DataBind()
                End If
            Catch ex As Exception
                ' Load failures are shown as a script alert; the page still renders.
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            
            Finally
                DbUtils.EndTransaction
            End Try
        End Sub
        
        Protected Overrides Sub SaveControlsToSession()
        
            MyBase.SaveControlsToSession()
            
            If (Not Me.CurrentSortOrder Is Nothing)
               Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
            End If

            Me.SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
            Me.SaveToSession(Me, "Page_Size", Me.PageSize.ToString())
            
            Me.SaveToSession(Me, "DeletedRecordIds", Me.DeletedRecordIds)
            
        End Sub
 
	
		'This is required for search and new ajax database options 
		Protected Sub SaveControlsToSession_Ajax()		    
				System.Web.HttpContext.Current.Session.Item("AppRelatvieVirtualPath") = Me.Page.AppRelativeVirtualPath
		End Sub
		
        Protected Overrides Sub ClearControlsFromSession()
            MyBase.ClearControlsFromSession()
           
            Me.RemoveFromSession(Me, "Order_By")
            Me.RemoveFromSession(Me, "Page_Index")
            Me.RemoveFromSession(Me, "Page_Size")
            
            Me.RemoveFromSession(Me, "DeletedRecordIds")
            
        End Sub
        
        Protected Overrides Sub LoadViewState(savedState As Object)
            MyBase.LoadViewState(savedState)
               
            ' On postback this runs after Init and replaces the session-restored sort. A missing
            ' value gives an empty sort, not the LineOrder default.
            Dim orderByStr As String = CType(ViewState("ContentUnitTableControl_OrderBy"), string)
            
            If orderByStr IsNot Nothing AndAlso orderByStr.Trim <> "" Then
                Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(orderByStr)
            Else
                Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(true, true)
            End If
                      
            Dim pageIndexStr As String =  CType(ViewState("Page_Index"), String)
            If pageIndexStr IsNot Nothing Then
                ' The values are stored as Integers in SaveViewState and converted back through
                ' String here.
                Me.PageIndex = CInt(pageIndexStr)
            End If

            Dim pageSizeStr As String =  CType(ViewState("Page_Size"), String)
            If pageSizeStr IsNot Nothing Then
                Me.PageSize = CInt(pageSizeStr)
            End If
            
            Me.DeletedRecordIds = CType(ViewState("DeletedRecordIds"), String)
            
        End Sub
        
        Protected Overrides Function SaveViewState() As Object
                         
            If (Not Me.CurrentSortOrder Is Nothing)
               Me.ViewState("ContentUnitTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
            End If
            
            Me.ViewState("Page_Index") = Me.PageIndex
            Me.ViewState("Page_Size") = Me.PageSize
            Me.ViewState("DeletedRecordIds") = Me.DeletedRecordIds
            
            Return MyBase.SaveViewState()
        End Function
        
        
        ''' <summary>
        ''' Clicking the same column again reverses its direction. Clicking a different column
        ''' replaces the whole sort with that column ascending.
        ''' </summary>
        Public Overridable Sub ContentTypeLabel1_Click(sender As Object, args As EventArgs)
            ' Sorts by ContentType when clicked.
            ' Get previous sorting state for ContentType.
                        
            Dim sd As OrderByItem = Me.CurrentSortOrder.Find(ContentUnitTable.ContentType0)
            
            If (Not sd Is Nothing)
            	' Previous sorting was found, just reverse it and save it back.
            	sd.Reverse()
            Else
            	' No previous sort order, so add this sort order.
            	Me.CurrentSortOrder.Reset()
	            Me.CurrentSortOrder.Add(ContentUnitTable.ContentType0, OrderByItem.OrderDir.Asc)
	        End If
            ' Set the sort order changed flag so data will be reloaded when the page is re-displayed
        	
			Me.DataChanged = True
            
        End Sub

        ''' <summary>
        ''' Because LineOrder is the default sort, the first click on it switches to descending.
        ''' </summary>
        Public Overridable Sub LineOrderLabel1_Click(sender As Object, args As EventArgs)
            ' Sorts by LineOrder when clicked.
            ' Get previous sorting state for LineOrder.
                        
            Dim sd As OrderByItem = Me.CurrentSortOrder.Find(ContentUnitTable.LineOrder)
            
            If (Not sd Is Nothing)
            	' Previous sorting was found, just reverse it and save it back.
            	sd.Reverse()
            Else
            	' No previous sort order, so add this sort order.
            	Me.CurrentSortOrder.Reset()
	            Me.CurrentSortOrder.Add(ContentUnitTable.LineOrder, OrderByItem.OrderDir.Asc)
	        End If
            ' Set the sort order changed flag so data will be reloaded when the page is re-displayed
        	
			Me.DataChanged = True
            
        End Sub

        Public Overridable Sub UnitLabelLabel_Click(sender As Object, args As EventArgs)
            ' Sorts by UnitLabel when clicked.
            ' Get previous sorting state for UnitLabel.
                        
            Dim sd As OrderByItem = Me.CurrentSortOrder.Find(ContentUnitTable.UnitLabel)
            
            If (Not sd Is Nothing)
            	' Previous sorting was found, just reverse it and save it back.
            	sd.Reverse()
            Else
            	' No previous sort order, so add this sort order.
            	Me.CurrentSortOrder.Reset()
	            Me.CurrentSortOrder.Add(ContentUnitTable.UnitLabel, OrderByItem.OrderDir.Asc)
	        End If
            ' Set the sort order changed flag so data will be reloaded when the page is re-displayed
        	
			Me.DataChanged = True
            
        End Sub

        ''' <summary>
        ''' Requests one blank row. DataChanged makes PreRender reload and insert it at the top. On
        ''' failure, ErrorOnPage suppresses that reload.
        ''' </summary>
        Public Overridable Sub ContentUnitAddButton_Click(sender As Object, args As ImageClickEventArgs) 
            
            Try            
                BaseClasses.Utils.DbUtils.StartTransaction                
                Me.AddNewRecord = 1
                Me.DataChanged = True                
                Me.Page.CommitTransaction(sender)
                
           Catch ex As Exception
                Me.Page.RollBackTransaction(sender)
                Me.Page.ErrorOnPage = True
    
                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
           Finally
                BaseClasses.Utils.DbUtils.EndTransaction
           End Try
 
        End Sub

    
        Public Property PageSize() As Integer
            Get
                Return _PageSize
            End Get
            Set(ByVal value As Integer)
                _PageSize = value
            End Set
        End Property
        Private _PageSize As Integer
    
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
                ' VB "/" divides as floating point, so 2001 records at size 1000 give 3 pages.
                ' With PageSize 0, TotalPages keeps its previous value.
                If (Me.PageSize > 0) Then
                    Me.TotalPages = CType(Math.Ceiling(value / Me.PageSize), Integer)
                End If

                _TotalRecords = value
            End Set
        End Property
        Private _TotalRecords As Integer
    
        Public Property TotalPages() As Integer
            Get
                Return _TotalPages
            End Get
            Set(ByVal value As Integer)
                _TotalPages = value
            End Set
        End Property
        Private _TotalPages As Integer
    
        Public Property DisplayLastPage() As Boolean
            Get
                Return _DisplayLastPage
            End Get
            Set(ByVal value As Boolean)
                _DisplayLastPage = value
            End Set
        End Property
        Private _DisplayLastPage As Boolean
    
        Public Property DataChanged() As Boolean
            Get
                Return _DataChanged
            End Get
            Set(ByVal value As Boolean)
                _DataChanged = value
            End Set
        End Property
        Private _DataChanged As Boolean = false
    
        Public Property ResetData() As Boolean
            Get
                Return _ResetData
            End Get
            Set(ByVal value As Boolean)
                _ResetData = value
            End Set
        End Property
        Private _ResetData As Boolean = false
    
        Public Property AddNewRecord() As Integer
            Get
                Return _AddNewRecord
            End Get
            Set(ByVal value As Integer)
                _AddNewRecord = value
            End Set
        End Property
        Private _AddNewRecord As Integer = 0

        Public Property CurrentSortOrder() As BaseClasses.Data.OrderBy
            Get
                Return _CurrentSortOrder
            End Get
            Set(ByVal value As BaseClasses.Data.OrderBy)
                _CurrentSortOrder = value
            End Set
        End Property
        Private _CurrentSortOrder As BaseClasses.Data.OrderBy = Nothing
    
        Public Property DataSource() As CMSPro.Business.ContentUnitRecord()
            Get
                Return _DataSource
            End Get
            Set(ByVal value As CMSPro.Business.ContentUnitRecord())
                _DataSource = value
            End Set
        End Property
        Private _DataSource() As CMSPro.Business.ContentUnitRecord = Nothing
    
        Public ReadOnly Property ContentTypeLabel1() As System.Web.UI.WebControls.LinkButton 
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentTypeLabel1"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property
        Public ReadOnly Property ContentUnitAddButton() As System.Web.UI.WebControls.ImageButton 
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitAddButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
        Public ReadOnly Property ContentUnitTitle() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitTitle"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        Public ReadOnly Property ContentUnitTotalItems() As System.Web.UI.WebControls.Label 
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitTotalItems"), System.Web.UI.WebControls.Label)
            End Get
        End Property
        Public ReadOnly Property LineOrderLabel1() As System.Web.UI.WebControls.LinkButton 
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "LineOrderLabel1"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property
        Public ReadOnly Property UnitLabelLabel() As System.Web.UI.WebControls.LinkButton 
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UnitLabelLabel"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property

        #Region "Helper Properties"
        
        Public Overrides Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
        ' This is used to build URLs to link to other pages based on the current
        ' record in this page.
        ' Replace ContainerName.ControlName.PropertyName with property value
        ' of a control whose ID is ControlName which is in a container
        ' whose ID is ContainerName, ie. ControlName is an ID of a control
        ' in a DataForm, SubPanel, or GridRow (not a ID of the ContainerName
        ' container). Replace ControlName.PropertyName with property value
        ' of a control whose ID is ControlName. Finally, replace PropertyName
        ' with the property value of a control. Since "." is not a valid URL
        ' character, ContainerName.ControlName and ControlName.PropertyName
        ' are not ambiguous. Although the "." might conflict with a file
        ' extenssion "." followed by any three characters, we don't support
        ' using property values as file extensions.
            
            Dim needToProcess As Boolean = AreAnyUrlParametersForMe(url, arg)
            if (needToProcess = True) Then
              
              Dim recCtl As ContentUnitTableControlRow = Me.GetSelectedRecordControl()
                
              If recCtl Is Nothing AndAlso url.IndexOf("{") >= 0
                  ' Localization.
                  Throw new Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
              End If
              Dim rec As ContentUnitRecord = Nothing
              If Not recCtl Is Nothing
                  rec = recCtl.GetRecord()
              End If

              Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
            End If
            Return url
            
        End Function
        
        Public Function GetSelectedRecordControl() As ContentUnitTableControlRow
    
            ' Always Nothing here, so a URL containing "{" that needs this control always raises
            ' NoRecSelected.
            Return Nothing
                
        End Function

        Public Function GetSelectedRecordControls() As ContentUnitTableControlRow()
    
            Dim selectedList As ArrayList = New ArrayList()
    
            ' The list is always empty here, so DeleteSelectedRecords always raises NoRecSelected.
            Return CType(selectedList.ToArray(GetType(ContentUnitTableControlRow)), ContentUnitTableControlRow())
                
        End Function

        Public Overridable Sub DeleteSelectedRecords(deferDeletion As Boolean)
                        
            Dim recList() As ContentUnitTableControlRow = Me.GetSelectedRecordControls()
            If recList.Length = 0 Then
                ' Localization.
                Throw new Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If
            
            Dim recCtl As ContentUnitTableControlRow
            For Each recCtl In  recList

                ' A deferred delete only records the ID and hides the row; SaveData deletes it
                ' later. An immediate delete removes it now and forces a reload.
                If deferDeletion Then
                    If Not recCtl.IsNewRecord
                        
                        Me.AddToDeletedRecordIds(recCtl)
                        
                    End If
                    recCtl.Visible = false
                    
                Else
                    
                    recCtl.Delete()
                    
                    ' Setting the DataChanged to True results in the page being refreshed with
                    ' the most recent data from the database. This happens in PreRender event
                    ' based on the current sort, search and filter criteria.
                    Me.DataChanged = True
                    Me.ResetData = True
                    
                End If
            Next
           
        End Sub

        Public Function GetRecordControls() As ContentUnitTableControlRow()
    
            Dim recList As ArrayList = New ArrayList()
           
                ' Returns every row in repeater order, including hidden and new rows.
                Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ContentUnitTableControlRepeater"), System.Web.UI.WebControls.Repeater)
                For Each repItem As System.Web.UI.WebControls.RepeaterItem In rep.Items
                
                    Dim recControl As ContentUnitTableControlRow = CType(repItem.FindControl("ContentUnitTableControlRow"), ContentUnitTableControlRow)
                    recList.Add(recControl)
                        
                Next
               
            Return CType(recList.ToArray(GetType(ContentUnitTableControlRow)), ContentUnitTableControlRow())
                
        End Function
        
        ''' <summary>
        ''' Throws InvalidCastException if the control is hosted on a page that does not derive from
        ''' BaseApplicationPage.
        ''' </summary>
        Public Shadows ReadOnly Property Page() As BaseApplicationPage
            Get
                Return CType(MyBase.Page, BaseApplicationPage)
            End Get
        End Property
        #End Region

   
    End Class

#End Region

    
End Namespace
