Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Text.RegularExpressions
Imports System.Web

Imports BaseClasses.Data
Imports BaseClasses.Utils

Imports CMSPro.Business

Namespace UI.Controls.AddProjectsPage

  
''' <summary>
''' The generated superclass for the <see cref="ProjectsRecordControl"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="ProjectsRecordControl"></see> class.
''' </remarks>
''' <seealso cref="ProjectsRecordControl"></seealso>
Public Class BaseProjectsRecordControl
        Inherits BaseApplicationRecordControl

#Region "Section 1: Public Properties"

        ''' <summary>
        ''' Starts True. DataBind clears it once the bound record exists in the database, and Delete
        ''' does nothing while it is True. It is kept across postbacks by SaveViewState and
        ''' LoadViewState.
        ''' </summary>
        Public Overridable Property IsNewRecord() As Boolean
            Get
                return _IsNewRecord
            End Get
            Set(ByVal value As Boolean)
                _IsNewRecord = value
            End Set
        End Property
        Dim _IsNewRecord As Boolean = True

        Public Overridable Property DataChanged() As Boolean
            Get
                return _DataChanged
            End Get
            Set(ByVal value As Boolean)
                _DataChanged = value
            End Set
        End Property
        Dim _DataChanged As Boolean = false

        Public Overridable Property ResetData() As Boolean
            Get
                return _ResetData
            End Get
            Set(ByVal value As Boolean)
                _ResetData = value
            End Set
        End Property
        Dim _ResetData As Boolean = false

        ''' <summary>
        ''' Holds the XML key string of the bound record. LoadData prefers it over the query string
        ''' so postbacks keep the same record, and Delete parses it to find the row.
        ''' </summary>
        Public Property RecordUniqueId() As String
            Get
                return CType(ViewState("BaseProjectsRecordControl_Rec"), String)
            End Get
            Set(ByVal value As String)
                ViewState("BaseProjectsRecordControl_Rec")= value
            End Set
        End Property
        
        Public Property DataSource() As CMSPro.Business.ProjectsRecord
            Get
                Return Me._DataSource
            End Get
            Set(ByVal value As CMSPro.Business.ProjectsRecord)
                Me._DataSource = value
            End Set
        End Property
        Private _DataSource As CMSPro.Business.ProjectsRecord
        
        ''' <summary>
        ''' Holds the checksum captured when the record was first shown. SaveData compares it with a
        ''' fresh load to detect edits by another user. It is kept across postbacks through view
        ''' state.
        ''' </summary>
        Public Overridable Property CheckSum() As String
            Get
                Return _checkSum
            End Get
            Set(ByVal value As String)
                _checkSum = value
            End Set
        End Property
        Dim _checkSum As String
        
        Public Property TotalPages() As Integer
			Get
				return _TotalPages
			End Get
			Set(value As Integer)
				_TotalPages = value
			End Set
		End Property
		Dim _TotalPages As Integer
        
        Public Property PageIndex() As Integer
			Get
				return _PageIndex
			End Get
			Set(value As Integer)
				_PageIndex = value
			End Set
		End Property
		Dim _PageIndex As Integer
        
        Public Property DisplayLastPage() As Boolean
			Get
				return _DisplayLastPage
			End Get
			Set(value As Boolean)
				_DisplayLastPage = value
			End Set
		End Property
		Dim _DisplayLastPage As Boolean


#End Region

#Region "Section 2: Component Properties"


    Public ReadOnly Property ProjectName() As System.Web.UI.WebControls.TextBox
        Get
            return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectName"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property ProjectNameLabel() As System.Web.UI.WebControls.Literal
        Get
            return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectNameLabel"), System.Web.UI.WebControls.Literal)
        End Get
    End Property

    Public ReadOnly Property ProjectsTitle() As System.Web.UI.WebControls.Literal
        Get
            return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectsTitle"), System.Web.UI.WebControls.Literal)
        End Get
    End Property

    Public ReadOnly Property ProjectURL() As System.Web.UI.WebControls.TextBox
        Get
            return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectURL"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property ProjectURLLabel() As System.Web.UI.WebControls.Literal
        Get
            return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectURLLabel"), System.Web.UI.WebControls.Literal)
        End Get
    End Property

#End Region

#Region "Section 3: Methods"

    Public Overrides Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
        ' Shortcircuit if there is no "{" character in the url, since otherwise this
        ' cause the GetRecord() call below to possibly throw an exception (if 
        ' the datasource isn't a record.)
        '

		Dim rec As CMSPro.Business.ProjectsRecord = Nothing
		Try
			rec = GetRecord()
		Catch ex As Exception
			' Do nothing if the GetRecord() call fails
		End Try
        ' GetRecord never returns Nothing, so rec is Nothing only when GetRecord threw. A URL
        ' without "{" goes on with a Nothing record.
        If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
            ' this is to detect binding syntax, if binding syntax is detected
            ' then only the exception will be thrown.

            Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
        End If

        Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
    End Function

    ''' <summary>
    ''' Never returns Nothing. When no data source is set, it returns an empty new record.
    ''' </summary>
    Public Function GetRecord() As CMSPro.Business.ProjectsRecord
        If DataSource IsNot Nothing Then
			return DataSource
		Else
			return new CMSPro.Business.ProjectsRecord()
		End If
    End Function

#End Region

#Region "Section 4: Public Members"

    Public ReadOnly Property Page() As BaseApplicationPage
        Get
            Return CType(MyBase.Page, BaseApplicationPage)
        End Get
    End Property

#End Region

#Region "Section 5: Event Handlers"

    Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

    End Sub

    Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender

        Try
            ' The transaction is always ended in Finally, even when LoadData or DataBind throws.
            ' The error then reaches the user as a script alert rather than an unhandled
            ' exception.
            DbUtils.StartTransaction()

            ' Reloads only when asked to: a page refresh, a save (DataChanged) or ResetData. It is
            ' skipped after an error so the user's typed values are not overwritten.
            If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                ' Load data from the database
                Me.LoadData()
				Me.DataBind()
            End If

        Catch ex As Exception
			' Report the error message to the end user
            MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
            DbUtils.EndTransaction()
        End Try
    End Sub

#End Region

#Region "Section 6: Generated Methods and Structures"

		
    Public Overridable Sub LoadData()
        ' Load data from the database:
        '   Load the record based on the record id or the WhereClause definition.
        
		If Me.RecordUniqueId IsNot Nothing AndAlso Me.RecordUniqueId.Trim() <> "" Then
            ' An id already held in view state wins over the address bar.
            Me.DataSource = BaseProjectsTable.GetRecord(Me.RecordUniqueId, True)
		Else
			Dim wc As WhereClause = CreateWhereClause()
			' With no "Projects" query value, a blank record is bound, which puts the form in add
			' mode.
			If wc Is Nothing OrElse Not wc.RunQuery Then
				Me.DataSource = New CMSPro.Business.ProjectsRecord()
				return
			End If

			' Retrieve the record from the database
			Dim recList() As CMSPro.Business.ProjectsRecord = BaseProjectsTable.GetRecords(wc, Nothing, 0, 2)
			' At most two rows are fetched and only the first is bound. No match is an error
			' rather than an empty form.
			If recList.Length = 0 Then
				Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
            End If
			
			
			Me.DataSource = CType(BaseRecord.Copy(recList(0), False), CMSPro.Business.ProjectsRecord)
		End If
        
    End Sub

	Public Overrides Sub DataBind()
		' The DataSource should be set before calling this method

		MyBase.DataBind()

		If Me.DataSource Is Nothing Then
			 return
		End If

		' Set the value CheckSum in the field so that it could be compared when trying to delete the record

        If Not Me.DataSource.GetCheckSumValue Is Nothing Then
			' Set only while empty, so later rebinds keep the checksum first shown to the user.
			' SaveData clears it after a save so the next bind takes the new value.
			If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
				Me.CheckSum = Me.DataSource.GetCheckSumValue.Value
			End If
		End If

        ' An unset field shows its column default, formatted the same way as a stored value.
        If Me.DataSource.ProjectNameSpecified Then
			Dim formattedValue As String = Me.DataSource.Format(BaseProjectsTable.ProjectName)
			Me.ProjectName.Text = formattedValue
        Else
            Me.ProjectName.Text = BaseProjectsTable.ProjectName.Format(BaseProjectsTable.ProjectName.DefaultValue)
        End If
        If Me.DataSource.ProjectURLSpecified Then
			Dim formattedValue As String = Me.DataSource.Format(BaseProjectsTable.ProjectURL)
			Me.ProjectURL.Text = formattedValue
        Else
            Me.ProjectURL.Text = BaseProjectsTable.ProjectURL.Format(BaseProjectsTable.ProjectURL.DefaultValue)
        End If
		' setup IsNewRecord flag

		Me.IsNewRecord = True
		' Only a record that exists gets an id. A new record leaves RecordUniqueId as it was and
		' IsNewRecord True.
		If Me.DataSource.IsCreated Then
			Me.IsNewRecord = False
			Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
        End If			
	End Sub


    Public Overridable Sub SaveData()
        'The PageIndex property should have been set if the parent Index page rendered This RecordControl.
        'Alternatively, you may set the PageIndex property manually to force the record to be saved at a different
        'index from the one where it was loaded, in situations where you are using multi-record save and 
        'moving to a different record.

        ' Load the original data so that AFTER UPDATE events can get the original data
        LoadData()
		' LoadData has just reloaded the current row. If its checksum differs from the one first
		' shown, someone else saved in between and the save stops. The check is skipped when
		' either checksum is missing.
		If Me.DataSource.GetCheckSumValue IsNot Nothing AndAlso Me.CheckSum IsNot Nothing AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue.Value Then
			Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
		End If

        ' Perform all the actions needed before saving the record
        Validate()

        ' Set data in the record
        GetUIData()

        ' Save the record to the database
        If Me.DataSource.IsAnyValueChanged Then
            ' No write happens when the parsed values match what was loaded.
            Me.DataSource.Save()
        End If

        
        ' No need to update the GUI since that's already done during the Validate method
        Me.DataChanged = True
        ' Both flags make PreRender reload and rebind the saved row.
        Me.ResetData = True

        ' Set the CheckSum to "" -- this is reset only if the data was initially loaded from database
        Me.CheckSum = ""

    End Sub

    Public Overridable Sub GetUIData()
            
        Dim hasCheckSumColumns As Boolean = False
        For Each column As BaseColumn in BaseProjectsRecord.TableUtils.TableDefinition.Columns
            If column.ColumnType = BaseColumn.ColumnTypes.CheckSum Then
                hasCheckSumColumns = True
            End If
        Next

        ' With a checksum column, the form values are parsed into a new record rather than the one
        ' just loaded.
        If hasCheckSumColumns Then
            ' Create a new instance of the record
            Me.DataSource = New CMSPro.Business.ProjectsRecord()
        End If

		Me.DataSource.Parse(Me.ProjectName.Text,BaseProjectsTable.ProjectName)
		Me.DataSource.Parse(Me.ProjectURL.Text,BaseProjectsTable.ProjectURL)
    End Sub


    Public Overridable Function CreateWhereClause() As WhereClause
    
        ' The shared table instance may carry a filter from an earlier caller. It is cleared so it
        ' cannot narrow this query.
        ProjectsTable.Instance.InnerFilter = Nothing
        Dim wc As WhereClause = New WhereClause()

		Dim selectedId As String = Me.Page.Request.QueryString("Projects")
        ' A missing or blank value returns Nothing, and LoadData then binds a blank record.
        If selectedId Is Nothing OrElse selectedId.Trim() = "" then
            Return Nothing
        End If
        HttpContext.Current.Session("SelectedID") = selectedId
        ' Accepts either an XML multi-part key or a bare ProjectID value.
        If KeyValue.IsXmlKey(selectedId) Then
			' This is a multi-part key, so create a key and set it into where clause
			Dim pk As KeyValue = KeyValue.XmlToKey(selectedId)

			wc.iAND(BaseProjectsTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo, pk.GetColumnValue(BaseProjectsTable.ProjectID).ToString())
        Else
			wc.iAND(BaseProjectsTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo, selectedId)
        End If
        Return wc
    End Function

    Public Overridable Function CreateWhereClause(searchText As String, fromSearchControl As String, AutoTypeAheadSearch As String, AutoTypeAheadWordSeparators As String) As WhereClause

        ProjectsTable.Instance.InnerFilter = Nothing
        Dim wc As WhereClause = New WhereClause()

		Dim appRelativeVirtualPath As String = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"), String)

    Return wc
    End Function


    ''' <summary>
    ''' This function helps format all the values to be shown in the Suggestions list.
    ''' </summary>
    ''' <param name="resultItem">Table record item from the ResultSet</param>
    ''' <remarks></remarks>
    Public Overridable Function FormatSuggestions(prefixText As String, resultItem As String, columnLength As Integer, AutoTypeAheadDisplayFoundText As String, autoTypeAheadSearch As String, AutoTypeAheadWordSeparators As String, resultList As ArrayList) As Boolean
    
        ' Case-insensitive position of the prefix, or -1 when it is absent.
        Dim indexOfPrefixText As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))

        ' Variables to keep count of occurrences of a string
        Dim startIndex As Integer
        Dim result As String = ""
        Dim matchFound As Boolean = False
        Dim added As Boolean = False

        Dim regEx As Regex
        If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And indexOfPrefixText <> 0 Then
            regEx = New Regex(AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
            If regEx.IsMatch(resultItem) Then
                indexOfPrefixText = regEx.Match(resultItem).Index
                matchFound = True
            End If
            ' Make sure that we are not already at the beggining of the word
            If resultItem.Chars(indexOfPrefixText).ToString() <> " " Then
                regEx = New Regex("\S*" & AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                If regEx.IsMatch(resultItem) Then
                    indexOfPrefixText = regEx.Match(resultItem).Index
                    matchFound = True
                End If
            End If
        End If

        ' Only a match at the start, a word-start match, or "anywhere" mode is added. Everything
        ' else returns False.
        If indexOfPrefixText = 0 Or matchFound Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
            If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
                Dim matchBOFRegEx As Regex
                matchBOFRegEx = New Regex("\S*" & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
                    If matchBOFRegEx.IsMatch(resultItem) Then
                        indexOfPrefixText = matchBOFRegEx.Match(resultItem).Index
                        matchFound = True
                    End If
                End If

                ' Example: columnLength 10, "Project Alpha Site" (18 chars), match at 8. Since 18
                ' - 8 = 10, the result is "...Alpha Site".
                If Len(resultItem) - indexOfPrefixText <= columnLength Then
                    If indexOfPrefixText = 0 Then
                        result = resultItem
                    Else
                        result = "..." & resultItem.Substring(indexOfPrefixText, Len(resultItem) - indexOfPrefixText)
                    End If
                Else
                    If indexOfPrefixText = 0 Then
                        ' Example: columnLength 10 with the match at 0 gives "Project...", seven
                        ' characters plus the ellipsis.
                        result = resultItem.Substring(indexOfPrefixText, columnLength - 3) & "..."
                    Else
                        ' Leaves room for two ellipses, so the text is exactly columnLength long.
                        result = "..." & resultItem.Substring(indexOfPrefixText, columnLength - 6) & "..."
                    End If
                End If
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
                ' Half the width, rounded by CInt. For example, 20 gives 10 and 11 gives 6.
                Dim numberOfChars As Integer = CInt(columnLength / 2)
                If Len(resultItem) <= columnLength Then
                    result = resultItem
                ElseIf indexOfPrefixText + Len(prefixText) = columnLength Then
                    result = resultItem.Substring(0, columnLength) & "..."
                ElseIf Len(resultItem) - indexOfPrefixText < numberOfChars Then
                    result = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                ElseIf indexOfPrefixText <= numberOfChars Then
                    result = resultItem.Substring(0, columnLength) & "..."
                Else
                    ' Example: columnLength 20 with the match at 30 shows characters 20 to 39,
                    ' with ellipses on both sides.
                    result = "..." & resultItem.Substring(indexOfPrefixText - numberOfChars, columnLength) & "..."
                End If
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
                ' Moves the cut to the first whitespace after the matched text, which is the end of
                ' the matched word, or to the string end when there is none.
                Dim matchEOFRegEx As Regex = New Regex("\s", RegexOptions.IgnoreCase)
                If matchEOFRegEx.IsMatch(resultItem, indexOfPrefixText + Len(prefixText)) Then
                    indexOfPrefixText = matchEOFRegEx.Match(resultItem, indexOfPrefixText + Len(prefixText)).Index
                Else
                    indexOfPrefixText = resultItem.Length
                End If

                If indexOfPrefixText > Len(resultItem) Then
                    indexOfPrefixText = Len(resultItem)
                End If
                ' Example: "Alpha Site Plan" with the match at 0 cuts at 5 and gives "Alpha...".
                If indexOfPrefixText <= columnLength Then
                    If indexOfPrefixText = Len(resultItem) Then
                        result = resultItem.Substring(0, indexOfPrefixText)
                    Else
                        result = resultItem.Substring(0, indexOfPrefixText) & "..."
                    End If
                Else
                    If indexOfPrefixText = Len(resultItem) Then
                        ' Keeps the last columnLength - 3 characters before the cut, preceded by
                        ' the ellipsis.
                        result = "..." & resultItem.Substring(indexOfPrefixText - (columnLength - 3), columnLength - 3)
                    Else
                        result = "..." & resultItem.Substring(indexOfPrefixText - (columnLength - 6), columnLength - 6) & "..."
                    End If
                End If
            End If
            startIndex = result.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)

            ' Cuts at the first line break after the match so each suggestion is one line. A
            ' trailing ellipsis is kept.
            Dim endRegEx As Regex = New Regex("(" & vbCrLf & "|" & vbLf & ")", RegexOptions.IgnoreCase)
            Dim startIndexOfEndLine As Integer = -1
            If endRegEx.IsMatch(result, startIndex) Then
                startIndexOfEndLine = endRegEx.Match(result, startIndex).Index
            End If
            If startIndexOfEndLine > -1 Then
                If result.EndsWith("...") Then
                    result = result.Substring(0, startIndexOfEndLine) & "..."
                Else
                    result = result.Substring(0, startIndexOfEndLine)
                End If
            End If

            ' The right-to-left search finds the last line break before the match. Adding the
            ' match length skips that break, which is 2 characters for CR LF and 1 for LF.
            Dim startRegEx As Regex = New Regex("(" & vbCrLf & "|" & vbLf & ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
            Dim startIndexOfStartLine As Integer = -1
            If startRegEx.IsMatch(result, startIndex) Then
                startIndexOfStartLine = startRegEx.Match(result, startIndex).Index
            End If
            If startIndexOfStartLine > -1 Then
                If result.StartsWith("...") Then
                    result = "..." & result.Substring(startIndexOfStartLine + startRegEx.Match(result, startIndex).Length)
                Else
                    result = result.Substring(startIndexOfStartLine + startRegEx.Match(result, startIndex).Length)
                End If
            End If
            ' Duplicates are dropped. The function returns True only when this call added a new
            ' entry.
            If result IsNot Nothing AndAlso Not resultList.Contains(result) Then
                resultList.Add(result)
                added = True
            End If
        End If
        Return added
    End Function

    ''' <summary>
    ''' Performs custom validation.
    ''' </summary>
    ''' <remarks>This method is called before <c>GetUIData</c>.
    ''' Overriding this method allows a developer to perform
    '''  custom validation logic. To report a validation error condition, throw an Exception
    '''  object having the error message.
    ''' </remarks>
    Public Overridable Sub Validate()
        ' Add any validation rules in the derived class.

    End Sub

    ''' <summary>
    ''' Records never saved cannot be deleted. The key comes from RecordUniqueId, which DataBind
    ''' sets.
    ''' </summary>
    Public Overridable Sub Delete()
        If Me.IsNewRecord Then
            Return
        End If

        Dim pk As KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)

        
        BaseProjectsTable.DeleteRecord(pk)

    End Sub

    ''' <summary>
    ''' Empty stored values leave the defaults in place, so IsNewRecord stays True.
    ''' </summary>
    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState)

        Dim isNewRecordValue As String = CType(Me.ViewState("IsNewRecord"), String)
        If isNewRecordValue IsNot Nothing AndAlso isNewRecordValue.Trim <> "" Then
            Me.IsNewRecord = Boolean.Parse(isNewRecordValue)
        End If
        Dim myCheckSum As String = CType(Me.ViewState("CheckSum"), String)
        If myCheckSum IsNot Nothing AndAlso myCheckSum.Trim <> "" Then
            Me.CheckSum = myCheckSum
        End If
    End Sub

    Protected Overrides Function SaveViewState() As Object

        ' Written before the base call so they are included in the state it returns.
        Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
        Me.ViewState("CheckSum") = Me.CheckSum

        Return MyBase.SaveViewState()

    End Function

#End Region

End Class

End Namespace
