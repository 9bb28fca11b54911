Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports CMSPro.Business


Namespace UI.Controls.ShowContentSectionsTablePage

#Region "Section 1: This Namespace contains the Base User Interface Code for the Showing table data. This code includes paging, sorting and searching."
	
		#Region "BaseContentSectionsTableControl Class"
	
  

Public Class BaseContentSectionsTableControl
        Inherits BaseApplicationTableControl

        ''' <summary>
        ''' Order matters here. Handlers are wired first, then saved search, sort and paging are
        ''' restored, then the session copies are cleared so they apply once. On postback,
        ''' LoadViewState runs after this and replaces these values.
        ''' </summary>
        Protected Overridable Sub Control_Init(ByVal sender as System.Object, ByVal e as System.EventArgs) Handles MyBase.Init

      	' Setup the filter and search events.
        AddHandler ContentSectionsPagination.FirstPage.Click, AddressOf ContentSectionsPagination_FirstPage_Click
        AddHandler ContentSectionsPagination.LastPage.Click, AddressOf ContentSectionsPagination_LastPage_Click
        AddHandler ContentSectionsPagination.NextPage.Click, AddressOf ContentSectionsPagination_NextPage_Click
        AddHandler ContentSectionsPagination.PageSizeButton.Click, AddressOf ContentSectionsPagination_PageSizeButton_Click
        AddHandler ContentSectionsPagination.PreviousPage.Click, AddressOf ContentSectionsPagination_PreviousPage_Click
        AddHandler ContentOwnerLabel1.Click, AddressOf ContentOwnerLabel1_Click
        AddHandler SectionNameLabel.Click, AddressOf SectionNameLabel_Click
        AddHandler ContentSectionsNewButton.Click, AddressOf ContentSectionsNewButton_Click
        AddHandler ContentSectionsSearchButton.Button.Click, AddressOf ContentSectionsSearchButton_Click

      	' Only on the first request; on postback the posted text box value is kept.
      	If Not Me.Page.IsPostBack And Me.InSession(Me.ContentSectionsSearchArea) Then
      	    Me.ContentSectionsSearchArea.Text = Me.GetFromSession(Me.ContentSectionsSearchArea)
      	End If
  

      	If Me.InSession(Me, "Order_By") Then
      	    Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(Me.GetFromSession(Me, "Order_By", Nothing))
      	Else
      	    Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(True, True)
      	End If
          ' Defaults are page size 10 and page 0. CInt throws if the session holds non-numeric
          ' text.
          Me.PageSize = CInt(Me.GetFromSession(Me, "Page_Size", "10"))
          Me.PageIndex = CInt(Me.GetFromSession(Me, "Page_Index", "0"))
      
			Me.ClearControlsFromSession()
        End Sub
        
        Protected Overridable Sub Control_Load(ByVal sender as System.Object, ByVal e as System.EventArgs) Handles MyBase.Load
			
			' Stores the search text under an "_Ajax" key, separate from the key Control_Init
			' reads, and the page path for the suggestion service.
			Me.SaveControlsToSession_Ajax()
            


			Me.Page.Authorize(Me.ContentSectionsNewButton, "1;2" )
        
			End Sub

		Public Overridable Sub LoadData()
			' Read data from database. Returns an array of records that can be assigned
			' to the DataSource table control property.
			Try
			
			' The WHERE clause will be empty when displaying all records in table.
			Dim wc As BaseClasses.Data.WhereClause = Me.CreateWhereClause()
			' A clause with RunQuery False skips the database entirely. Pending blank rows are
			' still added.
			If wc IsNot Nothing AndAlso Not wc.RunQuery Then
				' Initialize an empty array of records
				Dim alist As New ArrayList(0)
				Me.DataSource = CType(alist.ToArray(GetType(ContentSectionsRecord)), ContentSectionsRecord())
				' Add records to the list if needed.
				Me.AddNewRecords()
				Return
			End If

			' GetPageSize must run before TotalRecords is set, because that setter derives
			' TotalPages from PageSize.
			Dim sortOrder As BaseClasses.Data.OrderBy = Me.CreateOrderBy()

			' Get the pagesize from the pagesize control.
			Me.GetPageSize()

			' Get the total number of records to be displayed.
			Me.TotalRecords = ContentSectionsTable.GetRecordCount(wc)

			' Make sure PageIndex (current page) is within bounds.
			If Me.TotalPages <= 0 OrElse Me.PageIndex < 0 Then
				' Clamps the page index. With 23 records and page size 10, TotalPages is 3, so
				' index 5, or the DisplayLastPage flag, gives index 2. With no pages it gives 0.
				Me.PageIndex = 0
			ElseIf Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages Then
				Me.PageIndex = Me.TotalPages - 1
			End If

			' With zero records the table is empty, but AddNewRecords below can still add blank
			' rows.
			If Me.TotalRecords <= 0 Then
				' No records available.
				Dim emptyList As New ArrayList(0)
				Me.DataSource = CType(emptyList.ToArray(GetType(ContentSectionsRecord)), ContentSectionsRecord())
			ElseIf Me.AddNewRecord > 0 Then
				' Get the records from the posted data
				Dim postdata As New ArrayList()
				' While blank rows are being added, the existing rows are rebuilt from posted
				' input instead of the database, so unsaved edits survive.
				Dim rc As ContentSectionsTableControlRow
				For Each rc In Me.GetRecordControls()
					' New rows are skipped here because AddNewRecords rebuilds them from their
					' controls; including them would duplicate them.
					If Not rc.IsNewRecord Then
						rc.DataSource = rc.GetRecord()
						rc.GetUIData()
						postdata.Add(rc.DataSource)
					End If
				Next
				Me.DataSource = CType(postdata.ToArray(GetType(ContentSectionsRecord)), ContentSectionsRecord())
			Else
				' Get the records from the database
				Me.DataSource = ContentSectionsTable.GetRecords(wc, sortOrder, Me.PageIndex, Me.PageSize)
			End If

			' Add any new rows desired by the user.
			Me.AddNewRecords()
        
        		  Catch ex As Exception
            		Throw ex
        		End Try	
		End Sub
		
		Public Overrides Sub DataBind()
			' The DataBind method binds the user interface controls to the values from the database record
			' for each row in this control.  To do this, it calls the DataBind for each of the individual
			' rows.  
			' It also displays the values for the currently selected record in the pagination buttons at the
			' top of the control using the CurrentRecord* labels (e.g. 1 of 14)			
			
			MyBase.DataBind()

			' Make sure that the DataSource is initialized.
			If Me.DataSource Is Nothing Then
				Return
			End If

			' Loads all referenced ContentOwner records in one step before the rows bind, instead
			' of one lookup per row.
			Me.PreFetchForeignKeyValues()
			
			
			' Setup the pagination controls.
			Me.BindPaginationControls()
			
			' Bind the repeater with the list of records to expand the UI.
			Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ContentSectionsTableControlRepeater"), System.Web.UI.WebControls.Repeater)
			rep.DataSource = Me.DataSource
			rep.DataBind()
      	
			' Loop through all rows in the table, set its DataSource and call DataBind().
        Dim rowIndex As Integer = 0
        For Each repItem As RepeaterItem In rep.Items
        	Dim recControl As ContentSectionsTableControlRow = repItem.FindControl("ContentSectionsTableControlRow")
				
          ' Row i binds to DataSource(i); this relies on the repeater having just been bound to
          ' the same array.
          recControl.DataSource = Me.DataSource(rowIndex)
          recControl.DataBind()
          ' Rows pending deletion stay in the repeater but are hidden until SaveData deletes them.
          recControl.Visible = Not Me.InDeletedRecordIds(recControl)
          rowIndex += 1
      	Next
		
			
		End Sub
		
		Public Sub PreFetchForeignKeyValues()
			If Me.DataSource Is Nothing Then
				Return
			End If

			' Prefetch the Foreign key values of: ContentOwner to improve performance by 
			' reducing the number of database access.
			Me.Page.PregetDfkaRecords(ContentSectionsTable.ContentOwner, Me.DataSource)
			
		End Sub
		
        Protected Overridable Sub BindPaginationControls()
			' Setup the pagination controls.

			' Bind the buttons for ContentSectionsTableControlPagination.
			
			Me.ContentSectionsPagination.FirstPage.Enabled = Not (Me.PageIndex = 0)
			' With TotalPages 0 and PageIndex 0, this test would enable Last and Next, so the
			' checks below turn them off.
			Me.ContentSectionsPagination.LastPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
			If Me.TotalPages = 0 Then
				Me.ContentSectionsPagination.LastPage.Enabled = False
			End If
			Me.ContentSectionsPagination.NextPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
			If Me.TotalPages = 0 Then
				Me.ContentSectionsPagination.NextPage.Enabled = False
			End If
        
			Me.ContentSectionsPagination.PreviousPage.Enabled = Not (Me.PageIndex = 0)
		  

			' Bind the pagination labels.
			
			If Me.TotalPages > 0 Then
				' The displayed page number is 1-based, and "0" when there are no pages.
				Me.ContentSectionsPagination.CurrentPage.Text = (Me.PageIndex + 1).ToString()
			Else
				Me.ContentSectionsPagination.CurrentPage.Text = "0"
			End If
			Me.ContentSectionsPagination.PageSize.Text = Me.PageSize.ToString()
			Me.ContentSectionsTotalItems.Text = Me.TotalRecords.ToString()
			Me.ContentSectionsPagination.TotalItems.Text = Me.TotalRecords.ToString()
			Me.ContentSectionsPagination.TotalPages.Text = Me.TotalPages.ToString()
        End Sub
        
		Public Overridable Sub SaveData()
			' Save the data from this table.
     		
			' Save the data for each row of this table.
  
			Dim recCtl As ContentSectionsTableControlRow
			For Each recCtl In Me.GetRecordControls()
			
 		  ' Pending deletes run per row. Hidden rows that are not pending deletion are not saved.
 		  If Me.InDeletedRecordIds(recCtl) Then
		    		' Delete any pending deletes.
		    		recCtl.Delete()
 		  Else
		            If recCtl.Visible Then
		              ' Save any changes made to this rec.
		              recCtl.SaveData()
		            End If
		  End If
			
			Next
		    
				' Set mbDataChanged to True so that data will be refreshed.
			Me.DataChanged = True
			
				' Reset the grid by selecting the Default view. 
				' This is done to clear Search Results, Sort Order, Pagination values, etc.

			Me.ResetData = True
 
		
		End Sub

		Public Overridable Function CreateOrderBy() As BaseClasses.Data.OrderBy
			' The current sort order may be changed by the column heading click handlers.
			Return Me.CurrentSortOrder
		End Function

		Public Overridable Function CreateWhereClause() As BaseClasses.Data.WhereClause
	
			' Clears the table-wide InnerFilter on the shared instance before composing, so no
			' earlier filter leaks into this query.
			ContentSectionsTable.Instance.InnerFilter = Nothing
			Dim wc As BaseClasses.Data.WhereClause = New BaseClasses.Data.WhereClause()
		    	
		    		    ' Compose the WHERE clause consiting of:
		    		    ' 1. Static clause defined at design time.
		    ' 2. User selected search criteria.
		    		    ' 3. User selected filter criteria.
        		    		      		    		      		      		      		      		      		      		      		      		      		      		      		      		      		
			Dim whereClause1 as WhereClause = Me.CreateQueryClause()
      If Not IsNothing(whereClause1) Then
        wc.iAND(whereClause1)
      End If
 	    	      
      	

			If MiscUtils.IsValueSelected(Me.ContentSectionsSearchArea) Then
        
						' Strips the "..." markers that FormatSuggestions adds, so a picked
						' suggestion searches on its own text. For example, "...Annual Rep..."
						' becomes "Annual Rep". The stripped text is written back into the box.
						If Me.ContentSectionsSearchArea.Text.StartsWith("...") Then
       					Me.ContentSectionsSearchArea.Text = Me.ContentSectionsSearchArea.Text.Substring(3, Me.ContentSectionsSearchArea.Text.Length - 3)
        				End If
        				If Me.ContentSectionsSearchArea.Text.EndsWith("...") Then
            				Me.ContentSectionsSearchArea.Text = Me.ContentSectionsSearchArea.Text.Substring(0, Me.ContentSectionsSearchArea.Text.Length - 3)
        				End If
        				' Checked again because stripping can leave nothing, for example when the
        				' box held only "...".
        				If MiscUtils.IsValueSelected(Me.ContentSectionsSearchArea) Then
        			Dim search_Text as String = MiscUtils.GetSelectedValue(Me.ContentSectionsSearchArea, Me.GetFromSession(Me.ContentSectionsSearchArea))
        			Dim SearchClause1 As BaseClasses.Data.WhereClause = new WhereClause()
							
		   	        ' The search matches only SectionName, as a CONTAINS comparison.
		   	        SearchClause1.iOR(ContentSectionsTable.SectionName, BaseFilter.ComparisonOperator.CONTAINS, search_Text, _
		        			true, False)   
      	    			   	        
					wc.iAND(SearchClause1)
				End If 
		   
				
      End If
            
            Return wc
        End Function

        ''' <summary>
        ''' Overload used for type-ahead suggestions. Unlike the other overload, it never writes
        ''' back to the search box and it trims the text.
        ''' </summary>
        Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl as String, ByVal AutoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String) As BaseClasses.Data.WhereClause
	
		    ContentSectionsTable.Instance.InnerFilter = Nothing
		    Dim wc As BaseClasses.Data.WhereClause = New BaseClasses.Data.WhereClause()
        
        			' This session key spelling must match the one written in
        			' SaveControlsToSession_Ajax.
        			Dim AppRelativeVirtualPathString As String = HttpContext.Current.session("AppRelatvieVirtualPath")
        
		    
      	Dim whereClause1 as WhereClause = Me.CreateQueryClause()
	    	      If Not IsNothing(whereClause1) Then
        wc.iAND(whereClause1)
				      End If
	    	      
      	

			' Search text is applied only when the request names ContentSectionsSearchArea as its
			' source.
			If MiscUtils.IsValueSelected(searchText) and fromSearchControl = "ContentSectionsSearchArea" Then
				Dim search_Texts As String = searchText
				       
        			If searchText.StartsWith("...") Then
       				search_Texts = searchText.Substring(3, searchText.Length - 3)
        				End If
        				If search_Texts.EndsWith("...") Then
            				search_Texts = search_Texts.Substring(0, search_Texts.Length - 3)
        				End If
        search_Texts = search_Texts.Trim()
	   				If MiscUtils.IsValueSelected(search_Texts) Then
        			Dim searchClause1 As BaseClasses.Data.WhereClause = new WhereClause()
							' Words-starting mode accepts a value that starts with the text, or
							' contains it right after AutoTypeAheadWordSeparators.
							If StringUtils.InvariantLCase(AutoTypeAheadSearch).Equals("wordsstartingwithsearchstring") Then
					      searchClause1.iOR(ContentSectionsTable.SectionName, BaseFilter.ComparisonOperator.STARTS_WITH, search_Texts, True, False)
					      	    searchClause1.iOR(ContentSectionsTable.SectionName, BaseFilter.ComparisonOperator.CONTAINS, AutoTypeAheadWordSeparators & search_Texts, True, False)
					      	 Else ' Words containing 'SearchString'
					      	 	searchClause1.iOR(ContentSectionsTable.SectionName, BaseFilter.ComparisonOperator.CONTAINS, search_Texts, True, False)
					      	 End If	
	    	   
						wc.iAND(searchClause1)
					End If 
      	End If
            

		    Return wc
        End Function
        
        Protected Overridable Function CreateQueryClause() As WhereClause
			' No fixed clause by default. An override returning a clause has it ANDed into both
			' CreateWhereClause overloads.
			Return Nothing
        End Function

        ''' <summary>
        ''' Scans at most 5 pages of 100 records (500 rows) and stops early once count suggestions
        ''' exist or a page comes back short.
        ''' </summary>
        Public Overridable Function GetAutoCompletionList_ContentSectionsSearchArea(ByVal prefixText As String, ByVal count As Integer) As String()

       		Dim resultArrayList As ArrayList = new ArrayList
	        Dim counter As Integer = 0
            Dim wc As BaseClasses.Data.WhereClause
            Dim resultValueList As ArrayList = new ArrayList()
			' FormatSuggestions lets you modify the display the autocompletion list extenders.			
				' It takes as arguments the search text as typed in by the user(prefixText), the	
			    ' current string that would be displayed in the suggestion list; 
			    ' the maximum length of the suggestion string (default = 20 characters),
				' how to display the found text (beginning, end or middle of string), and
				' if the auto-complete extenders are applied to the selected search field, 
				' then how does it match the string (words starting with search text or search text
				' embedded in a word? Also included is the Separator characters to parce words.
				' Its syntax is FormatSuggestions(search_text(i.e. prefixText), current_string,
				' length of string (chars), Where in the string you want the currentString to be shown,
				' AutoTypeAheadSearch (i.e. yes/no), AutoTypeAheadSearch (i.e. strings starting with,
				' or words starting with w/ separators list, resultArrayList.
				' The length of the string, where found text is shown, 
				' A true/false is returned to add the string to the resultArrayList
			' AutoTypeAheadSearch parameter can be WordsStartingWithSearchString, ContainingSearchString
			' AutoTypeAheadDisplayFoundText can be AtBeginningOfMatchedString/InMiddleOfMatchedString/
			' AtEndOfMatchedString
			' AutoTypeAheadWordSepartors can be of the format "[^a-zA-Z0-9]"
  			
        		wc = Me.CreateWhereClause(prefixText, "ContentSectionsSearchArea", "WordsStartingWithSearchString", "[^a-zA-Z0-9]")
    		While ((resultArrayList.Count < count) AndAlso (counter < 5))
				 Dim db_records As ContentSectionsRecord()
				' No sort order is given, so which 500 rows are scanned depends on the database's
				' default order.
				db_records = ContentSectionsTable.GetRecords(wc, Nothing, counter, 100)
         	         	Dim record As ContentSectionsRecord = Nothing
    				Dim resultItem As String = ""
				For Each record in db_records
					If resultArrayList.Count >= count Then
						Exit For
					End If
					resultItem = record.Format(ContentSectionsTable.SectionName)
					' This case-insensitive contains check runs before the costlier regex
					' formatting.
					If StringUtils.InvariantUCase(resultItem).Contains(StringUtils.InvariantUCase(prefixText)) Then
						' Do not add  duplicates to the resultArrayList 
						Dim isFound As Boolean = FormatSuggestions(prefixText, resultItem, 50, "AtBeginningOfMatchedString", "WordsStartingWithSearchString", "[^a-zA-Z0-9]", resultArrayList)
						If isFound Then
						End If
					End If
				Next
				If db_records.Length < 100 Then
					' No further records available to search and suggest from. 
					Exit While
				End If
				counter = counter + 1
			End While
			' Sort the result list 
			resultArrayList.Sort
			' With no matches, Count - 1 is -1, which declares an empty array rather than failing.
			Dim resultArray(resultArrayList.Count - 1) As String
			Array.Copy(resultArrayList.ToArray(), resultArray, resultArrayList.Count)
			return resultArray
		End Function

		Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength as Integer, _
                         ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean
			' resultItem  is the resulting string that is to be manipulated.
			' columnLength is the length of the string to be formatted.
			' AutoTypeAheadDisplayFoundText can be AtBeginningOfMatchedString/InMiddleOfMatchedString/
			' AtEndOfMatchedString
			' AutoTypeAheadSearch parameter can be WordsStartingWithSearchString, ContainingSearchString
			' AutoTypeAheadWordSepartors is the list of valid Separator characters to parse the word. 
      Dim matchedAt As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
			Dim resultValue As String = ""
			Dim returnCheck As Boolean = False
			Dim wordsStartsWithSearchStringFound as Boolean = False
			
			If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And matchedAt <> 0 Then
				' Search should be limited to finding suggestion words that start 
				' with searchString only in the beginning of the word or a regular expression match.
				' Exclude words containing the searchString in the middle of the word. 	
				Dim regex As Regex = new Regex(AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
				If regex.IsMatch(resultItem) Then                    
					matchedAt = regex.Match(resultItem).Index
					wordsStartsWithSearchStringFound = True
				End If
				' If the searchstring is the first word in the string then matchedAt is > 0
				If resultItem(matchedAt).ToString() <> " " Then
					Dim regEx2 As Regex = new Regex("\S*" & AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
					If regEx2.IsMatch(resultItem) Then
						matchedAt = regEx2.Match(resultItem).Index
						wordsStartsWithSearchStringFound = True
					End If
				End If
					                
				                
			End If
			' The column with the StartString is picked for this row 
			If (matchedAt = 0 Or wordsStartsWithSearchStringFound Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring")) Then
				' Only AtBeginningOfMatchedString is passed by the caller shown here.
				If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
					Dim regEx3 As Regex = new Regex("\S*" + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
					If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
	                 If regEx3.IsMatch(resultItem) Then
	                 	matchedAt = regEx3.Match(resultItem).Index
	                 	wordsStartsWithSearchStringFound = True
	                 End If
	                    	               
	                End If
	                ' With columnLength 50, a tail that fits is returned whole after "...". A
	                ' value matched at 0 becomes 47 characters plus "...". A value matched later
	                ' becomes "..." plus 44 characters plus "...", which is 50 in both cases.
	                If Len(resultItem) - matchedAt <= columnLength Then
	                	If matchedAt = 0 Then
	                		resultValue = resultItem
	                	Else 
	                		resultValue =  "..." & resultItem.Substring(matchedAt, Len(resultItem) - matchedAt)
	                	End If
	                	
	                Else
	                	If matchedAt = 0 Then
	                    	resultValue =  resultItem.Substring(matchedAt, columnLength - 3) & "..."
	                    Else
	                    	resultValue =  "..." & resultItem.Substring(matchedAt, columnLength - 6) & "..."
	                    End If
	                End If
				ElseIf (StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring")) Then
					Dim midPos As Integer = columnLength / 2
					If Len(resultItem) <= columnLength Then
	                    	resultValue = resultItem
	                ElseIf  matchedAt + Len(prefixText) = columnLength Then
	                	resultValue = resultItem.Substring(0, columnLength) & "..."
	                ElseIf Len(resultItem) - matchedAT < midPos Then
	                	resultValue = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
	                ElseIf matchedAt <= midPos Then
	                	resultValue = resultItem.Substring(0, columnLength) & "..."
	            	Else
	                	resultValue = "..." & resultItem.Substring(matchedAt - midPos, columnLength) & "..."
	                End If		
	            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
					' Extends the cut point to the first whitespace after the match, or to the end
					' of the value.
					Dim regEx4 As Regex = new Regex("\s", RegexOptions.IgnoreCase)
	            	If regEx4.IsMatch(resultItem, matchedAt + Len(prefixText)) Then
	            		matchedAt = regEx4.Match(resultItem, matchedAt + Len(prefixText)).Index
	            	Else
						matchedAt = resultItem.Length
					End If
	                If matchedAt > Len(resultItem) Then
	                	matchedAt = Len(resultItem)
	                End If
	                If matchedAt <= columnLength Then
	                    If matchedAt = Len(resultItem) Then
	                    	resultValue = resultItem.Substring(0, matchedAt)
	                    Else
	                    	resultValue =  resultItem.Substring(0, matchedAt) & "..."
	                    End If
	                
	                Else
	                    If matchedAt = Len(resultItem) Then
	                    	' Keeps the last 47 characters before the cut point, or 44 when "..."
	                    	' is added at both ends, so the result stays within columnLength.
	                    	resultValue =  "..." & resultItem.Substring(matchedAt - (columnLength - 3), columnLength - 3)
	                    Else 
	                    	resultValue =  "..." & resultItem.Substring(matchedAt - (columnLength - 6), columnLength - 6) & "..."
	                    End If
	                End If
	            End If
	            ' Cuts at the first line break after the match and drops everything up to the last
	            ' line break before it, keeping any "..." markers, so a multi-line value shows as
	            ' one line.
	            Dim matchedTextAt As Integer = resultValue.IndexOf(prefixText, System.StringComparison.InvariantCultureIgnoreCase)
	           	Dim newLineStringForward As New Regex("(" & vbCrLf & "|" & vbLf & ")", RegexOptions.IgnoreCase)
	           	Dim newLineStrngForwardIndex As Integer = -1
	           	If newLineStringForward.IsMatch(resultValue, matchedTextAt) Then
	           		newLineStrngForwardIndex = newLineStringForward.Match(resultValue, matchedTextAt).Index
	           	End If
	           	If newLineStrngForwardIndex > -1 Then
	           		If resultValue.EndsWith("...") Then
	           			resultValue = resultValue.Substring(0, newLineStrngForwardIndex) & "..."
	           		Else
	           			resultValue = resultValue.Substring(0, newLineStrngForwardIndex)
					End If
	           			
	           	End If
	        	Dim newLineStringBackward As New Regex("(" & vbCrLf & "|" & vbLf & ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
	            Dim newLineStrngBackwardIndex As Integer = -1
	            If newLineStringBackward.IsMatch(resultValue, matchedTextAt) Then
	            	newLineStrngBackwardIndex = newLineStringBackward.Match(resultValue,matchedTextAt).Index
	            End If
	            If newLineStrngBackwardIndex > -1 Then
	            	If resultValue.StartsWith("...") Then
	            		resultValue = "..." & resultValue.Substring(newLineStrngBackwardIndex + newLineStringBackward.Match(resultValue,matchedTextAt).Length)
	            	Else
	            		resultValue = resultValue.Substring(newLineStrngBackwardIndex + newLineStringBackward.Match(resultValue,matchedTextAt).Length)
	            	End If
	            End If
	           
					' Duplicates are skipped. True is returned only when a new suggestion was
					' added.
					If resultValue IsNot Nothing AndAlso Not resultList.Contains(resultValue) Then
						resultList.Add(resultValue)
	            		returnCheck = True
	        		End If
	        End If
	        Return returnCheck
        End Function

        Protected Overridable Sub GetPageSize()
            
        if ContentSectionsPagination.PageSize.Text.Trim() <> "" then
            Try    
                 
            Catch ex As Exception    
            End Try
        end if
        
        End Sub

			''' <summary>
			''' Final row order: requested blank rows, then unsaved new rows rebuilt from their
			''' controls, then the loaded records.
			''' </summary>
			Protected Overridable Sub AddNewRecords()

				Dim newIndex As Integer = 0
				Dim newRecordList As ArrayList = new ArrayList()
				' Loop though all the record controls and if the record control
				' does not have a unique record id set, then create a record
				' and add to the list.
				If Not Me.ResetData Then
				Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ContentSectionsTableControlRepeater"), System.Web.UI.WebControls.Repeater)
				Dim repItem As RepeaterItem
				For Each repItem In rep.Items
					Dim recControl As ContentSectionsTableControlRow = repItem.FindControl("ContentSectionsTableControlRow")
  
          ' Hidden new rows, such as those removed by deferred deletion, are not carried over.
          If recControl.Visible AndAlso recControl.IsNewRecord() Then

            Dim rec As ContentSectionsRecord = new ContentSectionsRecord()
            ' Handle Foreign Key
            If recControl.ContentOwner.Text <> "" Then
              rec.Parse(recControl.ContentOwner.Text, ContentSectionsTable.ContentOwner)
            End If
            If recControl.SectionName.Text <> "" Then
              rec.Parse(recControl.SectionName.Text, ContentSectionsTable.SectionName)
            End If
           newRecordList.Add(rec)
          End If
        Next
				End If


			' Add any new record to the list.
			For newIndex = 1 To Me.AddNewRecord
				' Each blank record is inserted at the front, so blank rows appear above
				' everything else.
				newRecordList.Insert(0, new ContentSectionsRecord())
        	Next
        	' Reset so the same blank rows are not added again on the next load.
        	Me.AddNewRecord = 0

					' Finally, add any new records to the DataSource.
            If newRecordList.Count > 0 Then
              ' DataSource must not be Nothing here; LoadData always assigns it before calling.
              Dim finalList As ArrayList = new ArrayList(Me.DataSource)
              finalList.InsertRange(0, newRecordList)

              Me.DataSource = CType(finalList.ToArray(GetType(ContentSectionsRecord)), ContentSectionsRecord())
            End If

		End Sub
		
	''' <summary>
	''' New records have no stored id and nothing to delete, so they are not tracked.
	''' </summary>
	Public Sub AddToDeletedRecordIds(ByVal rec As ContentSectionsTableControlRow)
			If rec.IsNewRecord() Then
			    Return
			End If

			If Not Me.DeletedRecordIds Is Nothing AndAlso Me.DeletedRecordIds.Trim <> "" Then
				Me.DeletedRecordIds &= ","
			End If

			' Ids are kept as "[a],[b]". The brackets make the lookup match whole ids only, so
			' "[1]" is not found inside "[12]".
			Me.DeletedRecordIds &= "[" & rec.RecordUniqueId & "]"
        End Sub

        Private Function InDeletedRecordIds(ByVal rec As ContentSectionsTableControlRow) As Boolean
            If Me.DeletedRecordIds Is Nothing OrElse Me.DeletedRecordIds.Trim = "" Then
                Return False
            End If

			Return Me.DeletedRecordIds.IndexOf("[" & rec.RecordUniqueId & "]") >= 0
        End Function

		
		Private _DeletedRecordIds As String
		Public Property DeletedRecordIds() As String
            Get
                Return Me._DeletedRecordIds
            End Get
            Set(ByVal value As String)
                Me._DeletedRecordIds = value
            End Set
        End Property
        
      
		Public Overridable Function CreateWhereClause_ContentSectionsSearchArea() As BaseClasses.Data.WhereClause
		'This CreateWhereClause is used for loading the data.
            Dim wc As BaseClasses.Data.WhereClause = new BaseClasses.Data.WhereClause()

            Return wc
        End Function



		''' <summary>
		''' Click handlers only set flags; the reload happens here, after all events. Errors show as
		''' an alert instead of propagating, and EndTransaction always runs.
		''' </summary>
		Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        ' PreRender event is raised just before page is getting displayed.

            Try
                DbUtils.StartTransaction
				If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' Re-load the data
                    Me.LoadData
                    Me.DataBind
                
                End If

   			Catch ex As Exception
				Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
			Finally
      	    	DbUtils.EndTransaction
			End Try


		End Sub

        ''' <summary>
        ''' Keys must match those read in Control_Init and removed in ClearControlsFromSession.
        ''' </summary>
        Protected Overrides Sub SaveControlsToSession()
            MyBase.SaveControlsToSession()

            ' Save filter controls to values to session.
            
            SaveToSession(Me.ContentSectionsSearchArea, Me.ContentSectionsSearchArea.Text)
            
      		' Save table control properties to the session.
            If Not Me.CurrentSortOrder Is Nothing Then
              SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
            End If
			SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
			SaveToSession(Me, "Page_Size", Me.PageSize.ToString())
      
			SaveToSession(Me, "DeletedRecordIds", Me.DeletedRecordIds)
		
     	End Sub
     	
        Protected sub SaveControlsToSession_Ajax()
            ' Save filter controls to values to session.
            
            ' The following code handles the case when the input data is coming from a TextBox.
            Me.SaveToSession("ContentSectionsSearchArea" & "_Ajax", Me.ContentSectionsSearchArea.Text)
            
            HttpContext.Current.Session.Item("AppRelatvieVirtualPath") = Me.Page.AppRelativeVirtualPath
            
        End sub
        
        
        Protected Overrides Sub ClearControlsFromSession()
            MyBase.ClearControlsFromSession()

            ' Clear filter controls values from the session.
            
            RemoveFromSession(Me.ContentSectionsSearchArea)
            
      		' Clear table properties from the session.
            RemoveFromSession(Me, "Order_By")
            
			RemoveFromSession(Me, "Page_Index")
			RemoveFromSession(Me, "Page_Size")
      
			RemoveFromSession(Me, "DeletedRecordIds")
		
        End Sub

        ''' <summary>
        ''' Runs after Control_Init on postbacks, so these values override the session-restored
        ''' ones.
        ''' </summary>
        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)

            Dim orderByStr As String = CType(ViewState("ContentSectionsTableControl_OrderBy"), String)
            

            If orderByStr IsNot Nothing AndAlso orderByStr.Trim <> "" Then
              Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(orderByStr)
            Else
              Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(true, true)
            End If
			
			' Despite their names, pageSizeStr holds Page_Index and pageIndexStr holds Page_Size;
			' the ViewState keys decide.
			Dim pageSizeStr As String = CType(Me.ViewState("Page_Index"), String)
			If pageSizeStr IsNot Nothing Then
				' SaveViewState stores Integers; they are converted to String and back here.
				Me.PageIndex = CInt(pageSizeStr)
			End If
			Dim pageIndexStr As String = CType(Me.ViewState("Page_Size"), String)
			If pageIndexStr IsNot Nothing Then
				Me.PageSize = CInt(pageIndexStr)
			End If
			Me.DeletedRecordIds = CType(Me.ViewState("DeletedRecordIds"), String)

        End Sub

        ''' <summary>
        ''' Values are written before MyBase.SaveViewState so they are included in the saved state.
        ''' </summary>
        Protected Overrides Function SaveViewState() As Object
            If Not Me.CurrentSortOrder Is Nothing Then      
    	    	Me.ViewState("ContentSectionsTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
          End If
			Me.ViewState("Page_Index") = Me.PageIndex
			Me.ViewState("Page_Size") = Me.PageSize
			Me.ViewState("DeletedRecordIds") = Me.DeletedRecordIds
   			Return MyBase.SaveViewState()
        End Function

    ' Generate the event handling functions for filtering and sorting.  

		#Region "event handlers"

		Public Overridable Sub ContentSectionsPagination_FirstPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
          	
			' "start row index" change, data grid should be re-loaded from database at Page_Load
		 	Try
				
					' Set PageIndex to 0 (First Page)
					Me.PageIndex = 0
			    			    
			    Me.DataChanged = True
						
			Catch ex As Exception
        		Me.Page.ErrorOnPage = True
			    ' Report the error message to the end user
	        	Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)							
			Finally
									
			End Try
			
	
    	End Sub

		''' <summary>
		''' A flag is used because the last page is unknown until LoadData counts the records.
		''' </summary>
		Public Overridable Sub ContentSectionsPagination_LastPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)  

			' Go DisplayLastPage, Data will be loaded at Page_Load
		 	Try
				
					' Set DisplayLastPage Flag to True to display last page.
					Me.DisplayLastPage = True
			    			    
			    Me.DataChanged = True
			
			Catch ex As Exception
        		Me.Page.ErrorOnPage = True
			    ' Report the error message to the end user
	        	Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)	
						
			Finally
									
			End Try
    	
    	End Sub

		''' <summary>
		''' There is no upper bound check here; LoadData clamps an index past the end to the last
		''' page.
		''' </summary>
		Public Overridable Sub ContentSectionsPagination_NextPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 

			' Go to next page, data will be loaded at Page_Load from database
			Try
					' Increment PageIndex to show next page.
			        Me.PageIndex = Me.PageIndex + 1
      	  		Me.DataChanged = True
   	 			
			Catch ex As Exception
        		Me.Page.ErrorOnPage = True
			    ' Report the error message to the end user
            	Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)	
							
			Finally
									
			End Try
    	    
    	End Sub

		''' <summary>
		''' CurrentPage is 1-based, hence the minus 1. Non-numeric input throws, and ErrorOnPage
		''' then suppresses the reload.
		''' </summary>
		Public Overridable Sub ContentSectionsPagination_PageSizeButton_Click(ByVal sender As Object, ByVal args As EventArgs)

			Try
			    Me.DataChanged = True
			    Me.PageSize = Integer.Parse(Me.ContentSectionsPagination.PageSize.Text)
			    Me.PageIndex = Integer.Parse(Me.ContentSectionsPagination.CurrentPage.Text) - 1 
								
			Catch ex As Exception
        		Me.Page.ErrorOnPage = True
			    ' Report the error message to the end user
            	Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)										
			Finally

			End Try
    	    
    	End Sub

		Public Overridable Sub ContentSectionsPagination_PreviousPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
			' Go to previous page, data will be loaded from database at Page_Load stage.
			Try
 								
				If Me.PageIndex > 0 Then
					' Decrement PageIndex to show previous page.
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

		''' <summary>
		''' Clicking a column that is already sorted reverses its direction. Otherwise the whole
		''' order is replaced by this column ascending, so earlier columns are dropped.
		''' </summary>
		Public Overridable Sub ContentOwnerLabel1_Click(ByVal sender As Object, ByVal args As EventArgs)

        ' Store current sort order into display field.
      	Dim sd As OrderByItem = Me.CurrentSortOrder.Find(ContentSectionsTable.ContentOwner)
        	If sd IsNot Nothing Then
       	sd.Reverse()
			Else
	      	Me.CurrentSortOrder.Reset()
    	    Me.CurrentSortOrder.Add(ContentSectionsTable.ContentOwner, OrderByItem.OrderDir.Asc)
		End If
        Me.DataChanged = True
        End Sub


		Public Overridable Sub SectionNameLabel_Click(ByVal sender As Object, ByVal args As EventArgs)

        ' Store current sort order into display field.
      	Dim sd As OrderByItem = Me.CurrentSortOrder.Find(ContentSectionsTable.SectionName)
        	If sd IsNot Nothing Then
       	sd.Reverse()
			Else
	      	Me.CurrentSortOrder.Reset()
    	    Me.CurrentSortOrder.Add(ContentSectionsTable.SectionName, OrderByItem.OrderDir.Asc)
		End If
        Me.DataChanged = True
        End Sub


		''' <summary>
		''' Builds the add-page URL through the table and then the page. On error it rolls back and
		''' stays on this page.
		''' </summary>
		Public Overridable Sub ContentSectionsNewButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 

			'Writing the code for Redirect on the client object.
			Dim url As String = "../ContentSections/AddContentSectionsPage.aspx"
			Dim shouldRedirect As Boolean = true
			Dim popupWidth As String = Nothing
			Dim popupHeight As String = Nothing
			Dim NewWinName As String = Nothing
			Dim ResizeWinName As String = Nothing
			Try

				DbUtils.StartTransaction()
				url = ModifyRedirectUrl(url,"",False )
				url = Me.Page.ModifyRedirectUrl(url,"",False)
			    Me.Page.CommitTransaction(sender)
			Catch ex As Exception
				Me.Page.RollBackTransaction(sender)
				shouldRedirect = False
     			Me.Page.ErrorOnPage = True
						
			    ' Report the error message to the end user
            	Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)									
			Finally
			    DbUtils.EndTransaction
			End Try

			If shouldRedirect Then
			    ' Saving controls to session lets sort, page and search come back through
			    ' Control_Init when the user returns.
			    Me.Page.ShouldSaveControlsToSession = True
				' The redirect is outside Try, so the response ending here is not reported as an
				' error.
				Me.Page.Response.Redirect(url)
			Elseif popupWidth IsNot Nothing AndAlso Not shouldRedirect Then
				Me.Page.ShouldSaveControlsToSession = True
				Me.Page.CloseWindow(True)
			End If
    	End Sub
		
			''' <summary>
			''' Only flags a reload; LoadData reads the search text from the box.
			''' </summary>
			Public Overridable Sub ContentSectionsSearchButton_Click(ByVal sender As Object, ByVal args As EventArgs)
			' "Search" Button was clicked. DataGrid will be reloaded at Page_Load.
			Try
				    Me.DataChanged = True
			Catch ex As Exception
        		Me.Page.ErrorOnPage = True
		     ' Report the error message to the end user
            	Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)								
			Finally
			End Try
    	End Sub

        #End Region
		
		' Following properties are exposed for ContentSectionsTablepage
		Public Property PageSize() As Integer
            Get
                Return Me._PageSize
            End Get
            Set(ByVal value As Integer)
                Me._PageSize = value
            End Set
        End Property
        
        Dim _PageSize As Integer
        
		Public Property PageIndex() As Integer
            Get
                Return Me._PageIndex
            End Get
            Set(ByVal value As Integer)
                Me._PageIndex = value
            End Set
        End Property
        
        Dim _PageIndex As Integer
	
		Public Property TotalRecords() As Integer
            Get
                Return Me._TotalRecords
            End Get
            Set(ByVal value As Integer)
                ' TotalPages = ceiling(records / PageSize); for example, 21 records at size 10
                ' give 3 pages. When PageSize is 0, TotalPages keeps its old value.
                If PageSize > 0 Then
				    TotalPages = CInt(Math.Ceiling(value / PageSize))
				End If                
				Me._TotalRecords = value
            End Set
        End Property
        
 		Dim _TotalRecords As Integer

		Public Property TotalPages() As Integer
            Get
                Return Me._TotalPages
            End Get
            Set(ByVal value As Integer)
            	Me._TotalPages = value
            End Set
        End Property

		Dim _TotalPages As Integer

		Public Property DisplayLastPage() As Boolean
            Get
                Return Me._DisplayLastPage
            End Get
            Set(ByVal value As Boolean)
            	Me._DisplayLastPage = value
            End Set
        End Property
        
		Dim _DisplayLastPage As Boolean

		Public Property DataChanged() As Boolean
            Get
                Return Me._DataChanged
            End Get
            Set(ByVal value As Boolean)
            	Me._DataChanged = value
            End Set
        End Property
		Dim _DataChanged As Boolean = False 

		Public Property ResetData() As Boolean
            Get
                Return Me._ResetData
            End Get
            Set(ByVal value As Boolean)
            	Me._ResetData = value
            End Set
        End Property
        
		Dim _ResetData As Boolean = False
		
		Public Property AddNewRecord() As Integer
            Get
                Return Me._AddNewRecord
            End Get
            Set(ByVal value As Integer)
            	Me._AddNewRecord = value
            End Set
        End Property

		Dim _AddNewRecord As Integer = 0

		Public Property CurrentSortOrder() As BaseClasses.Data.OrderBy
            Get
                Return Me._CurrentSortOrder
            End Get
            Set(ByVal value As BaseClasses.Data.OrderBy)
            	Me._CurrentSortOrder = value
            End Set
        End Property
		
		Dim _CurrentSortOrder As BaseClasses.Data.OrderBy = Nothing  
		
		'  Default Settings for the underlying Datasource Table.
		
        Public Property DataSource() As CMSPro.Business.ContentSectionsRecord()
            Get
                Return Me._DataSource
            End Get
            Set(ByVal value() As CMSPro.Business.ContentSectionsRecord)
            	Me._DataSource = value
            End Set
        End Property
        
        Dim _DataSource() As CMSPro.Business.ContentSectionsRecord = Nothing

        '  Accessors for the child controls


		Public ReadOnly Property ContentOwnerLabel1() As System.Web.UI.WebControls.LinkButton
            Get
                ' Each accessor searches the control tree on every access; the ids must match the
                ' markup.
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentOwnerLabel1"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property
        Public ReadOnly Property ContentSectionsNewButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsNewButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
        Public ReadOnly Property ContentSectionsPagination() As IPagination
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsPagination"), IPagination)
            End Get
        End Property
	Public ReadOnly Property ContentSectionsSearchArea() As System.Web.UI.WebControls.TextBox
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsSearchArea"), System.Web.UI.WebControls.TextBox)
            End Get
        End Property
        Public ReadOnly Property ContentSectionsSearchButton() As IThemeButton
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsSearchButton"), IThemeButton)
            End Get
        End Property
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


		Public ReadOnly Property SectionNameLabel() As System.Web.UI.WebControls.LinkButton
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "SectionNameLabel"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property

	
		' Generate the event handling functions for button clicks.
  
		#Region "event handlers"
		
		''' <summary>
		''' A URL containing "{" needs a selected row, otherwise a localized error is thrown.
		''' </summary>
		Public Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String

			' Modify the redirect URL to include the attributes in the Arg String.
			Dim needToProcess As Boolean = Me.AreAnyUrlParametersForMe(url, arg)
			If (needToProcess) Then
				Dim recCtl As ContentSectionsTableControlRow = Me.GetSelectedRecordControl()
        If recCtl Is Nothing AndAlso url.IndexOf("{") >= 0 Then
          ' Localization.
	      Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
        End If
				Dim rec As ContentSectionsRecord = Nothing
				If recCtl IsNot Nothing Then
  					
					rec = recCtl.GetRecord()
				
				End If
				return ModifyRedirectUrl(url, arg, rec, bEncrypt)
				
			End If
			return url
        End Function
		
		''' <summary>
		''' Always returns Nothing in this class.
		''' </summary>
		Public Function GetSelectedRecordControl() As ContentSectionsTableControlRow
 			Return Nothing
		End Function
		
		Public Function GetSelectedRecordControls() As ContentSectionsTableControlRow()
			Dim recList As ArrayList = new ArrayList
        	Return CType(recList.ToArray(GetType(ContentSectionsTableControlRow)), ContentSectionsTableControlRow())
        End Function
		
		''' <summary>
		''' Deferred deletion hides rows and queues their ids for SaveData. Immediate deletion
		''' deletes now and forces a reset reload.
		''' </summary>
		Public Overridable Sub DeleteSelectedRecords(ByVal deferDeletion As Boolean)
			Dim recList() As ContentSectionsTableControlRow = Me.GetSelectedRecordControls()
		    If recList.Length = 0 Then
		      ' Localization.
		      Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
		    End If
			Dim recCtl As ContentSectionsTableControlRow
            For Each recCtl In recList
                If deferDeletion Then
                    If Not recCtl.IsNewRecord Then
                    
                        Me.AddToDeletedRecordIds(recCtl)
                        
                    End If
                    recCtl.Visible = False
                
                Else
                
                    recCtl.Delete()
                
                    ' Set DataChanged to True to reload the data so that the deleted record is
                    ' removed from the table.
                    Me.DataChanged = True
                    Me.ResetData = True
                    
                End If
            Next

		End Sub
		

		''' <summary>
		''' Returned in repeater order, which matches DataSource order after DataBind.
		''' </summary>
		Public Function GetRecordControls() As ContentSectionsTableControlRow()
			Dim recList As ArrayList = new ArrayList()
			Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ContentSectionsTableControlRepeater"), System.Web.UI.WebControls.Repeater)
        	Dim repItem As RepeaterItem
        	For Each repItem In rep.Items
          	Dim recControl As ContentSectionsTableControlRow  = repItem.FindControl("ContentSectionsTableControlRow")
          	recList.Add(recControl)
        	Next
        	Return CType(recList.ToArray(GetType(ContentSectionsTableControlRow)), ContentSectionsTableControlRow())
        End Function				
  
		#End Region
      
#Region "Helper Properties"
        
        Public Shadows ReadOnly Property Page() As BaseApplicationPage
            Get
                Return CType(MyBase.Page, BaseApplicationPage)
            End Get
        End Property

#End Region
	
End Class


		#End Region

#End Region
	
End Namespace
