Option Strict On

#Region "Imports statements"

Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils

Imports CMSPro.Business
Imports CMSPro.UI

#End Region


Namespace UI.Controls.EditContentUnitDefinitionPage

#Region "Class BaseContentUnitDefinitionRecordControl"

''' <summary>
''' Edits one ContentUnitDefinition record. LoadData finds it, DataBind fills the controls, SaveData
''' writes the posted values back after a concurrency check, and PreRender rebinds after a save or
''' refresh.
''' </summary>
Public Class BaseContentUnitDefinitionRecordControl
        Inherits CMSPro.UI.BaseApplicationRecordControl

        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
            ' Handlers are attached at Init so they are in place before postback events are
            ' raised.
            AddHandler Button.Button.Click, New System.EventHandler(AddressOf Me.Button_Click)
            AddHandler ContentSection.SelectedIndexChanged, AddressOf Me.ContentSection_SelectedIndexChanged
            AddHandler OrderBy.SelectedIndexChanged, AddressOf Me.OrderBy_SelectedIndexChanged

        End Sub

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        End Sub

        Public Overridable Sub LoadData()
            ' A RecordUniqueId kept in view state wins over the URL. After the first bind, the
            ' record is found again by its key and the query string is not read.
            If RecordUniqueId IsNot Nothing AndAlso RecordUniqueId.Trim <> "" then
                Me.DataSource = ContentUnitDefinitionTable.GetRecord(Me.RecordUniqueId, True)
                Return
            end if

            Dim wc As WhereClause = Me.CreateWhereClause()
            ' A new, empty record is used only when an override returns Nothing or a where clause
            ' with RunQuery off. The clause built in this class throws instead when the URL
            ' parameter is missing.
            If wc Is Nothing OrElse (Not wc.RunQuery) Then
            ' Initialize an empty record
                Me.DataSource = New ContentUnitDefinitionRecord()
            Else
                ' If a where-clause is specifed, then load the record here
                
                Dim recList() As ContentUnitDefinitionRecord = ContentUnitDefinitionTable.GetRecords(wc, Nothing,0, 2)
                
                

                ' At most two rows are fetched and only the first is used. An empty result throws
                ' rather than falling back to a new record.
                If recList.Length = 0 then
                    Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro")) 
                End If
                
                ' The row is fetched again by its key, so DataSource is loaded through the same
                ' single-record call as the RecordUniqueId branch.
                Me.DataSource = ContentUnitDefinitionTable.GetRecord(recList(0).GetID().ToXmlString(), True)
            End If
        End Sub

        Public Overrides Sub DataBind()
              ' The DataBind method binds UI control to the values from the DataSource.

              ' Call the parent class's DataBind() method to get some common binding handled.
              Mybase.DataBind
              
              ' Check to see if the DataSource contains a record.
            If Me.DataSource Is Nothing Then
              	Return
            End If

            ' CheckSum is filled only when it is empty. Across postbacks it therefore keeps the
            ' value from the last load, restored from view state, and not the current row's
            ' value. SaveData depends on this to detect concurrent edits.
            If (Not Me.DataSource.GetCheckSumValue Is Nothing AndAlso (CheckSum Is Nothing OrElse CheckSum.Trim() = "")) Then
                CheckSum = Me.DataSource.GetCheckSumValue().Value
            End If
		
			' bind ContentSection to the data source
            If Me.DataSource.ContentSectionSpecified
                Me.PopulateContentSectionDropDownList(Me.DataSource.ContentSection.ToString(), 100)
            
            Else 
                ' With no stored section, a record not yet created shows the column's default
                ' value, while an existing record shows no selection.
                If Not Me.DataSource.IsCreated Then
                    Me.PopulateContentSectionDropDownList(ContentUnitDefinitionTable.ContentSection.DefaultValue, 100)
                Else
                    Me.PopulateContentSectionDropDownList(Nothing, 100)
                End If
            End If

            ' Bind ContentUnitDescription field
            Dim ContentUnitDescriptionValue As String
            If Me.DataSource.ContentUnitDescriptionSpecified Then
                 ContentUnitDescriptionValue = Me.DataSource.Format(ContentUnitDefinitionTable.ContentUnitDescription)
                Me.ContentUnitDescription.Text = ContentUnitDescriptionValue
            Else
                Me.ContentUnitDescription.Text = ContentUnitDefinitionTable.ContentUnitDescription.Format(ContentUnitDefinitionTable.ContentUnitDescription.DefaultValue)
            End If

            ' Bind ContentUnitType field
            Dim ContentUnitTypeValue As String
            Dim ContentUnitTypeLen As Integer
            ' ContentUnitType is bound to a Literal and is only displayed. GetUIData does not
            ' parse it back into the record.
            If Me.DataSource.ContentUnitTypeSpecified Then
                ContentUnitTypeValue = Me.DataSource.Format(ContentUnitDefinitionTable.ContentUnitType)
                ' The value is HTML-encoded before its length is measured, so entities such as
                ' "&amp;" count toward the 100-character limit.
                ContentUnitTypeValue = System.Web.HttpUtility.HtmlEncode(ContentUnitTypeValue)
                ' Truncate the value to 100 chars if longer
                If ContentUnitTypeValue IsNot Nothing Then
                    ContentUnitTypeLen = Len(ContentUnitTypeValue)
                    If ContentUnitTypeLen > 100 Then
                        ContentUnitTypeLen = 100
                    End If
                    ' A value of 100 characters or more is cut to its first 100 and gets "..."
                    ' appended. A 150-character value shows as 103 characters, and one of exactly
                    ' 100 also gets the "...".
                    If Len(ContentUnitTypeValue) > 100 Then
                        ContentUnitTypeValue = NetUtils.EncodeStringForHtmlDisplay(ContentUnitTypeValue.Substring(0, ContentUnitTypeLen))
                        ContentUnitTypeValue = ContentUnitTypeValue + "..."
                    End If
                End If
                Me.ContentUnitType.Text = ContentUnitTypeValue
            Else
                Me.ContentUnitType.Text = ContentUnitDefinitionTable.ContentUnitType.Format(ContentUnitDefinitionTable.ContentUnitType.DefaultValue)
            End If

            ' Bind IndexPageLocation field
            Dim IndexPageLocationValue As String
            If Me.DataSource.IndexPageLocationSpecified Then
                 IndexPageLocationValue = Me.DataSource.Format(ContentUnitDefinitionTable.IndexPageLocation)
                Me.IndexPageLocation.Text = IndexPageLocationValue
            Else
                Me.IndexPageLocation.Text = ContentUnitDefinitionTable.IndexPageLocation.Format(ContentUnitDefinitionTable.IndexPageLocation.DefaultValue)
            End If

			' bind OrderBy to the data source
            If Me.DataSource.OrderBySpecified
                Me.PopulateOrderByDropDownList(Me.DataSource.OrderBy.ToString(), 100)
            
            Else 
                ' Same rule as for ContentSection: a new record gets the column default, and an
                ' existing one gets no selection.
                If Not Me.DataSource.IsCreated Then
                    Me.PopulateOrderByDropDownList(ContentUnitDefinitionTable.OrderBy.DefaultValue, 100)
                Else
                    Me.PopulateOrderByDropDownList(Nothing, 100)
                End If
            End If

            ' Bind StoryPageLocation field
            Dim StoryPageLocationValue As String
            If Me.DataSource.StoryPageLocationSpecified Then
                 StoryPageLocationValue = Me.DataSource.Format(ContentUnitDefinitionTable.StoryPageLocation)
                Me.StoryPageLocation.Text = StoryPageLocationValue
            Else
                Me.StoryPageLocation.Text = ContentUnitDefinitionTable.StoryPageLocation.Format(ContentUnitDefinitionTable.StoryPageLocation.DefaultValue)
            End If

			' update InEditMode
			IsNewRecord = True
			' Once the record exists, its key goes into RecordUniqueId. Later LoadData, GetRecord
			' and Delete then find it by key.
			If (Me.DataSource.IsCreated) Then 
				IsNewRecord = False
					RecordUniqueId = Me.DataSource.GetID.ToXmlString()
			End If
        End Sub


        Public Overridable Sub SaveData()
            ' DataSource is a plain field and is not kept across postbacks. The record is reloaded
            ' from the database so the checksum check and the posted values both apply to the
            ' current row.
            LoadData()
            
            ' The following code helps determine whether the same record is being concurrently updated by more than one user.
            If (Not Me.DataSource.GetCheckSumValue() Is Nothing) AndAlso Me.CheckSum IsNot Nothing AndAlso CheckSum <> Me.DataSource.GetCheckSumValue().Value Then
              Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
            End If

            ' Validate runs before GetUIData, so at this point DataSource still holds the stored
            ' values, not the posted ones.
            Me.validate()
            Me.GetUIData
            ' Save is skipped when nothing changed. DataChanged and ResetData are still set, so
            ' PreRender reloads and rebinds either way.
            If Me.DataSource.IsAnyValueChanged Then 
          		Me.DataSource.Save()
            End If
            DataChanged = True
            ResetData = True
        
            ' Update CheckSum
            CheckSum = ""
            
        End Sub

        ''' <summary>
        ''' Copies the posted values into DataSource without saving. SaveData calls it after the
        ''' reload and checksum check, so the posted values land on the fresh row.
        ''' </summary>
        Public Overridable Sub GetUIData()
            ' The GetUIData function retrieves data from the UI and puts it
            ' in the DataSource. The actual Save function is called
            ' by SaveData.
    
            ' Call the Get functions for each of the user-interface controls used for
            ' for data collection.
            Me.DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.ContentSection), CMSPro.Business.ContentUnitDefinitionTable.ContentSection)
            Me.DataSource.Parse(Me.ContentUnitDescription.Text, ContentUnitDefinitionTable.ContentUnitDescription)
            
            Me.DataSource.Parse(Me.IndexPageLocation.Text, ContentUnitDefinitionTable.IndexPageLocation)
            Me.DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.OrderBy), CMSPro.Business.ContentUnitDefinitionTable.OrderBy)
            
            Me.DataSource.Parse(Me.StoryPageLocation.Text, ContentUnitDefinitionTable.StoryPageLocation)
        End Sub

        Public Overridable Function CreateWhereClause() As WhereClause
              ' This CreateWhereClause is used for loading the data.

              ' By default, it creates the WhereClause by reading the
              ' the Single-Valued primary keys in the URL and restricting
            ' the record. If more than one record is passed in the URL, then
              ' none are restricted. If no records are passed in then nothing is done
              ' the where clause and the entire table is queried.
              ' You can modify this function to customize your where clause.

                'WARNING! This method is ONLY called from LoadData() 
                ' In order to get a whereclause for other cases it is strongly 
                ' recommended to follow this rule:
                ' << Where Clauses are always Table Based >> 
                ' That means that anyone who needs a Where Clause for ContentUnitDefinitionTable 
                ' should call ContentUnitDefinitionTable.CreateWhereClause

            'Remove any filters that are applied to the Table object's GetRecord/GetRecords methods.  The
            'filters should be used only when foreign keys from other pages are passed via the QueryString.
            'As soon as the user modifies the SearchText String and clicks Submit, this new value is
            'not taken into account by other than the first page of a multipage table.  As a result some
            'records are missing from the search results.  It is important to make this a part of the
            'CreateWhereClause() command so that deleting the filters is taken care of automatically when
            'the search text is modified.
            CMSPro.Business.ContentUnitDefinitionTable.Instance.InnerFilter = Nothing
            
          ' InnerFilter on the shared table instance is cleared first, so no filter left from
          ' elsewhere narrows this lookup.
          Dim wc as WhereClause = New WhereClause()
		  ' Compose the WHERE clause consiting of:
		  ' 1. Static clause defined at design time.
		  ' 2. User selected search criteria.
		  ' 3. User selected tab.
          ' 4. Url selected relationship.
            
            ' Retrieve the record id from the URL parameter.
            Dim recId As String = Me.Page.Request.QueryString("ContentUnitDefinition")

            ' A missing or blank ContentUnitDefinition parameter throws, with the parameter name
            ' put into the {URL} token of the message.
            If recId Is Nothing OrElse recId.Trim = "" Then
                ' Get the error message from the application resource file.
                Throw New Exception(Page.GetResourceValue("Err:UrlParamMissing", "CMSPro").Replace("{URL}", "ContentUnitDefinition"))
            End If

            ' to be used in the urlSelectedId method
            System.web.HttpContext.Current.Session("SelectedID") = recId

          	' A key in XML form is unpacked and only its ContentUnitDefinitionID column is
          	' matched. Any other value is compared with that column as it stands.
          	if BaseClasses.Data.KeyValue.IsXmlKey(recId) Then
          		' The Where Clause Is Constructed From Passed Values
          		Dim pkValueKey As KeyValue = KeyValue.XmlToKey( recId)

                wc.iAND(ContentUnitDefinitionTable.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, pkValueKey.GetColumnValue(ContentUnitDefinitionTable.ContentUnitDefinitionID).ToString())
          	Else
          		' The Where Clause Is the Original Url (Used for Foreign Keys)
          		' Data Type Check
          		
                wc.iAND( ContentUnitDefinitionTable.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, recId)
          	End if
            
        
            Return wc
        End Function

        Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch as String, ByVal AutoTypeAheadWordSeparators as String) As WhereClause
              ' This CreateWhereClause is used for loading bulk records. 
              ' It is used by the LoadAll, Search and LoadTabData methods

            'Remove any filters that are applied to the Table object's GetRecord/GetRecords methods.  The
            'filters should be used only when foreign keys from other pages are passed via the QueryString.
            'As soon as the user modifies the SearchText String and clicks Submit, this new value is
            'not taken into account by other than the first page of a multipage table.  As a result some
            'records are missing from the search results.  It is important to make this a part of the
            'CreateWhereClause() command so that deleting the filters is taken care of automatically when
            'the search text is modified.
            CMSPro.Business.ContentUnitDefinitionTable.Instance.InnerFilter = Nothing

           	' No conditions are added, so this clause matches every row of the table.
           	Dim wc As WhereClause = New WhereClause()

		  ' Compose the WHERE clause consiting of:
		  ' 1. Static clause defined at design time.
		  ' 2. User selected search criteria.
		  ' 3. User selected tab.
          ' 4. Url selected relationship.

           Dim webPersonId as String = CStr(System.Web.HttpContext.Current.Session("AppRelatvieVirtualPath"))

            Return wc
        End Function
        
        ''' <summary>
        ''' Builds one display string for a type-ahead suggestion and adds it to resultList. It
        ''' returns True only when a new, non-duplicate string was added. The mode arguments are
        ''' compared case-insensitively against fixed names.
        ''' </summary>
        Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer , ByVal AutoTypeAheadDisplayFoundText as String, ByVal autoTypeAheadSearch as String, ByVal AutoTypeAheadWordSeparators as String, ByVal resultList As ArrayList) As Boolean
                              
           	' This is -1 when the prefix is absent and 0 when resultItem starts with it.
           	Dim prefixFoundInString As Integer = InvariantLCase(resultItem).IndexOf(InvariantLCase(prefixText))
            Dim trimmedString as String = ""
            Dim matchedFirstWord As Boolean = false
            Dim matchoutput as Boolean = false
            If ((InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring")) And (prefixFoundInString<>0)) Then
                ' get the first word that has the prefix
                Dim regPrefix As New System.Text.RegularExpressions.Regex(AutoTypeAheadWordSeparators + System.Text.RegularExpressions.Regex.Escape(prefixText), Text.RegularExpressions.RegexOptions.IgnoreCase)
                'Returns true if the regular expression finds a match
                ' Returns false if no match is found.
                If regPrefix.IsMatch(resultItem) Then
                        prefixFoundInString = regPrefix.Match(resultItem).Index
                        matchedFirstWord = true
                End If
                ' If the prefix is the first word in the string pick up the string before the first space after the prefix as we want to pick up whole words
                ' the 1st argument       The regular expression pattern to match.
                ' the 2nd argument        The input string.
                ' RegexOptions.IgnoreCase    Perform a case-insensitive match.
                ' Returns true if the regular expression finds a match
                ' Returns false if no match is found.
                If resultItem.Chars(prefixFoundInString) <> " " Then
                   Dim reg As New System.Text.RegularExpressions.Regex("\S*" + AutoTypeAheadWordSeparators + System.Text.RegularExpressions.Regex.Escape(prefixText), Text.RegularExpressions.RegexOptions.IgnoreCase)
                   'Returns true if the regular expression finds a match
                   ' Returns false if no match is found.
                   If reg.IsMatch(resultItem) Then
                           prefixFoundInString = reg.Match(resultItem).Index
                           matchedFirstWord = true
                   End If
                 End If
            End If
            '  To find whetehr it is First word starting with the prefix text or word in 
            'the middle of the item string and the the AutoTypeAheadSearch value is not AnyWhere in string
            '  Look for Prefix text after the word separator , to bring up all items and the prefix text appears after the first word Separator.
            
            If ( prefixFoundInString = 0 Or matchedFirstWord Or InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring")) Then 
			
            	' Find out a substring of string that needs to be displayed 
			    ' if the AutoTypeAheadDisplayFoundText is found in the middle, Show only from the current word 
			    If InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
			        'Set the word boundary as white space
                    Dim regPrefix As New System.Text.RegularExpressions.Regex("\S*" + System.Text.RegularExpressions.Regex.Escape(prefixText), Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then 
                        'Returns true if the regular expression finds a match
                        ' Returns false if no match is found.
                        If regPrefix.IsMatch(resultItem) Then
                             prefixFoundInString = regPrefix.Match(resultItem).Index
                             matchedFirstWord = True
                        End If
                    End If
                    ' If the first word is not full including the word boundaries( spaces) ,then get the first whole word as 
                    ' we dont want incomplete word strings
                    If (Len(resultItem) - prefixFoundInString <= columnLength) Then
                            If prefixFoundInString = 0  Then
                                  trimmedString =  resultItem
                            else
                                 trimmedString = "..." & resultItem.Substring(prefixFoundInString, Len(resultItem) - prefixFoundInString)
                            End If
                    ElseIf prefixFoundInString = 0 Then 
                            trimmedString = resultItem.Substring(prefixFoundInString, columnLength -3) + "..."
                    Else
                            trimmedString = "..." & resultItem.Substring(prefixFoundInString, columnLength - 6) + "..."
                    End If
                            
            				
			    'If the AutoTypeAheadDisplayFoundText After the first three words , the required word is chosen in the midlle
			    ElseIf InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then  		
			        ' CInt rounds halves to even, so a columnLength of 21 gives 10 and one of 23
			        ' gives 12.
			        Dim MidOfColumnWidth As Integer = CInt(columnLength / 2)
			        If Len(resultItem) <= columnLength Then
			            trimmedString = resultItem
			        ElseIf prefixFoundInString + Len(prefixText) = columnLength Then
					    trimmedString = resultItem.Substring(0, columnLength) + "..."	 
				    ElseIf (Len(resultItem) - prefixFoundInString) < MidOfColumnWidth Then
					    ' When less than half a column remains after the match, the last
					    ' columnLength characters are shown.
					    trimmedString = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
			        ElseIf (prefixFoundInString <= MidOfColumnWidth) Then
					    trimmedString = resultItem.Substring(0, columnLength) + "..."	
			        Else
					    ' The window starts half a column before the match, so the match sits near
					    ' the middle. With columnLength 20 and a match at 50, characters 40 to 59
					    ' are shown.
					    trimmedString = "..." & resultItem.Substring(prefixFoundInString - MidOfColumnWidth, columnLength) + "..."
				    End If
			    ElseIf InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
			            'This regularexpressions object is created to find out the first whiteSpace after the prefix String
                        Dim regPrefixEnd As New System.Text.RegularExpressions.Regex("\s", Text.RegularExpressions.RegexOptions.IgnoreCase)
                        'Returns true if the regular expression finds a match 
                        ' Returns false if no match is found.
                        If regPrefixEnd.IsMatch(resultItem, prefixFoundInString + Len(prefixText)) Then
                             ' The cut point moves to the first whitespace after the match, or to
                             ' the end of the item, so the matched word is shown whole.
                             prefixFoundInString = regPrefixEnd.Match(resultItem, prefixFoundInString + Len(prefixText)).Index
                        Else
                             prefixFoundInString = resultItem.Length()
                        End If
                        'For the last word in the string   
                        If prefixFoundInString > Len(resultItem) Then
                                prefixFoundInString = Len(resultItem)
                        End If
 			            ' When the cut point is within columnLength, text from the start to the
 			            ' cut point is shown. Beyond that, the last columnLength-3 characters
 			            ' before it are shown, or columnLength-6 when a trailing "..." is added.
 			            If prefixFoundInString <= columnLength Then
                            If prefixFoundInString = Len(resultItem) Then
								trimmedString = resultItem.Substring(0, prefixFoundInString)
							Else
							    trimmedString = resultItem.Substring(0, prefixFoundInString) + "..."	
							End If
					    ElseIf prefixFoundInString = Len(resultItem) Then 		
					        trimmedString = "..." & resultItem.Substring(prefixFoundInString- (columnLength - 3), columnLength - 3)
					    Else
					        trimmedString = "..." & resultItem.Substring(prefixFoundInString - (columnLength - 6) , columnLength - 6)+ "..." 	
				        End If	
				    End If
				    
				        '  Remove the line feeds to look for the next character in the  next  line of the result item.
				        Dim prefixFoundInTrimmedString As Integer = trimmedString.IndexOf(prefixText, System.StringComparison.InvariantCultureIgnoreCase)
				        ' The CRLF alternative comes first, so a Windows line break is matched and
				        ' removed as one unit.
				        Dim regExInside As New System.Text.RegularExpressions.Regex("(" & vbCrLf & "|" & vbLf & ")", Text.RegularExpressions.RegexOptions.IgnoreCase)
				        ' Find the match
				        ' Returns -1 if no match is found.
				        Dim LineFeedInString As Integer = -1
				        ' Text from the first line break after the match onward is dropped,
				        ' keeping a trailing "..." if there was one.
				        If regExInside.IsMatch(trimmedString, prefixFoundInTrimmedString) Then
				                LineFeedInString = regExInside.Match(trimmedString, prefixFoundInTrimmedString).Index
				        End If
				        If LineFeedInString > -1 Then
				            If trimmedString.EndsWith("...") Then
				                trimmedString = trimmedString.Substring(0, LineFeedInString)+"..."
				            Else
				                 trimmedString = trimmedString.Substring(0, LineFeedInString)
				            End If
					       
				        End If
				        ' Searching right to left from the match finds the last line break before
				        ' it. Text up to and including that break is dropped, so only the matched
				        ' line remains.
				        Dim regExForward As New System.Text.RegularExpressions.Regex("(" & vbCrLf & "|" & vbLf & ")", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.RightToLeft)   
				        Dim LineFeedInEndOfString As Integer = -1
				        If regExForward.IsMatch(trimmedString, prefixFoundInTrimmedString) Then
					        LineFeedInEndOfString = regExForward.Match(trimmedString, prefixFoundInTrimmedString).Index
				        End If
				        
				        If LineFeedInEndOfString > -1 Then
				            If trimmedString.StartsWith("...") Then
				               ' The match length, 1 or 2, is added so the break characters
				               ' themselves are removed.
				               trimmedString = "..." & trimmedString.Substring(LineFeedInEndOfString + regExForward.Match(trimmedString, prefixFoundInTrimmedString).Length, trimmedString.Length - (LineFeedInEndOfString + regExForward.Match(trimmedString, prefixFoundInTrimmedString).Length))

				            Else
				               trimmedString = trimmedString.Substring(LineFeedInEndOfString + regExForward.Match(trimmedString, prefixFoundInTrimmedString).Length, trimmedString.Length - (LineFeedInEndOfString + regExForward.Match(trimmedString, prefixFoundInTrimmedString).Length))
				            End If
				        End If
				        
				        ' Add to the list if it is  not a duplicate string
			            If trimmedString IsNot Nothing Then
				            ' Duplicates are skipped and do not count as a match in the return
				            ' value.
				            If Not resultList.Contains(trimmedString) Then
					            resultList.Add(trimmedString)
                                matchoutput = true
				            End If
            			End If
	   End if 
      Return matchoutput
      
        End Function

        ''' <summary>
        ''' Hook for record-level checks. Throwing here stops SaveData before any value is read from
        ''' the UI or saved.
        ''' </summary>
        Public Overridable Sub Validate()
           ' The Validate function is called from SaveData.
           ' At this level, this function does not do anything. However,
           ' you can add to the PageGenerator template:
           ' "validate{FieldName}". This will enable validation
           ' at the Record level.

        End Sub
        
        Public Overridable Sub Delete()
              ' This will get called when the user clicks the "Delete" button
              ' on the BaseControl. Calls the Delete method on the table object for
              ' foreign key relationships, etc.
         
            If Me.IsNewRecord Then
              ' A record that was never created has no key in RecordUniqueId, so nothing is
              ' deleted.
              Exit Sub
            End If
            
            Dim pk as KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)
          CMSPro.Business.ContentUnitDefinitionTable.DeleteRecord(pk)
        End Sub
      
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender

            ' PreRender takes any action that needs to take place just before the
            ' content is rendered.  As such, it is commonly used to handle object
            ' actions that are caused by user interaction with the control.  These
            ' object actions are commonly of two types:
            '   a) Handle database activity which can't be handled during loading
            '   b) Load in searchable data types based on search criteria
            ' In addition certain values must be reloaded because it is not
            ' safe to assume they were saved, and Love/Hate relationships between
            ' Multi-Valued Tables must also be managed.

            Try
                DbUtils.StartTransaction
                ' The record is reloaded and rebound only after a refresh or a save, and never
                ' when an error was flagged. After a failed action the user's posted values stay
                ' on screen.
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' The reload shows the stored record, so its checksum is taken again.
                    Me.CheckSum = ""
                    Me.LoadData
                    Me.DataBind
                End If

            Catch ex As Exception
                ' Errors are shown as a script alert instead of propagating, and the transaction
                ' is ended in Finally either way.
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try

        End Sub
        
		Protected Overrides Sub LoadViewState(savedState As Object)
            MyBase.LoadViewState(savedState)
			
		    Dim isNewRecordValue As String = CType(ViewState("IsNewRecord"), String)
			If isNewRecordValue IsNot Nothing AndAlso isNewRecordValue.Trim <> "" Then 
				IsNewRecord = Boolean.Parse(isNewRecordValue)
            End If
			
            Dim orgCheckSum As String = CType(ViewState("CheckSum"), String)
            ' An empty checksum is not restored. CheckSum then stays Nothing, and SaveData skips
            ' the concurrency check on that postback.
            If (Not orgCheckSum Is Nothing) AndAlso orgCheckSum.Trim <> "" Then
               CheckSum = orgCheckSum
            End If
		End Sub

		Protected Overrides Function SaveViewState() As Object
			' IsNewRecord and CheckSum live in fields, so they are written to view state here and
			' read back in LoadViewState on the next postback.
			ViewState("IsNewRecord") = IsNewRecord.ToString()
           ViewState("CheckSum") = CheckSum
        Return MyBase.SaveViewState()
            
		End Function

        
        Public Overridable Function CreateWhereClause_ContentSectionDropDownList() As WhereClause
        	' Create a where clause for the filter ContentSectionDropDownList.
        	' This function is called by the LoadData method to load the drop down list.
            Dim wc As WhereClause = New WhereClause()

            Return wc
        End Function

        Public Overridable Function CreateWhereClause_OrderByDropDownList() As WhereClause
        	' Create a where clause for the filter OrderByDropDownList.
        	' This function is called by the LoadData method to load the drop down list.
            Dim wc As WhereClause = New WhereClause()

            Return wc
        End Function
        
        Protected Overridable Sub PopulateContentSectionDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)

            Dim wc As WhereClause = CreateWhereClause_ContentSectionDropDownList()

            ' Setup the sort order.
            Dim sortOrder As BaseClasses.Data.OrderBy = New BaseClasses.Data.OrderBy(false, true)
            sortOrder.Add(ContentSectionsTable.SectionName, OrderByItem.OrderDir.Asc)

            ' Construct the list of available items in the dropdown list
            Me.ContentSection.Items.Clear()
            ' Only the first maxItems rows are loaded (100 from DataBind), sorted by SectionName
            ' ascending. A row without a ContentSectionID still adds an item, with Nothing as text
            ' and value.
            Dim itemValues() As CMSPro.Business.ContentSectionsRecord = ContentSectionsTable.GetRecords(wc, sortOrder, 0, maxItems)
            For each itemValue as CMSPro.Business.ContentSectionsRecord in itemValues

                Dim dataValueField As String = Nothing
                Dim dataTextField As String = Nothing

                ' Create the item and add to the list.
                If itemValue.ContentSectionIDSpecified Then
                    dataValueField = itemValue.ContentSectionID.ToString()
                    dataTextField = itemValue.Format(ContentSectionsTable.SectionName)
                End If

                Dim item As ListItem = New ListItem(dataTextField, dataValueField)
                Me.ContentSection.Items.Add(item)
            Next itemValue

            ' Check to see if an item is selected:
            ' If you have a foreign key from another table, then a corrosponding value
            ' will be passed in as selectedValue. This value should be selected in the
            ' in the drop down list.
            ' If used as a filter, then the value is provided through a query string.
            ' In the Page_Load of the base page, the query string and foreign keys are
            ' inserted into the filter section of the respecitve tables. On the drop down
            ' list, for a query string, the default value is overridden on the first pass and set 
            ' to the value in the query string. This ensures that the dropdown page is hit
            ' first with the correct selection made.

            if selectedValue IsNot Nothing AndAlso selectedValue.Trim() <> "" Then
				' If the selectedValue is not in the list, add an additional item
				' and set it as selected.
				If MiscUtils.SetSelectedValue(Me.ContentSection, selectedValue) = false AndAlso MiscUtils.SetSelectedValue(Me.ContentSection, CMSPro.Business.ContentUnitDefinitionTable.ContentSection.Format(selectedValue)) = false Then
					' The stored value matched no item by raw or formatted value, for example
					' because it lies beyond the first maxItems rows. It is added and selected so
					' it is not lost on save. The "Please select" item inserted afterwards goes in
					' front of it, leaving it at index 1.
					Dim extraItemText As String = CMSPro.Business.ContentUnitDefinitionTable.ContentSection.Format(selectedValue)
                    
					Dim item As New ListItem(extraItemText, selectedValue)
					item.Selected = True
					Me.ContentSection.Items.Insert(0, item)
				End If
			End If

            ' Add a PleaseSelect item
            Me.ContentSection.Items.Insert(0, New ListItem(Me.Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))

        End Sub
        
        Protected Overridable Sub PopulateOrderByDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)

            Dim wc As WhereClause = CreateWhereClause_OrderByDropDownList()

            ' Setup the sort order.
            Dim sortOrder As BaseClasses.Data.OrderBy = New BaseClasses.Data.OrderBy(false, true)
            sortOrder.Add(ContentOrderTable.OrderByText, OrderByItem.OrderDir.Asc)

            ' Construct the list of available items in the dropdown list
            Me.OrderBy.Items.Clear()
            ' Same pattern as the section list, sorted by OrderByText and capped at maxItems.
            Dim itemValues() As CMSPro.Business.ContentOrderRecord = ContentOrderTable.GetRecords(wc, sortOrder, 0, maxItems)
            For each itemValue as CMSPro.Business.ContentOrderRecord in itemValues

                Dim dataValueField As String = Nothing
                Dim dataTextField As String = Nothing

                ' Create the item and add to the list.
                If itemValue.OrderByIDSpecified Then
                    dataValueField = itemValue.OrderByID.ToString()
                    dataTextField = itemValue.Format(ContentOrderTable.OrderByText)
                End If

                Dim item As ListItem = New ListItem(dataTextField, dataValueField)
                Me.OrderBy.Items.Add(item)
            Next itemValue

            ' Check to see if an item is selected:
            ' If you have a foreign key from another table, then a corrosponding value
            ' will be passed in as selectedValue. This value should be selected in the
            ' in the drop down list.
            ' If used as a filter, then the value is provided through a query string.
            ' In the Page_Load of the base page, the query string and foreign keys are
            ' inserted into the filter section of the respecitve tables. On the drop down
            ' list, for a query string, the default value is overridden on the first pass and set 
            ' to the value in the query string. This ensures that the dropdown page is hit
            ' first with the correct selection made.

            if selectedValue IsNot Nothing AndAlso selectedValue.Trim() <> "" Then
				' If the selectedValue is not in the list, add an additional item
				' and set it as selected.
				If MiscUtils.SetSelectedValue(Me.OrderBy, selectedValue) = false AndAlso MiscUtils.SetSelectedValue(Me.OrderBy, CMSPro.Business.ContentUnitDefinitionTable.OrderBy.Format(selectedValue)) = false Then
					' A stored OrderBy value missing from the loaded items is added and selected,
					' ending at index 1 behind "Please select".
					Dim extraItemText As String = CMSPro.Business.ContentUnitDefinitionTable.OrderBy.Format(selectedValue)
                    
					Dim item As New ListItem(extraItemText, selectedValue)
					item.Selected = True
					Me.OrderBy.Items.Insert(0, item)
				End If
			End If

            ' Add a PleaseSelect item
            Me.OrderBy.Items.Insert(0, New ListItem(Me.Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))

        End Sub
        
        Public Overridable Sub Button_Click(ByVal sender As Object, ByVal args As EventArgs) 
            ' The braced token is filled from this control's record by ModifyRedirectUrl. The
            ' page's own pass runs afterwards on the result.
            Dim url As String = "GenerateCode.aspx?cud={ContentUnitDefinitionRecordControl:FV:ContentUnitDefinitionID}"
            Dim shouldRedirect As Boolean = True
            Dim Target As String = Nothing
            Dim QueryParamName As String = Nothing
            Dim QueryParamValue As String = Nothing
            Dim Attributes As String = Nothing
            
            Try
              DbUtils.StartTransaction
              url = ModifyRedirectUrl(url, "",False)
              url = Me.Page.ModifyRedirectUrl(url, "",False)
              
              Me.Page.CommitTransaction(sender)

            Catch ex As Exception
              ' On failure the transaction is rolled back, the redirect is cancelled and
              ' ErrorOnPage is set. Setting ErrorOnPage also stops PreRender from reloading the
              ' record.
              Me.Page.RollBackTransaction(sender)
              shouldRedirect = false
              Me.Page.ErrorOnPage = true
              Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
              DbUtils.EndTransaction()
            End Try
            If shouldRedirect Then
              Me.Page.ShouldSaveControlsToSession = True
              ' The redirect stays outside the Try because Response.Redirect ends the request by
              ' raising ThreadAbortException. Inside the Try, the Catch would treat that as a
              ' failure and roll back.
              Me.Page.Response.Redirect(url)
            ElseIf Not Target Is Nothing AndAlso _
              Not shouldRedirect Then
              Me.Page.ShouldSaveControlsToSession = True
              Me.Page.CloseWindow(True)
            End If
		End Sub
        
        Protected Overridable Sub ContentSection_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs) 
            
            Dim selectedValue As String = MiscUtils.GetValueSelectedPageRequest(Me.ContentSection)

            ' Check to see if the selectedValue is not in the list, then add an additional item
            ' and set it as selected.
          	If selectedValue IsNot Nothing AndAlso selectedValue.Trim() <> "" Then
          		' A posted value that matches no item is put back into the list and selected, so
          		' the choice is kept even when the list was rebuilt without it.
          		If MiscUtils.SetSelectedValue(Me.ContentSection, selectedValue) = false AndAlso MiscUtils.SetSelectedValue(Me.ContentSection, CMSPro.Business.ContentUnitDefinitionTable.ContentSection.Format(selectedValue)) = false Then
          			
					Dim extraItemText As String = CMSPro.Business.ContentUnitDefinitionTable.ContentSection.Format(selectedValue)
          			
          			Dim item As New ListItem(extraItemText, selectedValue)
          			item.Selected = True
          			Me.ContentSection.Items.Insert(0, item)
          		End If
          	End If
		
        End Sub
        
        Protected Overridable Sub OrderBy_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs) 
            
            Dim selectedValue As String = MiscUtils.GetValueSelectedPageRequest(Me.OrderBy)

            ' Check to see if the selectedValue is not in the list, then add an additional item
            ' and set it as selected.
          	If selectedValue IsNot Nothing AndAlso selectedValue.Trim() <> "" Then
          		' Same as for ContentSection: a posted value missing from the list is re-added and
          		' selected.
          		If MiscUtils.SetSelectedValue(Me.OrderBy, selectedValue) = false AndAlso MiscUtils.SetSelectedValue(Me.OrderBy, CMSPro.Business.ContentUnitDefinitionTable.OrderBy.Format(selectedValue)) = false Then
          			
					Dim extraItemText As String = CMSPro.Business.ContentUnitDefinitionTable.OrderBy.Format(selectedValue)
          			
          			Dim item As New ListItem(extraItemText, selectedValue)
          			item.Selected = True
          			Me.OrderBy.Items.Insert(0, item)
          		End If
          	End If
		
        End Sub

        Public Overridable Property IsNewRecord() As Boolean
            Get
                Return Me._IsNewRecord
            End Get
            Set(ByVal Value As Boolean)
                Me._IsNewRecord = Value
            End Set
        End Property
        ''' <summary>
        ''' Starts True. DataBind sets it False once the record exists, and view state carries it
        ''' across postbacks.
        ''' </summary>
        Private _IsNewRecord As Boolean = True
        
        
        ''' <summary>
        ''' Not kept in view state. It lasts only for the current request and tells PreRender to
        ''' reload and rebind.
        ''' </summary>
        Public Overridable Property DataChanged() As Boolean
            Get
                Return Me._DataChanged
            End Get
            Set(ByVal Value As Boolean)
                Me._DataChanged = Value
            End Set
        End Property
        Private _DataChanged As Boolean = False

        Public Overridable Property ResetData() As Boolean
            Get
                Return Me._ResetData
            End Get
            Set(ByVal Value As Boolean)
                Me._ResetData = Value
            End Set
        End Property
        Private _ResetData As Boolean = False
        
        ''' <summary>
        ''' Kept in view state, so the record key survives postbacks while DataSource does not.
        ''' </summary>
        Public Property RecordUniqueId() As String
            Get
                Return CType(ViewState("BaseContentUnitDefinitionRecordControl_Rec"), String)
            End Get
            Set(ByVal value As String)
                ViewState("BaseContentUnitDefinitionRecordControl_Rec") = value
            End Set
        End Property
        
        
        ' Data Source for the ContentUnitDefinitionRecordControl's default ObjectDataSource
        Public Property DataSource() As ContentUnitDefinitionRecord
            Get
                Return Me._DataSource
            End Get
              Set(ByVal Value As ContentUnitDefinitionRecord)
                Me._DataSource = Value
              End Set
        End Property
        Private _DataSource As ContentUnitDefinitionRecord

        Public Overridable Property CheckSum() As String
            Get
                Return Me._checkSum
            End Get
            Set(ByVal Value As String)
                Me._checkSum = Value
            End Set
        End Property
        Private _checkSum As String
        Public Property TotalPages() As Integer
                    Get
                        Return Me._TotalPages
                    End Get
                    Set(ByVal value As Integer)
                        Me._TotalPages = value
                    End Set
                End Property
                Private _TotalPages As Integer
            
                Public Property PageIndex() As Integer
                    Get
                        Return Me._PageIndex
                    End Get
                    Set(ByVal value As Integer)
                        Me._PageIndex = value
                    End Set
                End Property
                Private _PageIndex As Integer

                Public Property DisplayLastPage() As Boolean
                    Get
                        Return Me._DisplayLastPage
                    End Get
                    Set(ByVal value As Boolean)
                        Me._DisplayLastPage = value
                    End Set
                End Property
                Private _DisplayLastPage As Boolean
                

        ' Controls
        
        Public ReadOnly Property Button() As IThemeButton
            Get
                ' Each access searches the control tree again with FindControlRecursively, and
                ' nothing is cached.
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "Button"), IThemeButton)
            End Get
        End Property

        
        Public ReadOnly Property ContentSection() As System.Web.UI.WebControls.DropDownList
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentSection"), System.Web.UI.WebControls.DropDownList)
            End Get
        End Property

        Public ReadOnly Property ContentSectionLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        Public ReadOnly Property ContentUnitDefinitionTitle() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitDefinitionTitle"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        Public ReadOnly Property ContentUnitDescription() As System.Web.UI.WebControls.TextBox
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitDescription"), System.Web.UI.WebControls.TextBox)
            End Get
        End Property

        Public ReadOnly Property ContentUnitDescriptionLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitDescriptionLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        Public ReadOnly Property ContentUnitType() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitType"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        Public ReadOnly Property ContentUnitTypeLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitTypeLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        Public ReadOnly Property IndexPageLocation() As System.Web.UI.WebControls.TextBox
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "IndexPageLocation"), System.Web.UI.WebControls.TextBox)
            End Get
        End Property

        Public ReadOnly Property IndexPageLocationLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "IndexPageLocationLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        Public ReadOnly Property OrderBy() As System.Web.UI.WebControls.DropDownList
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "OrderBy"), System.Web.UI.WebControls.DropDownList)
            End Get
        End Property

        Public ReadOnly Property OrderByLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "OrderByLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        Public ReadOnly Property StoryPageLocation() As System.Web.UI.WebControls.TextBox
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "StoryPageLocation"), System.Web.UI.WebControls.TextBox)
            End Get
        End Property

        Public ReadOnly Property StoryPageLocationLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "StoryPageLocationLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property


    ' Helper functions
    
        Public Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
            ' We need to pass some parameters gathered from the Page to this control
            Dim ctlRecord As ContentUnitDefinitionRecord = Nothing
            ' A failure to get the record is ignored here. It matters only when the URL holds a
            ' "{" token needing record values, and then a localized error is thrown.
            Try
                ctlRecord = Me.GetRecord()
            Catch ex As Exception
            End Try
            If ctlRecord Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
            End If
            Return ModifyRedirectUrl(url, arg, ctlRecord, bEncrypt)
        End Function

        ''' <summary>
        ''' Prefers the loaded DataSource, then a fetch by RecordUniqueId. With neither, it throws
        ''' rather than returning Nothing.
        ''' </summary>
        Public Function GetRecord() As ContentUnitDefinitionRecord
            If Not Me.DataSource Is Nothing Then
                Return Me.DataSource
            End If

            If Not Me.RecordUniqueId Is Nothing Then
                Return ContentUnitDefinitionTable.GetRecord(Me.RecordUniqueId, True)
            End If

            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))

        End Function

    ' Tab and Control Management functions
    
        Public Shadows ReadOnly Property Page() As CMSPro.UI.BaseApplicationPage
            Get
                ' Shadows Page to give typed access to the application page's members.
                Return CType(MyBase.Page, CMSPro.UI.BaseApplicationPage)
            End Get
        End Property


End Class

#End Region


End Namespace
