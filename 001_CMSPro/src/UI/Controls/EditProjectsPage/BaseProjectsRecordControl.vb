#Region "Imports statements"

Imports System.Web
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Utils
Imports CMSPro.Business
Imports CMSPro.UI

#End Region

Namespace UI.Controls.EditProjectsPage

''' <summary>
''' Edit panel for one Projects record. The record key and checksum are kept in view state, so
''' postbacks reload the same record and can detect edits made by others.
''' </summary>
Public Class BaseProjectsRecordControl
  Inherits BaseApplicationRecordControl

    Private _IsNewRecord As Boolean = True
    Private _DataChanged As Boolean = false
    Private _ResetData As Boolean = false
    Private _DataSource As ProjectsRecord
  
#Region "Event Handlers"

        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles MyBase.Init
    End Sub

    Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load
    End Sub

#End Region

#Region "Helper Functions"

    ''' <summary>
    ''' A key already stored from an earlier bind takes precedence over the query string. With no
    ''' usable where clause, an empty new record is used, so a later save inserts.
    ''' </summary>
    Public Overridable Sub LoadData()
    ' Load all data in the record and initialize the controls on this interface
        If Not RecordUniqueId Is Nothing AndAlso RecordUniqueId.Trim() <> ""
            Me.DataSource = ProjectsTable.GetRecord(Me.RecordUniqueId, True)
            Exit Sub
        End If

        Dim wc As WhereClause = Me.CreateWhereClause()
        If wc Is Nothing OrElse Not wc.RunQuery Then
            Me.DataSource = new ProjectsRecord()            
            Exit Sub
        End If
        
            ' Load the selected Record from the database
            Dim recList As ProjectsRecord() = ProjectsTable.GetRecords(wc, Nothing, 0, 2)
            If recList.Length = 0 Then
                Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
            End If

            ' The first match is fetched again by its own key.
            Me.DataSource = ProjectsTable.GetRecord(recList(0).GetID().ToXmlString(), true)


    End Sub
    
    
    Public overrides Sub DataBind()
    ' The DataBind method binds the user interface controls to the values from the 
    ' database record.  By calling the Control.DataBind method of each of the user
    ' interface controls, we bind them to the data source specified on the page
    ' layout (tsx) file.
        MyBase.DataBind()

        ' Make sure that the DataSource is initialized.
        If Me.DataSource Is Nothing Then
            Return
        End If
        
        ' Check to set the initial Checksum value, unless it already has a value
        ' from the UI.
        If Not DataSource.GetCheckSumValue() Is Nothing
			if CheckSum Is Nothing OrElse CheckSum.Trim() = "" Then
	            CheckSum = DataSource.GetCheckSumValue().Value
			End If
        End If


        ' For each column control, set the field value into the text box, label, 
        ' check box or list depending on the data type.

        

        If Me.DataSource.ProjectNameSpecified Then
            Dim formattedValue As String = Me.DataSource.Format(ProjectsTable.ProjectName)
            ProjectName.Text = formattedValue
        Else
            ' Set the control to its default value (this is usually the 
            ' value set in the the database table definition.
            ProjectName.Text = ProjectsTable.ProjectName.Format(ProjectsTable.ProjectName.DefaultValue)
        End If

        If Me.DataSource.ProjectURLSpecified Then
            Dim formattedValue As String = Me.DataSource.Format(ProjectsTable.ProjectURL)
            ProjectURL.Text = formattedValue
        Else
            ' Set the control to its default value (this is usually the 
            ' value set in the the database table definition.
            ProjectURL.Text = ProjectsTable.ProjectURL.Format(ProjectsTable.ProjectURL.DefaultValue)
        End If


        ' A record not yet in the database stays new. For a stored record, the key is kept so that
        ' postbacks and Delete act on it.
        IsNewRecord = True
        If Me.DataSource.IsCreated Then
            IsNewRecord = False

            RecordUniqueId = Me.DataSource.GetID.ToXmlString()        
        End If

    End Sub

    ''' <summary>
    ''' The order matters. LoadData brings fresh database values. Their checksum is compared with
    ''' the one carried by the page, and only then does GetUIData overwrite the fields. No check is
    ''' made when CheckSum is Nothing.
    ''' </summary>
    Public Overridable Sub SaveData()
    ' The SaveData method is called by the Save_Click handler or can be called
    ' by custom event handlers.  It perform the steps to (insert or update) and save
    ' a record to the database.  
    
        LoadData() ' Load the object from the database

        ' error if the record was updated by someone else (check sum ws used
        ' instead of the timestamp field, because the timestamp would be
        ' different if the user selects to override the column value in the
        ' UI.
        If Not Me.DataSource.GetCheckSumValue() Is Nothing AndAlso CheckSum IsNot Nothing AndAlso CheckSum <> Me.DataSource.GetCheckSumValue().Value Then
            Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
        End If
        ' Validate the data before saving
        Validate()
        GetUIData() ' Get the data from the UI into the DataSource
        
        
        
        ' An unchanged form writes nothing.
        If Me.DataSource.IsAnyValueChanged Then
            ' Save the record, also causes the events to be surfaced in the Process() method
            Me.DataSource.Save()
        End If
          
        ' Set DataChanged to True so that the object is not loaded again in the 
        ' Databind, which would reset the value of the CheckSumRecord.
        Me.DataChanged = True
        ' Set ResetData to True so that the object is loaded on the PreRender only if 
        ' some other action would refresh the data.
        Me.ResetData = True

        ' Clearing the checksum lets the next DataBind take the checksum of the newly saved
        ' record.
        CheckSum = ""

        
    End Sub
    
    ''' <summary>
    ''' Text from the boxes is parsed into the record fields using each column's rules.
    ''' </summary>
    Public Overridable Sub GetUIData()
    ' Get the data from the UI Controls into the DataSource object.
        
            

        Me.DataSource.Parse(ProjectName.Text, ProjectsTable.ProjectName)
        Me.DataSource.Parse(ProjectURL.Text, ProjectsTable.ProjectURL)


    End Sub
    
    ''' <summary>
    ''' The Projects query value is required, and a missing or blank value raises an error. It may
    ''' be an XML key or a plain ProjectID value. The shared table's InnerFilter is cleared first so
    ''' that no earlier filter narrows the lookup.
    ''' </summary>
    Public Overridable Function CreateWhereClause() As WhereClause
    ' Create a where clause for the primary key of this table.  
    
        ProjectsTable.Instance.InnerFilter = Nothing
        Dim wc As WhereClause = New WhereClause()
  
        ' Using the ParamName query string value.  
        Dim paramProjectsValue As String = Me.Page.Request.QueryString("Projects")
        If paramProjectsValue Is Nothing OrElse paramProjectsValue.Trim() = "" Then
            Throw New Exception( Page.GetResourceValue("Err:UrlParamMissing", "CMSPro").Replace("{URL}", "Projects") )
        End If
        ' The raw query value is kept in session as SelectedID.
        HttpContext.Current.Session("SelectedID") = paramProjectsValue
        
        If KeyValue.IsXmlKey(paramProjectsValue) Then
            Dim pkProjects As KeyValue = KeyValue.XmlToKey(paramProjectsValue)
            wc.iAND(ProjectsTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo, pkProjects.GetColumnValue(ProjectsTable.ProjectID).ToString())
        Else
            ' It's an error if paramProjectsValue had a value, but
            ' it could not be parsed into a primary key
            wc.iAND(ProjectsTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo, paramProjectsValue)
        End If
        Return wc
    End Function
    
    ''' <summary>
    ''' Returns a where clause with no conditions.
    ''' </summary>
    Public Overridable Function CreateWhereClause(ByVal searchText As String, 
	   ByVal fromSearchControl As String, 
	   ByVal AutoTypeAheadSearch As String, 
	   ByVal AutoTypeAheadWordSeparators As String) As WhereClause
        ProjectsTable.Instance.InnerFilter = Nothing
        Dim wc As WhereClause = New WhereClause()
        
        Dim applicationRelatvieVirtualPath As String = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"), String)

        Return wc
	End Function

	''' <summary>
	''' Shortens resultItem to about columnLength characters around the match for prefixText,
	''' marking cuts with "...". It adds the result to resultList unless it is already there.
	''' Returns True only when an item was added.
	''' </summary>
	Public Overridable Function FormatSuggestions( ByVal prefixText As String, _
		ByVal resultItem As String, _
		ByVal columnLength As Integer, _
		ByVal AutoTypeAheadDisplayFoundText As String, _
		ByVal autoTypeAheadSearch As String, _
		ByVal AutoTypeAheadWordSeparators As String, _
		ByVal resultList As ArrayList) As Boolean
			' Case-insensitive position of the match; -1 when absent.
			Dim startingIndex As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
			Dim newResultItem As String = ""
			Dim addItemToList As Boolean = false
			
			'checking for searchtype
			Dim wordStartingIndex As Boolean = false
			Dim startingIndexObtained As Boolean = false
			
			' In word-start mode, a match that is not at position 0 counts only when it follows a
			' separator from AutoTypeAheadWordSeparators.
			If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And Not startingIndex = 0 Then
					'checking for the word that startswith searchstring
					Select Case true
						Case Else
						   'applying regular exp
							Dim regExp As Global.System.Text.RegularExpressions.Regex = new Global.System.Text.RegularExpressions.Regex(AutoTypeAheadWordSeparators + Global.System.Text.RegularExpressions.Regex.Escape(prefixText), Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
							'catch the word starting index
							If regExp.IsMatch(resultItem)
								startingIndex = regExp.Match(resultItem).Index
								wordStartingIndex = True
							End If
							
							If Not resultItem.Chars(startingIndex).ToString() = " "
								'checking some more...
								Dim spacesRegExp As Global.System.Text.RegularExpressions.Regex = new Global.System.Text.RegularExpressions.Regex("\S*" + AutoTypeAheadWordSeparators + Global.System.Text.RegularExpressions.Regex.Escape(prefixText), Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
								If spacesRegExp.IsMatch(resultItem) Then
									startingIndex = spacesRegExp.Match(resultItem).Index
									wordStartingIndex = True
								End If	
							End If
							
					End Select
			End If
			
			'applying logic
			If startingIndex = 0 Or wordStartingIndex Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring")
				Select Case true
					Case StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring")
						'get the indexof the next nonalphanumeric character. if autoTypeAhead has search option to wordsthatstatswithsearchstring then find the next value which is space and starts with possible value w
						Dim regEx As Global.System.Text.RegularExpressions.Regex = new Global.System.Text.RegularExpressions.Regex("\S*" + Global.System.Text.RegularExpressions.Regex.Escape(prefixText), Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
						
						If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso regEx.IsMatch(resultItem)
							startingIndex = regEx.Match(resultItem).Index
							wordStartingIndex = True
							
						End If
						
						'if text(length - startingIndex) is lessthan the nonalphanumericindex then this is the new result
						If Len(resultItem) - startingIndex <= columnLength
							If startingIndex = 0 Then
								newResultItem = resultItem
							Else
								newResultItem = "..." + resultItem.Substring(startingIndex, Len(resultItem) - startingIndex)
							End If
						Else
							'in this case adding ... towards end of string
							If startingIndex = 0
								newResultItem = resultItem.Substring(startingIndex, columnLength - 3) + "..."
							Else
								newResultItem = "..." + resultItem.Substring(startingIndex, columnLength - 6) + "..."
							End If
						End If
						
					Case StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring")
						Select Case true
							Case Else
								' VB "/" divides as floating point and rounds half to even when
								' converted, so 25 gives 12 and 27 gives 14.
								Dim halfColumnLength As Integer = columnLength / 2
								If Len(resultItem) <= columnLength
									newResultItem = resultItem
								Else
									If startingIndex + Len(prefixText) = columnLength Then
										newResultItem = resultItem.Substring(0, columnLength) + "..."
									Else
									
										If Len(resultItem) - startingIndex < halfColumnLength
											newResultItem = "..."  + resultItem.Substring(Len(resultItem) - columnLength, columnLength)
										Else
											If startingIndex <= halfColumnLength
												newResultItem = resultItem.Substring(0, columnLength) + "..."
											Else
												' Example with length 100, columnLength 20 and match
												' at 50: characters 40 to 59 with "..." on both
												' sides. In this mode, markers are added on top of
												' columnLength.
												newResultItem = "..." + resultItem.Substring(startingIndex - halfColumnLength, columnLength) + "..."
											End If
										End If
									End If
								End If
						End Select
						
					' The cut is moved to the first whitespace after the match start, or to the
					' end of the text, so the shown text ends on the end of the matched word.
					Case StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring")
						Dim regEx As Global.System.Text.RegularExpressions.Regex = new Global.System.Text.RegularExpressions.Regex("\s", Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
						If regEx.IsMatch(resultItem, startingIndex + Len(prefixText))
							startingIndex = regEx.Match(resultItem, startingIndex + Len(prefixText)).Index
						Else
							startingIndex = resultItem.Length
						End If
						If startingIndex > Len(resultItem) 
							startingIndex = Len(resultItem)
						End If
						
						' Example with "red apple pie", prefix "app" and columnLength 20: the word
						' ends at 9, so the result is "red apple...".
						If startingIndex <= columnLength Then
							If startingIndex = Len(resultItem) Then
								newResultItem = resultItem.Substring(0, startingIndex)
							Else	
							    'in this case adding ... towards end of string
								newResultItem = resultItem.Substring(0, startingIndex)  + "..."
							End If
						Else
							If startingIndex = Len(resultItem)
								' Keeps the columnLength - 3 characters just before the word end.
								newResultItem = "..." + resultItem.Substring(startingIndex - (columnLength - 3), columnLength - 3)
							Else
								newResultItem = "..." + resultItem.Substring(startingIndex - (columnLength - 6), columnLength - 6) + "..."
							End If
						End If	
				End Select
				
				
				' Line-break trimming is measured from where the prefix sits in the shortened
				' text.
				Dim searchindex As Integer = newResultItem.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)
				
				' The first line break after the match ends the suggestion, so only the matched
				' line is shown. A trailing "..." is kept.
				Dim regEx2 As Global.System.Text.RegularExpressions.Regex = new Global.System.Text.RegularExpressions.Regex("(" + vbCrLf + "|" + vbLf + ")", Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
				Dim nonValidCharIndex As Integer = -1
				
				'checking frst nonvalid char index
				If regEx2.IsMatch(newResultItem, searchindex)
					nonValidCharIndex = regEx2.Match(newResultItem, searchindex).Index
				End If
				
				'if validchar is present as substring of text to be displayed then cut the string from that place else do nothing
				If nonValidCharIndex > -1
					If newResultItem.EndsWith("...")
						newResultItem = newResultItem.Substring(0, nonValidCharIndex) + "..."
					Else
						newResultItem = newResultItem.Substring(0, nonValidCharIndex)
					End If
				End If
				' Searching right to left from the match finds the last line break before it.
				' Everything up to and including that break is dropped, which is one character for
				' LF and two for CRLF.
				Dim regEx3 As Global.System.Text.RegularExpressions.Regex = new Global.System.Text.RegularExpressions.Regex("(" + vbCrLf + "|" + vbLf + ")", Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase OR Global.System.Text.RegularExpressions.RegexOptions.RightToLeft)
				Dim nonValidCharLastIndex As Integer = -1
				'checking last non valid char index
				If regEx3.IsMatch(newResultItem, searchindex)
					nonValidCharLastIndex = regEx3.Match(newResultItem, searchindex).Index
				End If
				
				If nonValidCharLastIndex > -1
					If newResultItem.StartsWith("...")
						newResultItem = "..." + newResultItem.Substring(nonValidCharLastIndex + regEx3.Match(newResultItem, searchindex).Length)
					Else
						newResultItem = newResultItem.Substring(nonValidCharLastIndex + regEx3.Match(newResultItem, searchindex).Length)
					End If
				End If		
				
				'add to the result list
				If newResultItem IsNot Nothing AndAlso Not resultList.Contains(newResultItem) Then
					resultList.Add(newResultItem)
					addItemToList = true
				End If	
				
			End If

			Return addItemToList
	End Function
	
    
    Public Overridable Sub Validate()
        'Any custom validation besides what is done by the form validator goes here
    End Sub
    
    ''' <summary>
    ''' A record never saved has nothing to delete. The key comes from RecordUniqueId, set in XML
    ''' form by DataBind.
    ''' </summary>
    Public Overridable Sub Delete()
    ' Deletes the selected record from the database.
        If Me.IsNewRecord Then
            Return
        End If

        'Any cleanup operations go here
        Dim pk As KeyValue = KeyValue.XmlToKey(RecordUniqueId)
        ProjectsTable.DeleteRecord(pk)
        
    End Sub
   
    ''' <summary>
    ''' Reloads and rebinds only when there is no page error and the page was refreshed, the data
    ''' changed, or a reset was requested. After a save, this shows the stored values and the new
    ''' checksum.
    ''' </summary>
    Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender

        ' The PreRender event is raised just before page is being rendered. At This point
        ' all the data entry controls have been instantiated so this is a good time to 
        ' initialize them.

        Try
            DbUtils.StartTransaction()
            If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                ' Since the data in the controls can potentially change during the loading
                ' of the page (in e.g. delete command handlers) or during another pre-render 
                ' handlers, not during the page load, we got the data late in the page life
                ' cycle, just before rendering. 

                ' The reload shows the stored record, so its checksum is taken again.
                Me.CheckSum = ""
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

#Region "State Management"

    ''' <summary>
    ''' Blank stored values leave the defaults in place, so IsNewRecord stays True.
    ''' </summary>
    Protected overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState)
        
        Dim isNewRecordText As String = CType(Me.ViewState("IsNewRecord"), String)
        If Not isNewRecordText Is Nothing AndAlso isNewRecordText.Trim <> "" Then
            Me.IsNewRecord = Boolean.Parse(isNewRecordText)
        End If
        
        Dim cs As String = CType(Me.ViewState("CheckSum"), String)
        If Not cs Is Nothing AndAlso cs.Trim <> "" Then
            Me.CheckSum = cs
        End If
    End Sub

    Protected Overrides Function SaveViewState() As Object
            ' These entries are set before the base call so that they are part of the saved state.
            Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
        Me.ViewState("CheckSum") = Me.CheckSum
        Return MyBase.SaveViewState()
    End Function

#End Region
    
#Region "Public Properties"

    Public Overridable Property IsNewRecord() As Boolean
        Get
            Return Me._IsNewRecord
        End Get
        Set(value As Boolean)
            Me._IsNewRecord = value
        End Set
    End Property

    Public Overridable Property DataChanged() As Boolean
        Get
            Return Me._DataChanged
        End Get
        Set(value As Boolean)
            Me._DataChanged = value
        End Set
    End Property

    Public Overridable Property ResetData() As Boolean
        Get
            Return Me._ResetData
        End Get
        Set(value As Boolean)
            Me._ResetData = value
        End Set
    End Property


    ''' <summary>
    ''' Kept in view state to survive postbacks. Holds the key in XML form.
    ''' </summary>
    Public Property RecordUniqueId() As String
        Get
            Return CType(Me.ViewState("BaseProjectsRecordControl_Rec"), String)
        End Get
        Set(value As String)
            Me.ViewState("BaseProjectsRecordControl_Rec") = value
        End Set
    End Property
    
    
    ''' <summary>
    ''' Not kept in view state, so it is Nothing on each postback until LoadData or a caller sets
    ''' it.
    ''' </summary>
    Public Property DataSource() As ProjectsRecord
        Get
            Return Me._DataSource
        End Get
        Set(value As ProjectsRecord)
            Me._DataSource = value
        End Set
    End Property
  
    Dim _checkSum As String
    Public Overridable Property CheckSum() As String
        Get
            Return Me._checkSum
        End Get
        Set(value As String)
            Me._checkSum = value
        End Set
    End Property
    
    
   Public Property TotalPages() As Integer
        Get
            Return Me._TotalPages
        End Get
        Set(value As Integer)
            Me._TotalPages = value
        End Set
    End Property
    Dim _TotalPages As Integer
    
    Public Property PageIndex() As Integer
        Get
            Return Me._PageIndex
        End Get
        Set(value As Integer)
            Me._PageIndex = value
        End Set
    End Property
    Dim _PageIndex As Integer

    ' This is a flag that will be set depending on whether the calling page
    ' wants to display the last page or not. Used by the Projects 
    ' Table control.
    Public Property DisplayLastPage() As Boolean
        Get
            Return Me._DisplayLastPage
        End Get
        Set(value As Boolean)
            Me._DisplayLastPage = value
        End Set
    End Property
    Dim _DisplayLastPage As Boolean
#End Region
    

#Region "Convenience methods to get field names"

	' This is a shortcut to the UI control
    Public ReadOnly Property ProjectName() As System.Web.UI.WebControls.TextBox
        Get
            ' Looked up by ID on every access, not cached.
            Return CType(MiscUtils.FindControlRecursively(Me, "ProjectName"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property ProjectNameLabel() As System.Web.UI.WebControls.Literal
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "ProjectNameLabel"), System.Web.UI.WebControls.Literal)
        End Get
    End Property

    Public ReadOnly Property ProjectsTitle() As System.Web.UI.WebControls.Literal
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "ProjectsTitle"), System.Web.UI.WebControls.Literal)
        End Get
    End Property

    Public ReadOnly Property ProjectURL() As System.Web.UI.WebControls.TextBox
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "ProjectURL"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property ProjectURLLabel() As System.Web.UI.WebControls.Literal
        Get
            Return CType(MiscUtils.FindControlRecursively(Me, "ProjectURLLabel"), System.Web.UI.WebControls.Literal)
        End Get
    End Property
    
#End Region

#Region "Get the Data Record based on this UI"
    ' This region is used to optionally implement strongly typed GetRecord() function
    
    Public Overrides Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
        Dim rec As ProjectsRecord = Nothing
        ' A failure to get the record is ignored here. It becomes an error only when the URL has
        ' "{" placeholders that need record values.
        Try
            rec = Me.GetRecord()
        Catch
            ' we will harness an exception here since we are calling 
            ' PageCommandHandler for commands like MoveNext, etc
            ' That have nothing to do with the record
        End Try
        If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
        End If
        Return ModifyRedirectURL(url, arg, rec, bEncrypt)
    End Function

    ''' <summary>
    ''' Prefers the loaded record. Otherwise it loads by the stored key, and raises an error when
    ''' there is no key.
    ''' </summary>
    Public Function GetRecord() As ProjectsRecord
        If Not Me.DataSource Is Nothing
            Return Me.DataSource
        End If
        If RecordUniqueId Is Nothing
            Throw new Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
        End If
        Return ProjectsTable.GetRecord(RecordUniqueId, True)
        
    End Function
    
    Public Shadows ReadOnly Property Page() As BaseApplicationPage
        Get
            ' DirectCast raises InvalidCastException if the hosting page does not derive from
            ' BaseApplicationPage.
            Return DirectCast(MyBase.Page, BaseApplicationPage)
        End Get
    End Property

#End Region

End Class

End Namespace
