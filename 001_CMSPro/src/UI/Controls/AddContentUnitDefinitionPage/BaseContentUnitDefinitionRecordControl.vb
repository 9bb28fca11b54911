#Region "Imports statements"

Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Utils
Imports CMSPro.Business
Imports CMSPro.Data
Imports CMSPro.UI


#End Region

  
Namespace UI.Controls.AddContentUnitDefinitionPage

#Region "BaseContentUnitDefinitionRecordControl Class"


''' <summary>
''' The BaseContentUnitDefinitionRecordControl implements the UI editing logic for ContentUnitDefinition table.
''' </summary>
''' <remarks>
''' To customize, create a new class that inherits from this generated class.
''' </remarks>
Public Class BaseContentUnitDefinitionRecordControl
        Inherits BaseApplicationRecordControl
  
#Region "Section 0: Component Record Data Members"


  '' <summary>
  '' Indicates if the current user interface state is for a new record or an existing record.
  '' </summary>
  Private _IsNewRecord As Boolean = True

  '' <summary>
  '' Indicates if the screen has been submitted with a change.
  '' </summary>      
  Private _DataChanged As Boolean = False

  '' <summary>
  '' Indicates if the screen's data should be reset from the database.
  '' </summary>
  Private _ResetData As Boolean = False

  Private _DataSource As CMSPro.Business.ContentUnitDefinitionRecord
  Private _checkSum As String

  Private _TotalPages As Integer
  Private _PageIndex As Integer
  Private _DisplayLastPage As Boolean


#End Region

#Region "Section 1: Component Methods"

            ''' <summary>
            ''' Handlers are attached in Init so they are in place before ASP.NET raises postback
            ''' change events, which comes after Load.
            ''' </summary>
            Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Init
                ' Setup the filter and search events.

      AddHandler ContentSection.SelectedIndexChanged, AddressOf ContentSection_SelectedIndexChanged 
      AddHandler ContentUnitType.SelectedIndexChanged, AddressOf ContentUnitType_SelectedIndexChanged 
      AddHandler OrderBy.SelectedIndexChanged, AddressOf OrderBy_SelectedIndexChanged 
  

End Sub        

#End Region

#Region "Section 1.1: Component Methods for List Screen"

  Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

            End Sub


  ''' <summary>
  ''' This method sets the control's DataSource with a single DB record required to populate the record control.
  ''' </summary>
  ''' <remarks>
  ''' When a list of records is obtained depending on the currently selected 
  ''' search/filter criteria in the list control, only the first record from that set is used
  ''' to provide data for the list control fields.
  ''' If no record exists for the current control state, a new record is created.
  ''' </remarks>
  Public Overridable Sub LoadData() 
    
    ' DataBind stores the loaded record's key here, and view state carries it across postbacks. A
    ' saved record therefore reloads by key and no longer depends on the query string. A blank or
    ' whitespace-only value counts as absent.
    If (Not Me.RecordUniqueId Is Nothing) AndAlso ("" <> Me.RecordUniqueId.Trim) Then
      ' Load the record based on the record ID passed in.
      Me.DataSource = BaseContentUnitDefinitionTable.GetRecord(Me.RecordUniqueId, True)
      Return
    End If

      ' Load the record based on the current search/filter criteria.
     
    Dim wc As WhereClause = Me.CreateWhereClause()
    Dim recList() As CMSPro.Business.ContentUnitDefinitionRecord
    ' With no record ID in the query string, CreateWhereClause returns Nothing and the control
    ' starts a blank, unsaved record. This is the add case.
    If wc Is Nothing OrElse Not wc.RunQuery Then
      Me.DataSource = New CMSPro.Business.ContentUnitDefinitionRecord()
      Return
    End If

    ' Retrieve the record from the database. 
    recList = BaseContentUnitDefinitionTable.GetRecords(wc, Nothing, 0, 2)
    ' A record ID that matches no row is an error rather than a silent switch to a new record.
    If recList.Length = 0 Then
      Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
    End If

    ' Only the first row is used. The control works on a copy of it.
    Me.DataSource = CType(BaseRecord.Copy(recList(0), False), CMSPro.Business.ContentUnitDefinitionRecord)

    '  More than one record could have been retrieved, so all records after the 
    '  first one are ignored.
    
  End Sub    

  ''' <summary>
  ''' Populates the UI controls with the values from the DataSource.
  ''' </summary>
    Public Overrides Sub DataBind() 
    ' The DataBind method binds the user interface controls to the values
    ' from the database record, and configures other aspects of the user 
    ' interface.  Any user interface element that needs to be populated
    ' with data from the database must be handled here.
    '
    ' The connection between the user interface control and the value from
    ' the database can be made in one of two ways, either here in the
    ' DataBind method or in the aspx file using a <%# %> tag.
    '
    ' Using the <%# %> binding syntax will allow the visual element to be
    ' bound to the data value automatically when the Page.DataBind method
    ' is called, and unbound automatically when the Page.SaveData method
    ' is called.  This lets the Next and Previous page navigation work more
    ' smoothly.  You will need to call the Page.DataBind and Page.SaveData
    ' methods manually when you use Custom Paging with SingleRecordView mode
    ' and the user navigates to another record.
    '
    ' When a record is pulled from the database, and is placed into a record,
    ' every value in that record has a state of "defined" or "null".  When a
    ' value is loaded from the database, it is automatically set to "defined",
    ' or you can manually set a value to "defined" by using any of the 
    ' accessors for the field which take a value.
    '
    ' When binding a value from the record to the user interface with the 
    ' <%# %> binding syntax, the Page.DataBind call will only bind the field
    ' if the field is "defined".  If the value is "null", then the Page.DataBind
    ' call will leave the default value in the user interface control.  This allows
    ' you to set a default value in markup and have it used when a new record is 
    ' created.
    '
    ' To manually set a field to null, call the record's "Null" accessor.
    '
    ' When binding using the <%# %> syntax, all values from the record are 
    ' automatically converted to strings for you using the invariant culture.  
    ' If you are doing any kind of formatting in the code behind, you may
    ' want to use the record's unconverted value, in which case you will 
    ' access it via the record's Field.WrappedValue property.
    '
    ' For more information on this, please see the documention for the
    ' ValueStruct class.
    MyBase.DataBind()

    ' Make sure that the DataSource is initialized.
    If Me.DataSource Is Nothing Then
      Return
    End If

    ' Store the checksum of the record for concurrency checks.
    If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
      ' The checksum is captured only when none is held yet. Because it is restored from view
      ' state on each postback, it keeps the version the user began editing, not the one reloaded
      ' on the save postback.
      If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
        Me.CheckSum = Me.DataSource.GetCheckSumValue().Value
      End If
    End If

    ' For each field in the table, set its value in the corresponding user interface.

    ' ContentSection
    If Me.DataSource.ContentSectionSpecified Then   
      ' Each dropdown shows at most 100 rows. A stored value selects its row. A record not yet
      ' created gets the column default. A created record with a null value leaves only "Please
      ' Select" chosen.
      Me.PopulateContentSectionDropDownList(Me.DataSource.ContentSection.ToString() , 100)
    ElseIf Not Me.DataSource.IsCreated Then
      Me.PopulateContentSectionDropDownList(BaseContentUnitDefinitionTable.ContentSection.DefaultValue , 100)
    Else 
      Me.PopulateContentSectionDropDownList(Nothing, 100)
    End If  

    ' ContentUnitDescription
    If Me.DataSource.ContentUnitDescriptionSpecified Then  
      Dim ContentUnitDescription As String = Me.DataSource.Format(BaseContentUnitDefinitionTable.ContentUnitDescription)
      Me.ContentUnitDescription.Text = ContentUnitDescription
    Else
      ' A null or unset value shows the column default, passed through the column's display
      ' format.
      Me.ContentUnitDescription.Text = BaseContentUnitDefinitionTable.ContentUnitDescription.Format(BaseContentUnitDefinitionTable.ContentUnitDescription.DefaultValue)
    End If

    ' ContentUnitType
    If Me.DataSource.ContentUnitTypeSpecified Then   
      Me.PopulateContentUnitTypeDropDownList(Me.DataSource.ContentUnitType.ToString() , 100)
    ElseIf Not Me.DataSource.IsCreated Then
      Me.PopulateContentUnitTypeDropDownList(BaseContentUnitDefinitionTable.ContentUnitType.DefaultValue , 100)
    Else 
      Me.PopulateContentUnitTypeDropDownList(Nothing, 100)
    End If  

    ' IndexPageLocation
    If Me.DataSource.IndexPageLocationSpecified Then  
      Dim IndexPageLocation As String = Me.DataSource.Format(BaseContentUnitDefinitionTable.IndexPageLocation)
      Me.IndexPageLocation.Text = IndexPageLocation
    Else
      Me.IndexPageLocation.Text = BaseContentUnitDefinitionTable.IndexPageLocation.Format(BaseContentUnitDefinitionTable.IndexPageLocation.DefaultValue)
    End If

    ' OrderBy
    If Me.DataSource.OrderBySpecified Then   
      Me.PopulateOrderByDropDownList(Me.DataSource.OrderBy.ToString() , 100)
    ElseIf Not Me.DataSource.IsCreated Then
      Me.PopulateOrderByDropDownList(BaseContentUnitDefinitionTable.OrderBy.DefaultValue , 100)
    Else 
      Me.PopulateOrderByDropDownList(Nothing, 100)
    End If  

    ' StoryPageLocation
    If Me.DataSource.StoryPageLocationSpecified Then  
      Dim StoryPageLocation As String = Me.DataSource.Format(BaseContentUnitDefinitionTable.StoryPageLocation)
      Me.StoryPageLocation.Text = StoryPageLocation
    Else
      Me.StoryPageLocation.Text = BaseContentUnitDefinitionTable.StoryPageLocation.Format(BaseContentUnitDefinitionTable.StoryPageLocation.DefaultValue)
    End If

    ' Setup the state information.
    Me.IsNewRecord = True    
    ' IsNewRecord is worked out again on every bind: True unless the record already exists in the
    ' table.
    If (Me.DataSource.IsCreated) Then
      Me.IsNewRecord = False   
      ' The key is kept in XML form because LoadData and Delete turn it back into a key with
      ' KeyValue.XmlToKey.
      Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
    End If          
  End Sub

  ''' <summary>
  ''' This method populates the record with UI data and then saves the record.
  ''' </summary>
  Public Overridable Sub SaveData() 

    ' Reload the Data Source.
    Me.LoadData()    

    If (Not Me.DataSource.GetCheckSumValue() Is Nothing) Then 
        ' The check is skipped when no checksum was ever captured. Otherwise any save by someone
        ' else since the first bind changes the stored checksum, and this save is refused before
        ' any UI value is copied.
        If Not Me.CheckSum Is Nothing AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue().Value Then
            Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
        End If
    End If
    Me.Validate()

    ' Retrieve the record from the interface.
    Me.GetUIData()

    ' Nothing is written when every parsed value equals the loaded one, so submitting an unchanged
    ' form causes no update.
    If Me.DataSource.IsAnyValueChanged Then Me.DataSource.Save()

      ' Update the UI with any changes that may have happened.

    Me.DataChanged = True
    Me.ResetData = True
    ' Clearing the checksum lets that rebind capture the post-save checksum. If it kept the old
    ' value, the next save from this page would fail the comparison above.
    CheckSum = ""

  End Sub

    ''' <summary>
    ''' This method retrieves the data from the UI into the record so that it can be
    ''' processed by the business logic or saved to the database.
    ''' </summary>
    Public Overridable Sub GetUIData() 

    ' The GetUIData method retrieves information from the user interface
    ' object, does any processing required, validation, and other
    ' processing to get the data ready to save in the database.
    ' It does not commit the data to the database, it just places the
    ' information in the correct form in the appropriate record.
    '
    ' When setting data into the record, you can just set the value without
    ' regard for its existing value.  If the value is actually changed, then
    ' the record will automatically mark the field as dirty and include it
    ' as part of the update that occurs when the record is saved.
    '
    '
    ' If you want to set a null value into a field, you have three options:
    '   1) Call recCtl.DataSource.<FieldName>.SetNull(): this sets the null state and keeps any other
    '      attributes that the field might have.
    '   2) Call recCtl.DataSource.<FieldName>.Null: this always creates a new field instance with the
    '      null state while preserving existing attributes such as a value
    '   3) Call recCtrl.DataSource.<FieldName>.ResetToNew(): This sets a new instance of the field with
    '      a null state, but the name of this method implies that it may not preserve some things
    '      that are not part of the actual data in the record instance itself.
    ' Options 1 and 2 are the standard options.
    '
    ' That means that the field will automatically get flagged as dirty, which
    ' causes it to be updated when saved in the database.

    ' Check if a new record should be created.
    Dim bIsCreateNew As Boolean = False    

    For Each col As BaseColumn In BaseContentUnitDefinitionRecord.TableUtils.TableDefinition.Columns
      If col.ColumnType = BaseColumn.ColumnTypes.Unique_Identifier Then
        bIsCreateNew = True
      End If
    Next

    ' Create a new instance of the record if needed.
    If bIsCreateNew Then
      Me.DataSource = New CMSPro.Business.ContentUnitDefinitionRecord()
    End If  
    ' Setup the record based on the information in the user interface.
    ' For each field in the table, update it's value in the record.
    ' ContentSection Field
    Me.DataSource.Parse(CType(MiscUtils.GetValueSelectedPageRequest(Me.ContentSection), String), BaseContentUnitDefinitionTable.ContentSection)

    ' ContentUnitDescription Field
    Me.DataSource.Parse(Me.ContentUnitDescription.Text, BaseContentUnitDefinitionTable.ContentUnitDescription)

    ' ContentUnitType Field
    Me.DataSource.Parse(CType(MiscUtils.GetValueSelectedPageRequest(Me.ContentUnitType), String), BaseContentUnitDefinitionTable.ContentUnitType)

    ' IndexPageLocation Field
    Me.DataSource.Parse(Me.IndexPageLocation.Text, BaseContentUnitDefinitionTable.IndexPageLocation)

    ' OrderBy Field
    Me.DataSource.Parse(CType(MiscUtils.GetValueSelectedPageRequest(Me.OrderBy), String), BaseContentUnitDefinitionTable.OrderBy)

    ' StoryPageLocation Field
    Me.DataSource.Parse(Me.StoryPageLocation.Text, BaseContentUnitDefinitionTable.StoryPageLocation)

    End Sub

  ''' <summary>
  ''' This method selects a set of records and sets them as the DataSource for the list control 
  ''' based on the currently selected search/filter criteria.
  '''
  ''' This method performs the search and filter operations based on the search text and the filters 
  ''' that the user selected.  The filtering implementation is in the CreateWhereClause
  ''' method, and changes will probably need to be made there.
  '''
  '''The search capabilities are coded directly in this method.
  ''' </summary>
  ''' <returns></returns>
  Public Overridable Function CreateWhereClause() As WhereClause

    ' Clear any filter left on the table instance so it cannot narrow this lookup.
    ContentUnitDefinitionTable.Instance.InnerFilter = Nothing
    Dim wc As WhereClause = New WhereClause()

    ' Compose the WHERE clause consiting of:
    ' 1. Static clause defined at design time.
    ' 2. User selected search criteria.
    ' 3. User selected filter criteria.

    ' Retrieve the record id from the URL parameter.
    
        ' ContentUnitDefinitionID "EqualsSelected" Filter
        Dim ContentUnitDefinitionIDSearchString As String = Me.Page.Request.QueryString("ContentUnitDefinition")
        ' The "ContentUnitDefinition" parameter may hold either an XML-encoded key or a plain ID.
        ' Both forms end up as an equality test on ContentUnitDefinitionID.
        If ContentUnitDefinitionIDSearchString IsNot Nothing AndAlso ContentUnitDefinitionIDSearchString.Trim <> "" Then
            ' save the selected ID in the session 
            HttpContext.Current.Session("SelectedID") = ContentUnitDefinitionIDSearchString

            If KeyValue.IsXmlKey(ContentUnitDefinitionIDSearchString) Then
                ' For the XML form, only the ContentUnitDefinitionID column value is taken from
                ' the key.
                Dim pkValue As KeyValue = KeyValue.XmlToKey(ContentUnitDefinitionIDSearchString)
                wc.iAND(BaseContentUnitDefinitionTable.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, pkValue.GetColumnValue(BaseContentUnitDefinitionTable.ContentUnitDefinitionID).ToString())
            Else
                wc.iAND(BaseContentUnitDefinitionTable.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, ContentUnitDefinitionIDSearchString)
            End If
        Else
            ' Nothing, not an empty clause, is what tells LoadData to start a new record.
            Return Nothing
        End If

    Return wc

  End Function

  ''' <summary>
  ''' This method selects a set of records and sets them as the DataSource for the list control 
  ''' based on the currently selected search/filter criteria.
  '''
  ''' This method performs the search and filter operations based on the search text and the filters 
  ''' that the user selected.  The filtering implementation is in the CreateWhereClause
  ''' method, and changes will probably need to be made there.
  '''
  '''The search capabilities are coded directly in this method.
  ''' </summary>
  ''' <returns></returns>
  Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch As String , ByVal AutoTypeAheadWordSeparators As String) As WhereClause

    ContentUnitDefinitionTable.Instance.InnerFilter = Nothing
    Dim wc As WhereClause = New WhereClause()

    ' Compose the WHERE clause consiting of:
    ' 1. Static clause defined at design time.
    ' 2. User selected search criteria.
    ' 3. User selected filter criteria.

    ' Retrieve the record id from the URL parameter.
    Dim AppRelVirtualPath As String = ""
    AppRelVirtualPath = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"), String)


    Return wc

  End Function

  ''' <summary>
  ''' Formats the Suggestions list property based on the AutoTypeAheadDisplayFoundText, AutoTypeAheadSearch and AutoTypeAheadWordSeparators properties of TextBoxWithTypeAhead
  ''' </summary>
  ''' <returns></returns>
    Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean

        Dim foundStringIndex As Integer 
        Dim actualResultString As String = ""
        Dim startIndex As Integer
        Dim endIndex As Integer 
        Dim startResultIndex As Integer 
        Dim isPrefixFoundInString As Boolean 

        ' Case-insensitive position of prefixText in resultItem, using invariant lowercasing. The
        ' result is -1 when it is absent.
        foundStringIndex = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
        startIndex = -1
        endIndex = -1
        startResultIndex = -1

        'if autoTypeAheadSearch is WordsStartingWithSearchString and the foundStringIndex is 0 then the prefixText is a match
        'at the beginning of the resultItem
        If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And Not foundStringIndex = 0 Then

            'Find all occurences of the pattern { Separator + prefixText) in resultItem
            Dim regularExp As Regex = New Regex(AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
            If regularExp.IsMatch(resultItem) = True Then
                'Get the index of the first letter after the separator
                foundStringIndex = regularExp.Match(resultItem).Index
                'Set isPrefixFoundInString to True 
                isPrefixFoundInString = True
            End If

            'Note When prefixText is after a separator that does not contain any letters the foundStringIndex is moved
            'to the first letter of the following word(as in foundsomeString) . If prefixText is after a separator
            'which contains letters(as in found.someString) then the foundStringIndex is set to the beginning of the word(found in this case) 

            'Used when foundStringIndex points to a word that is after a separator which contains letters
            If resultItem.Chars(foundStringIndex).ToString <> " " Then
                regularExp = New Regex("\S*" + AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                If regularExp.IsMatch(resultItem) = True Then
                    foundStringIndex = regularExp.Match(resultItem).Index
                    'Set isPrefixFoundInString to True 
                    isPrefixFoundInString = True
                End If
            End If
        End If
        
        'if autoTypeAheadSearch is WordsStartingWithSearchString and the foundStringIndex is 0 then the prefixText is a match
        'at the beginning of the resultItem or whenever the search pattern is anywhereinstring, there is a match

        If (foundStringIndex = 0 Or isPrefixFoundInString = True Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") = True) Then

            If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then

                Dim regularExp As Regex = New Regex("\S*" + Regex.Escape(prefixText), RegexOptions.IgnoreCase)

                If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") = True AndAlso _
                regularExp.IsMatch(resultItem) Then

                    foundStringIndex = regularExp.Match(resultItem).Index
                    'Set isPrefixFoundInString to True 
                    isPrefixFoundInString = True
                End If

                ' The text from the match to the end fits in columnLength. It is shown whole, with
                ' "..." in front when it does not start at position 0.
                If Len(resultItem) - foundStringIndex <= columnLength Then

                    If foundStringIndex = 0 Then
                        actualResultString = resultItem
                    Else
                        actualResultString = "..." + resultItem.Substring(foundStringIndex, Len(resultItem) - foundStringIndex)
                    End If

                Else
                    If foundStringIndex = 0 Then
                        ' Truncated text is padded with "..." on one side (3 characters) or both
                        ' sides (6), and the total stays at columnLength. Example: "Annual report
                        ' summary" (21 chars), prefix "ann", columnLength 10 gives Substring(0, 7)
                        ' + "..." = "Annual ...".
                        actualResultString = resultItem.Substring(foundStringIndex, columnLength - 3) + "..."
                    Else
                        ' Example: "Hello world example", match at 6, columnLength 10: 19 - 6 = 13
                        ' > 10, so "..." + "worl" + "..." = "...worl...".
                        actualResultString = "..." + resultItem.Substring(foundStringIndex, columnLength - 6) + "..."
                    End If
                End If
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then

                ' CInt rounds half to even, so columnLength 25 gives 12 and 10 gives 5.
                Dim halfOfColumnLength As Integer = CInt(columnLength / 2)

                'if the columnLength can accommodate the entire resultItem string then display entire resultItem
                If Len(resultItem) <= columnLength Then
                    ' Results no longer than the column are shown in full, whatever the match
                    ' position.
                    actualResultString = resultItem
                 ElseIf foundStringIndex + Len(prefixText) = columnLength Then
                    actualResultString = resultItem.Substring(0, columnLength) + "..."
                ElseIf Len(resultItem) - foundStringIndex < halfOfColumnLength Then
                    ' When the match lies in the last half-column of the text, the final
                    ' columnLength characters are shown.
                    actualResultString = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                Else
                    If foundStringIndex <= halfOfColumnLength Then
                        ' A match in the first half-column shows the text from the start, cut to
                        ' columnLength.
                        actualResultString = resultItem.Substring(0, columnLength) + "..."
                    Else
                        ' Otherwise the window of columnLength characters starts half a column
                        ' before the match, with "..." on both sides.
                        actualResultString = "..." + resultItem.Substring(foundStringIndex - halfOfColumnLength, columnLength) + "..."
                    End If
                End If
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then

                'find the next index of string after the foundStringIndex. If not found then use resultItem.Length as foundStringIndex for 
                'calulations below
                Dim regularExp As Regex = New Regex("\s", RegexOptions.IgnoreCase)
                ' The shown text runs to the end of the matched word, meaning the next whitespace
                ' after the match. With no later whitespace, it runs to the end of the string.
                If regularExp.IsMatch(resultItem, foundStringIndex + Len(prefixText)) = True Then
                    foundStringIndex = regularExp.Match(resultItem, foundStringIndex + Len(prefixText)).Index
                Else
                    foundStringIndex = resultItem.Length
                End If

                ' Keeps the end position within the string before it is used as a length.
                If foundStringIndex > Len(resultItem) Then
                    foundStringIndex = Len(resultItem)
                End If

                If foundStringIndex <= columnLength Then
                    If foundStringIndex = Len(resultItem) Then
                        actualResultString = resultItem.Substring(0, foundStringIndex)
                    Else
                        ' Example: "Quarterly sales report", prefix "quar", columnLength 15: the
                        ' word ends at index 9, and 9 <= 15, so the result is "Quarterly...".
                        actualResultString = resultItem.Substring(0, foundStringIndex) + "..."
                    End If
                Else
                    If foundStringIndex = Len(resultItem) Then
                        ' When the word end is past the column width, the window ends at the word
                        ' end and is padded with "..." on the left, or on both sides when more
                        ' text follows.
                        actualResultString = "..." & resultItem.Substring(foundStringIndex - (columnLength - 3), columnLength - 3)
                    Else
                        actualResultString = "..." & resultItem.Substring(foundStringIndex - (columnLength - 6), columnLength - 6) + "..."
                    End If
                End If
            End If

            'convert the string to lower case and find the index of prefixText in the string
            startResultIndex = actualResultString.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)
            'Find the first crlf in the actualResultString after the startResultIndex. Use the substring till crlf
            'as the actual result
            Dim crLfInstances As Regex = New Regex("(" + ControlChars.CrLf + "|" + ControlChars.Lf + ")", RegexOptions.IgnoreCase)
            ' The suggestion is cut at the first line break after the match, so a multi-line value
            ' shows only the matched line. A trailing "..." is kept.
            startIndex = -1
            If crLfInstances.IsMatch(actualResultString, startResultIndex) Then
                startIndex = crLfInstances.Match(actualResultString, startResultIndex).Index
            End If
            If startIndex > -1 Then
                If actualResultString.EndsWith("...") Then
                    actualResultString = actualResultString.Substring(0, startIndex) + "..."
                Else
                    actualResultString = actualResultString.Substring(0, startIndex)
                End If
            End If

            'Find the last crlf in the actualResultString beofre the startResultIndex. Use the substring starting after crlf as the actual
            'result
            crLfInstances = New Regex("(" + ControlChars.CrLf + "|" + ControlChars.Lf + ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
            endIndex = -1
            If crLfInstances.IsMatch(actualResultString, startResultIndex) Then
                endIndex = crLfInstances.Match(actualResultString, startResultIndex).Index
            End If
            If endIndex > -1 Then
                If actualResultString.StartsWith("...") Then
                    actualResultString = "..." + actualResultString.Substring(endIndex + crLfInstances.Match(actualResultString, startResultIndex).Length)
                Else
                    actualResultString = actualResultString.Substring(endIndex + crLfInstances.Match(actualResultString, startResultIndex).Length)
                End If
            End If

            If actualResultString IsNot Nothing Then

                ' Duplicate display strings are not added. True means a new entry was appended;
                ' False means a duplicate or no match.
                If Not resultList.Contains(actualResultString) Then
                    resultList.Add(actualResultString)
                    Return True
                End If

            End If
            Return False

        End If

        Return False

    End Function
        


    ''' <summary>
    ''' This method is called after the GetUIData and before the record is saved.
    ''' It checks the validity of the data in the database in light of the current
    ''' state of the record and the system.
    ''' </summary>
    ''' <remarks>
    ''' Add custom validation in this method to add validation to all screens
    ''' or methods that save data.
    ''' </remarks>
    Public Overridable Sub Validate()
      ' Any code that does custom field validation should be placed in this method.
      ' The Page.IsValid property should be checked before doing any database updates.

  End Sub


  ''' <summary>
  ''' This method deletes the record and performs any cleanup necessary.
  ''' </summary>
  ''' <remarks>
  ''' Once the record is deleted, it should NOT be updated again.
  ''' </remarks>
  Public Overridable Sub Delete() 
    
    ' A record that was never saved has no key and nothing in the table to delete.
    If Me.IsNewRecord Then
      Return
    End If

    ' The key is the XML form stored by DataBind, not the query string value.
    Dim pk As KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)
    BaseContentUnitDefinitionTable.DeleteRecord(pk)
    
  End Sub

  Private Sub Control_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.PreRender
    '  PreRender event handler.  
    '  Bind data to the UI.
    Try
      ' Reload and rebind share one transaction. EndTransaction in Finally closes it on every
      ' path, including errors.
      DbUtils.StartTransaction
        ' Skipped when the page already has an error, so the user's entered values are not
        ' replaced by reloaded data.
        If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
         
          ' Re-load the data.
          LoadData()

          ' Re-bind, as something in the page may have changed with new data.
          DataBind()

          '  Reset the flag so an extra LoadData/DataBind combo isn't done.
          ResetData = False
        End If


    Catch ex As Exception
      ' Failures such as a missing record or a concurrency conflict reach the user as a script
      ' alert, not an error page.
      MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message )
    Finally
      DbUtils.EndTransaction
    End Try
    
  End Sub

  ' The following (2) methods preserve the state of the control across round trips.

  Protected Overrides Sub LoadViewState(ByVal savedState As Object)
    MyBase.LoadViewState(savedState) 
    Dim isNewRecordStr As String = CType(Me.ViewState("IsNewRecord"), String)
    If isNewRecordStr IsNot Nothing AndAlso isNewRecordStr.Trim <> "" Then
      ' Stored as the text of Boolean.ToString ("True"/"False"), which Boolean.Parse reads back.
      Me.IsNewRecord = Boolean.Parse(isNewRecordStr)
    End If    
    Dim checkSumStr As String = CType(Me.ViewState("CheckSum"), String)
    If checkSumStr IsNot Nothing AndAlso checkSumStr.Trim <> "" Then
      ' Restoring the checksum keeps the first-bind value across postbacks. DataBind does not
      ' replace a checksum that is already set.
      Me.CheckSum = checkSumStr
    End If
  End Sub

  Protected Overrides Function SaveViewState() As Object
    ' Written to ViewState before the base call, so both values are part of the state that call
    ' saves.
    Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
    Me.ViewState("CheckSum") = Me.CheckSum
    Return MyBase.SaveViewState()
  End Function

  ''' <summary>
  ''' Define the filter to use for filling the ContentSectionDropDownList list
  ''' </summary>
  Public Overridable Function CreateWhereClause_ContentSectionDropDownList() As WhereClause
    Dim wc As WhereClause = New WhereClause()
    Return wc
  End Function


  ''' <summary>
  ''' This method populates the ContentSectionDropDownList control with  
  ''' data from the database.
  ''' </summary>
  Protected Overridable  Sub PopulateContentSectionDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer) 
    
    ' Setup the WHERE clause and ORDER BY clause.
    Dim wc As WhereClause = Me.CreateWhereClause_ContentSectionDropDownList()
    Dim orderByClause As OrderBy = New OrderBy(false, true)
  
    orderByClause.Add(BaseContentSectionsTable.SectionName, OrderByItem.OrderDir.Asc)
        
      ' Create the list item object instance.
      Me.ContentSection.Items.Clear()
      
    Dim itemValue, itemText As String
    Dim li As ListItem
  
    ' Load the data from the database and loop thru the items.
    For Each cont_sect As CMSPro.Business.ContentSectionsRecord In BaseContentSectionsTable.GetRecords(wc, orderByClause , 0, maxItems)      
      ' Create the item and add to the list.
      itemValue = Nothing
      itemText = Nothing
      ' A row without an ID still adds an item, with Nothing as its text and value.
      If cont_sect.ContentSectionIDSpecified Then 
        itemValue = cont_sect.ContentSectionID.ToString()
        itemText = cont_sect.Format(BaseContentSectionsTable.SectionName)
      End If
  
      li = New ListItem(itemText, itemValue)
      Me.ContentSection.Items.Add(li)
    Next cont_sect
  
    ' Set the selected value.
      ' See if the value is already in the list, if not, create it and set it as selected.
      If selectedValue IsNot Nothing AndAlso selectedValue.Trim <> "" AndAlso 
        MiscUtils.SetSelectedValue(Me.ContentSection, selectedValue) = False AndAlso
        MiscUtils.SetSelectedValue(Me.ContentSection, BaseContentUnitDefinitionTable.ContentSection.Format(selectedValue)) = False Then
        ' A stored value not among the loaded rows, for example one outside the first maxItems, is
        ' added so it still shows and stays selected. Both the raw and the formatted value are
        ' tried first.
        Dim formattedValue As String = BaseContentUnitDefinitionTable.ContentSection.Format(selectedValue)
        Dim newItem As ListItem = New ListItem(formattedValue, selectedValue)
        newItem.Selected = True
        ' Inserted at index 0 before "Please Select" is also inserted at 0. The final order is
        ' "Please Select", this item, then the loaded rows.
        Me.ContentSection.Items.Insert(0, newItem)
      End If
    ' Add the "Please Select" item at the top of the list.
    Me.ContentSection.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))
  
    
  End Sub    

  ''' <summary>
  ''' Define the filter to use for filling the ContentUnitTypeDropDownList list
  ''' </summary>
  Public Overridable Function CreateWhereClause_ContentUnitTypeDropDownList() As WhereClause
    Dim wc As WhereClause = New WhereClause()
    Return wc
  End Function


  ''' <summary>
  ''' This method populates the ContentUnitTypeDropDownList control with  
  ''' data from the database.
  ''' </summary>
  Protected Overridable  Sub PopulateContentUnitTypeDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer) 
    
    ' Setup the WHERE clause and ORDER BY clause.
    Dim wc As WhereClause = Me.CreateWhereClause_ContentUnitTypeDropDownList()
    Dim orderByClause As OrderBy = New OrderBy(false, true)
  
    orderByClause.Add(BaseContentUnitTypesTable.ContentUnitType, OrderByItem.OrderDir.Asc)
        
      ' Create the list item object instance.
      Me.ContentUnitType.Items.Clear()
      
    Dim itemValue, itemText As String
    Dim li As ListItem
  
    ' Load the data from the database and loop thru the items.
    For Each cont_unitType As CMSPro.Business.ContentUnitTypesRecord In BaseContentUnitTypesTable.GetRecords(wc, orderByClause , 0, maxItems)      
      ' Create the item and add to the list.
      itemValue = Nothing
      itemText = Nothing
      If cont_unitType.ContentUnitTypeIDSpecified Then 
        itemValue = cont_unitType.ContentUnitTypeID.ToString()
        itemText = cont_unitType.Format(BaseContentUnitTypesTable.ContentUnitType)
      End If
  
      li = New ListItem(itemText, itemValue)
      Me.ContentUnitType.Items.Add(li)
    Next cont_unitType
  
    ' Set the selected value.
      ' See if the value is already in the list, if not, create it and set it as selected.
      If selectedValue IsNot Nothing AndAlso selectedValue.Trim <> "" AndAlso 
        MiscUtils.SetSelectedValue(Me.ContentUnitType, selectedValue) = False AndAlso
        MiscUtils.SetSelectedValue(Me.ContentUnitType, BaseContentUnitDefinitionTable.ContentUnitType.Format(selectedValue)) = False Then
        ' Same rule as the section list: a value missing from the loaded rows is added and
        ' selected.
        Dim formattedValue As String = BaseContentUnitDefinitionTable.ContentUnitType.Format(selectedValue)
        Dim newItem As ListItem = New ListItem(formattedValue, selectedValue)
        newItem.Selected = True
        Me.ContentUnitType.Items.Insert(0, newItem)
      End If
    ' Add the "Please Select" item at the top of the list.
    Me.ContentUnitType.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))
  
    
  End Sub    

  ''' <summary>
  ''' Define the filter to use for filling the OrderByDropDownList list
  ''' </summary>
  Public Overridable Function CreateWhereClause_OrderByDropDownList() As WhereClause
    Dim wc As WhereClause = New WhereClause()
    Return wc
  End Function


  ''' <summary>
  ''' This method populates the OrderByDropDownList control with  
  ''' data from the database.
  ''' </summary>
  Protected Overridable  Sub PopulateOrderByDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer) 
    
    ' Setup the WHERE clause and ORDER BY clause.
    Dim wc As WhereClause = Me.CreateWhereClause_OrderByDropDownList()
    Dim orderByClause As OrderBy = New OrderBy(false, true)
  
    orderByClause.Add(BaseContentOrderTable.OrderByText, OrderByItem.OrderDir.Asc)
        
      ' Create the list item object instance.
      Me.OrderBy.Items.Clear()
      
    Dim itemValue, itemText As String
    Dim li As ListItem
  
    ' Load the data from the database and loop thru the items.
    For Each cont_order As CMSPro.Business.ContentOrderRecord In BaseContentOrderTable.GetRecords(wc, orderByClause , 0, maxItems)      
      ' Create the item and add to the list.
      itemValue = Nothing
      itemText = Nothing
      If cont_order.OrderByIDSpecified Then 
        itemValue = cont_order.OrderByID.ToString()
        itemText = cont_order.Format(BaseContentOrderTable.OrderByText)
      End If
  
      li = New ListItem(itemText, itemValue)
      Me.OrderBy.Items.Add(li)
    Next cont_order
  
    ' Set the selected value.
      ' See if the value is already in the list, if not, create it and set it as selected.
      If selectedValue IsNot Nothing AndAlso selectedValue.Trim <> "" AndAlso 
        MiscUtils.SetSelectedValue(Me.OrderBy, selectedValue) = False AndAlso
        MiscUtils.SetSelectedValue(Me.OrderBy, BaseContentUnitDefinitionTable.OrderBy.Format(selectedValue)) = False Then
        ' Same rule as the section list: a value missing from the loaded rows is added and
        ' selected.
        Dim formattedValue As String = BaseContentUnitDefinitionTable.OrderBy.Format(selectedValue)
        Dim newItem As ListItem = New ListItem(formattedValue, selectedValue)
        newItem.Selected = True
        Me.OrderBy.Items.Insert(0, newItem)
      End If
    ' Add the "Please Select" item at the top of the list.
    Me.OrderBy.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))
  
    
  End Sub    
  ''' <summary>
  ''' This 'set' method is called when the item is selected in the list control.
  ''' </summary>
  ''' <remarks>
  ''' This method should be customized to provide any additional processing
  ''' required when the items is selected.
  ''' Alternatively, the data from the control can be processed when the 
  ''' record is later saved/commited.
  ''' </remarks>
  Protected Overridable Sub ContentSection_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs) 
    ' Get the value from the UI and verify that it is selected.
    Dim tmpStr As String = CType(MiscUtils.GetValueSelectedPageRequest(Me.ContentSection), String)
    ' An empty selection needs no work; "Please Select" and other items stay as they are.
    If tmpStr Is Nothing OrElse tmpStr.Trim() = "" Then
      Return
    End If

      ' Try to set the value in the list control.
      If (False = MiscUtils.SetSelectedValue(Me.ContentSection, tmpStr)) AndAlso
      (False = MiscUtils.SetSelectedValue(Me.ContentSection, BaseContentUnitDefinitionTable.ContentSection.Format(tmpStr))) Then
        ' Unable to set the selected value, so create a new item and mark it selected.
        Dim itemText As String = BaseContentUnitDefinitionTable.ContentSection.Format(tmpStr)
        ' Keeps the posted value selectable when it is missing from the current items, for example
        ' after the list was rebuilt with fewer rows.
        Dim newItem As ListItem = New ListItem(itemText, tmpStr)
        newItem.Selected = True

          ' Add the new item at the beginning of the list.
          Me.ContentSection.Items.Insert(0, newItem)
        
      End If

  End Sub    
  ''' <summary>
  ''' This 'set' method is called when the item is selected in the list control.
  ''' </summary>
  ''' <remarks>
  ''' This method should be customized to provide any additional processing
  ''' required when the items is selected.
  ''' Alternatively, the data from the control can be processed when the 
  ''' record is later saved/commited.
  ''' </remarks>
  Protected Overridable Sub ContentUnitType_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs) 
    ' Get the value from the UI and verify that it is selected.
    Dim tmpStr As String = CType(MiscUtils.GetValueSelectedPageRequest(Me.ContentUnitType), String)
    If tmpStr Is Nothing OrElse tmpStr.Trim() = "" Then
      Return
    End If

      ' Try to set the value in the list control.
      If (False = MiscUtils.SetSelectedValue(Me.ContentUnitType, tmpStr)) AndAlso
      (False = MiscUtils.SetSelectedValue(Me.ContentUnitType, BaseContentUnitDefinitionTable.ContentUnitType.Format(tmpStr))) Then
        ' Unable to set the selected value, so create a new item and mark it selected.
        Dim itemText As String = BaseContentUnitDefinitionTable.ContentUnitType.Format(tmpStr)
        Dim newItem As ListItem = New ListItem(itemText, tmpStr)
        newItem.Selected = True

          ' Add the new item at the beginning of the list.
          Me.ContentUnitType.Items.Insert(0, newItem)
        
      End If

  End Sub    
  ''' <summary>
  ''' This 'set' method is called when the item is selected in the list control.
  ''' </summary>
  ''' <remarks>
  ''' This method should be customized to provide any additional processing
  ''' required when the items is selected.
  ''' Alternatively, the data from the control can be processed when the 
  ''' record is later saved/commited.
  ''' </remarks>
  Protected Overridable Sub OrderBy_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs) 
    ' Get the value from the UI and verify that it is selected.
    Dim tmpStr As String = CType(MiscUtils.GetValueSelectedPageRequest(Me.OrderBy), String)
    If tmpStr Is Nothing OrElse tmpStr.Trim() = "" Then
      Return
    End If

      ' Try to set the value in the list control.
      If (False = MiscUtils.SetSelectedValue(Me.OrderBy, tmpStr)) AndAlso
      (False = MiscUtils.SetSelectedValue(Me.OrderBy, BaseContentUnitDefinitionTable.OrderBy.Format(tmpStr))) Then
        ' Unable to set the selected value, so create a new item and mark it selected.
        Dim itemText As String = BaseContentUnitDefinitionTable.OrderBy.Format(tmpStr)
        Dim newItem As ListItem = New ListItem(itemText, tmpStr)
        newItem.Selected = True

          ' Add the new item at the beginning of the list.
          Me.OrderBy.Items.Insert(0, newItem)
        
      End If

  End Sub    

#End Region  

#Region "Section 1.2: Component Properties"

    ''' <summary>
    ''' Indicates if the current user interface state is for a new record or an existing record.
    ''' </summary>
    ''' <remarks>
    ''' Implemented to control the behavior of button event handler depending on the
    ''' state of the UI
    ''' </remarks>
    Public Overridable Property IsNewRecord() As Boolean
        Get
            Return Me._IsNewRecord
        End Get
        Set(ByVal value As Boolean)
            Me._IsNewRecord = value
        End Set
    End Property

    ''' <summary>
    ''' The DataChanged property is set to True when a record is changed in the database.
    ''' </summary>
    ''' <remarks>
    ''' The Control.PreRender event checks the value of this property to determine 
    ''' whether the Control.DataBind method should be called.
    ''' </remarks>
    Public Overridable Property DataChanged() As Boolean
        Get
            Return _DataChanged
        End Get
        Set(ByVal value As Boolean)
            _DataChanged = value
        End Set
    End Property

    Public Overridable Property ResetData() As Boolean
        Get
            Return _ResetData
        End Get
        Set(ByVal value As Boolean)
            _ResetData = value
        End Set
    End Property
    ''' <summary>
    ''' Record Unique Identifier is used to track the current record that the control is
    ''' working.  The identifier is formed by adding the Primary Keys of the record creating
    ''' a string separated </summary>
    Public Property RecordUniqueId() As String
        Get
            ' Kept in view state under a fixed key so it survives postbacks. DataSource itself is
            ' held only for the current request.
            Return CType(Me.ViewState("BaseContentUnitDefinitionRecordControl_Rec"), String)
        End Get
        Set(ByVal value As String)
            Me.ViewState("BaseContentUnitDefinitionRecordControl_Rec") = value
        End Set
    End Property

    ''' <summary>
    ''' Current Data Source for the Control.
    ''' </summary>
    Public Property DataSource() As ContentUnitDefinitionRecord
        Get
            Return _DataSource
        End Get
        Set(ByVal value As ContentUnitDefinitionRecord)
            _DataSource = value
        End Set
    End Property
    Public Overridable Property CheckSum() As String
        Get
            Return _checkSum
        End Get
        Set(ByVal value As String)
            _checkSum = value
        End Set
    End Property

    Public Property TotalPages() As Integer
        Get
            Return _TotalPages
        End Get
        Set(ByVal value As Integer)
            _TotalPages = value
        End Set
    End Property

    Public Property PageIndex() As Integer
        Get
            Return _PageIndex
        End Get
        Set(ByVal value As Integer)
            _PageIndex = value
        End Set
    End Property

    Public Property DisplayLastPage() As Boolean
        Get
            Return _DisplayLastPage
        End Get
        Set(ByVal value As Boolean)
            _DisplayLastPage = value
        End Set
    End Property

    ' ContentSection Field
    Public ReadOnly Property ContentSection() As DropDownList 
        Get
            ' Found by ID on every access. The markup must contain a control with this ID and of
            ' this type, or the cast fails.
            Return CType(MiscUtils.FindControlRecursively(Me, "ContentSection"), DropDownList)
        End Get
    End Property
     
    ' ContentSectionLabel Field
    Public ReadOnly Property ContentSectionLabel() As Literal 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "ContentSectionLabel"), Literal)
        End Get
    End Property
     
    ' ContentUnitDefinitionTitle Field
    Public ReadOnly Property ContentUnitDefinitionTitle() As Literal 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "ContentUnitDefinitionTitle"), Literal)
        End Get
    End Property
     
    ' ContentUnitDescription Field
    Public ReadOnly Property ContentUnitDescription() As TextBox 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "ContentUnitDescription"), TextBox)
        End Get
    End Property
     
    ' ContentUnitDescriptionLabel Field
    Public ReadOnly Property ContentUnitDescriptionLabel() As Literal 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "ContentUnitDescriptionLabel"), Literal)
        End Get
    End Property
     
    ' ContentUnitType Field
    Public ReadOnly Property ContentUnitType() As DropDownList 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "ContentUnitType"), DropDownList)
        End Get
    End Property
     
    ' ContentUnitTypeLabel Field
    Public ReadOnly Property ContentUnitTypeLabel() As Literal 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "ContentUnitTypeLabel"), Literal)
        End Get
    End Property
     
    ' IndexPageLocation Field
    Public ReadOnly Property IndexPageLocation() As TextBox 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "IndexPageLocation"), TextBox)
        End Get
    End Property
     
    ' IndexPageLocationLabel Field
    Public ReadOnly Property IndexPageLocationLabel() As Literal 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "IndexPageLocationLabel"), Literal)
        End Get
    End Property
     
    ' OrderBy Field
    Public ReadOnly Property OrderBy() As DropDownList 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "OrderBy"), DropDownList)
        End Get
    End Property
     
    ' OrderByLabel Field
    Public ReadOnly Property OrderByLabel() As Literal 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "OrderByLabel"), Literal)
        End Get
    End Property
     
    ' StoryPageLocation Field
    Public ReadOnly Property StoryPageLocation() As TextBox 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "StoryPageLocation"), TextBox)
        End Get
    End Property
     
    ' StoryPageLocationLabel Field
    Public ReadOnly Property StoryPageLocationLabel() As Literal 
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "StoryPageLocationLabel"), Literal)
        End Get
    End Property
     

#End Region  

#Region "Section 1.3: Component Methods for Base Classes"

  ''' <summary>
  ''' Returns the URL with tokens replaced by properties of the current 
  ''' record or its related records.
  ''' </summary>
  ''' <example>
  ''' Here is a sample call to this function.
  ''' <code>
  ''' Public sub GotoDetailsPage()
  '''   Navigation.Redirect( ModifyRedirectUrl("Details.aspx?Rec={ItemID}", "") )
  ''' End sub
  ''' </code>
  ''' </example>
  Public Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
    Dim ctx As CMSPro.Business.ContentUnitDefinitionRecord = Nothing
    ' retrieve the record
    Try
      ' Any failure while getting the record is swallowed here, and ctx stays Nothing.
      ctx = Me.GetRecord()  
    Catch
    End Try

    ' Tokens in braces are replaced from the record, so a URL containing "{" cannot be built
    ' without one.
    If ctx Is Nothing AndAlso url.IndexOf("{") >= 0 Then
     ' Localization.
      Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
    End If

    Return ModifyRedirectUrl(url, arg, ctx, bEncrypt)
  End Function

  
  ''' <summary>
  ''' Get the associated record based on the information in the record container.
  ''' </summary>
  ''' <remarks>
  ''' If a record exists in the DataSource, return that, 
  ''' otherwise create a new DataSource and return that.
  ''' </remarks>
  ''' <returns></returns>
  Public Function GetRecord() As CMSPro.Business.ContentUnitDefinitionRecord
    If (Not Me.DataSource Is Nothing) Then
      Return Me.DataSource
    End If
    ' The new record is returned but not stored in DataSource.
    Return New CMSPro.Business.ContentUnitDefinitionRecord()
  End Function

    Public Shadows ReadOnly Property Page() As BaseApplicationPage
        Get
            ' Throws an InvalidCastException when the hosting page is not a BaseApplicationPage.
            Return CType(MyBase.Page, CMSPro.UI.BaseApplicationPage)
        End Get
    End Property
  
#End Region


End Class

#End Region
  
End Namespace
