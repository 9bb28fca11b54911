Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Configuration
Imports System.Data.SqlClient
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

Namespace UI.Controls.ShowUserRolesPage


'
' This page-specific class contains All page-specific code. It is unlikely
' that you will need to modify anything other than the Event Handlers section. 
'
Public class BaseUserRolesRecordControl
        Inherits BaseApplicationRecordControl
#Region "Main Functions"
' NOTE *** DO NOT DELETE THE LINES OF CODE BELOW WITH '^^ -- they are
' In addition NOTE *** DO NOT MODIFY the signatures of, or write code in,
' the methods of the GUI class other than the
' 	Event Handler methods EXCEPT at the specifically commented places
' indicated below - if at all.                                           
'^^ INSERT POINT \[CodeGenStartRegion("UserRolesRecordControl")]
	' member variables used by public properties
    Private _IsNewRecord As Boolean = True
    ''' <summary>
    ''' These flags start False on every request because they are not kept in ViewState. SaveData
    ''' sets them and Control_PreRender reads them.
    ''' </summary>
    Private _DataChanged As Boolean = False
    Private _ResetData As Boolean = False
    
#End Region  

#Region "Event Handlers"

    ' This event handler is called when the control is initialized. Do any initialization needed for your
    ' user control here. Note that with respect to control properties, the parent page may not have yet initialized them, 
    ' so the control properties (e.g. Record data source) might not be initialized during this event.
Protected Overridable Sub Control_Init(sender As Object, e As System.EventArgs) _
        Handles MyBase.Init
    
                    ' Place your Control_Init code here.
                    AddHandler Me.UserRolesDialogEditButton.Click, AddressOf UserRolesDialogEditButton_Click
		    
        					' Handlers are attached in Init, before postback events are raised, so
        					' clicks on these links reach their handlers.
        					AddHandler Me.UserId1.Click, AddressOf UserId1_Click   
		    
        					AddHandler Me.ProjectID.Click, AddressOf ProjectID_Click   
		    
    
    End Sub

    ' This event handler is called when the values in the database need to be retrieved and set in the
    ' user interface. In most cases you will not need to modify this method. If you need to do something 
    ' special to set an user interface field to the desired value, set this value in the DataBind method
    ' of the associated web page. 
Protected Overridable Sub Control_Load(sender As Object, e As System.EventArgs) _
        Handles MyBase.Load

                        ' Place your Control_Load code here.
    	
    End Sub


    ' This method is called by the containing page to load the data from the data source into the 
    ' user interface. 
Public Overridable Sub LoadData() 

        ' In most cases, you will not need to modify this method.
        If Not Me.RecordUniqueId Is Nothing AndAlso Not Me.RecordUniqueId.Trim = "" Then
            ' A stored record id takes precedence. The where clause is not built, so the UserRoles
            ' query parameter is not needed once RecordUniqueId is set.
            Me.DataSource = UserRolesTable.GetRecord(Me.RecordUniqueId, True)
            Return
        End If

        ' The overload shown here either throws when the UserRoles parameter is missing or returns
        ' a clause. It never returns Nothing.
        Dim wc As WhereClause = Me.CreateWhereClause()
        If wc Is Nothing OrElse Not wc.RunQuery Then
            ' Initialize an empty instance of the Business Object to display a new record with default values
            ' Note: the user control must only execute queries if the WHERE clause has been defined: 
            ' When AutoTypeAheadSearch property is set to true in the Search Control, the user control should
            ' NOT display any records, unless the user has entered some search text and it has been mapped into
            ' the Where Clause of the control. For all other scenarios, the record controls just displays the 
            ' record that is defined by RecordUniqueId.
            Me.DataSource = New UserRolesRecord
        Else
            ' At most two rows are read, from page 0 with a page size of 2 and no sort order. Only
            ' the first is used.
            Dim recList As UserRolesRecord() = UserRolesTable.GetRecords(wc, Nothing, 0, 2)  

            ' No match for the key in the page address ends loading with a localized error instead
            ' of showing a blank record.
            If recList.Length = 0 Then
                ' This is an error - there must be at least one record in the database

                Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))

            End If

            ' The record is read again by its key string, so DataSource always comes from the same
            ' GetRecord call used for RecordUniqueId.
            Me.DataSource = UserRolesTable.GetRecord(recList(0).GetID.ToXmlString(), True)
        End If	

    End Sub

    ' This method is called by the containing page to copy the values of the record
    ' into the user interface controls.
Public Overrides Sub DataBind()
        ' The base DataBind runs first, even when there is no DataSource to copy.
        MyBase.DataBind()

        ' Make sure that the DataSource is initialized.
        If Me.DataSource Is Nothing Then
            Return
        End If

        ' Store the checksum. The checksum is used to
        ' ensure the record was not changed by another user.
        If Not Me.DataSource.GetCheckSumValue Is Nothing Then
            ' A checksum is taken only when none is held. The value restored from ViewState, which
            ' was read when the record was first shown, therefore survives later DataBind calls.
            ' SaveData clears it so the next bind picks up the value after the save.
            If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
                Me.CheckSum = Me.DataSource.GetCheckSumValue.Value
            End If
        End If

        If Me.DataSource.UserId0Specified Then
            Dim formattedValue As String = Me.DataSource.Format(UserRolesTable.UserId0)
            Me.UserId1.Text = formattedValue
        Else
            ' UserId0 is NULL in the database, so use the Default Value.
            Me.UserId1.Text = UserRolesTable.UserId0.Format(UserRolesTable.UserId0.DefaultValue)
        End If

        If Me.DataSource.RoleIDSpecified Then
            Dim formattedValue As String = Me.DataSource.Format(UserRolesTable.RoleID)
            ' The length is measured after HTML encoding, so each "&" counts as 5 characters
            ' ("&amp;"). For example, a 250-character result keeps its first 100 characters plus
            ' "...". A result of exactly 100 characters is shown whole.
            formattedValue = HttpUtility.HtmlEncode(formattedValue)
            If Not formattedValue Is Nothing Then
                Dim displayLength As Integer = Len(formattedValue)
                If displayLength > 100 Then
                    displayLength = 100
                End If
                If Len(formattedValue) > 100 Then
                    formattedValue = NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, displayLength))
                    formattedValue &= "..."
                End If
            End If
            Me.RoleID.Text = formattedValue
        Else
            ' RoleID is NULL in the database, so use the Default Value.
            Me.RoleID.Text = UserRolesTable.RoleID.Format(UserRolesTable.RoleID.DefaultValue)
        End If

        ' A Literal renders its text as is, so "&nbsp;" keeps the cell from collapsing when the
        ' role text is blank.
        If Me.RoleID.Text Is Nothing OrElse Me.RoleID.Text.Trim = "" Then
            Me.RoleID.Text = "&nbsp;"
        End If

        If Me.DataSource.ProjectIDSpecified Then
            Dim formattedValue As String = Me.DataSource.Format(UserRolesTable.ProjectID)
            Me.ProjectID.Text = formattedValue
        Else
            ' ProjectID is NULL in the database, so use the Default Value.
            Me.ProjectID.Text = UserRolesTable.ProjectID.Format(UserRolesTable.ProjectID.DefaultValue)
        End If

        ' IsNewRecord is recomputed on every bind. A saved record writes its key to
        ' RecordUniqueId, so later LoadData and Delete calls work from that key.
        Me.IsNewRecord = True
        If Me.DataSource.IsCreated Then
            Me.IsNewRecord = False
            Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
        End If
    End Sub

    ' This method is called by the containing page to save the user inputs in the user interface 
    ' to the database.
Public Overridable Sub SaveData() 
        ' 1. Load the existing record from the database. Since we save the entire record, this ensures 
        ' 	 that fields that are not displayed also properly initialized.
        LoadData()

        ' The checksum logic help ensures that user A does not overwrite the changes made by user B, when 
        ' both user A and user B are viewing the same record simultaneously. Optimistic locking is implemented 
        ' by storing a CheckSum value is a hidden field when the record is displayed for edit. This value is 
        ' compared with the value in the database just before saving the record.  
        ' If the CheckSum does not match then the another user must have modified the record and the current 
        ' user's changes are not saved. However, you could modify the code to save the record anyway.
        If Not Me.DataSource.GetCheckSumValue Is Nothing AndAlso Not Me.CheckSum Is Nothing AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue.Value Then
            ' The concurrency check is skipped when either checksum is Nothing. It compares the
            ' value held since the page was shown with the one just reloaded.
            Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
        End If

        ' Validate the data before saving
        Me.Validate()

        ' 2. Set any field that is displayed in the user interface in the record.
        Me.GetUIData()

        ' The save runs only when a value changed. The refresh flags below are set either way, so
        ' PreRender reloads after every SaveData.
        If Me.DataSource.IsAnyValueChanged Then
            ' 3. Save the record to the database.
            Me.DataSource.Save()
        End If
        ' Setting the DataChanged to True results in the page being refreshed with the 
        ' most recent data from the database. This happens in PreRender event based
        ' on the current sort, search and filter criteria.
        Me.DataChanged = True
        ' DataChanged and ResetData both make Control_PreRender call LoadData and DataBind again.
        Me.ResetData = True
        ' Set the flag that will cause a fresh read from the database
        Me.CheckSum = ""

    End Sub


    ' This method gets the data from the page and sets the user properties like DataSource
Public Overridable Sub GetUIData() 
            ' Do any processing, such as setting DataSource, needed when loading data from the database.
    End Sub


	''' <summary>
	''' This clears the shared table instance's InnerFilter before building. It then matches
	''' UserRoleID against the UserRoles query parameter.
	''' </summary>
	Public Overridable Function CreateWhereClause() As WhereClause

            ' This CreateWhereClause is used for loading the data
            ' Create a where clause for the primary key for this table.
            UserRolesTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()

            
            ' Added to use for initialized control .
            ' Created from Advance Setting of page.
             Dim UserRoles As String = Page.Request.QueryString( "UserRoles") 
            ' A missing or blank parameter throws, with {URL} replaced by "UserRoles" in the
            ' message.
            If  UserRoles Is Nothing OrElse UserRoles.Trim = "" Then
                        Throw New Exception(Page.GetResourceValue("Err:UrlParamMissing", "CMSPro").Replace("{URL}", "UserRoles"))
            Else
                    ' The raw parameter is stored in Session("SelectedID") before its format is
                    ' checked.
                    HttpContext.Current.Session("SelectedID") =  UserRoles 
                    ' An XML key supplies its UserRoleID column value. Any other text is compared
                    ' to UserRoleID as is.
                    If KeyValue.IsXmlKey(UserRoles) Then
                        Dim pkValue As KeyValue = KeyValue.XmlToKey(UserRoles)
                        ' Note: If you get an error on the following line, it may be because it was originally generated
                        ' against an older database schema - the ColumnValue member function did not always exist but was 
                        ' added to replace use of the .Value member variable to support complex keys.  If you get an error
                        ' simply replace .ColumnValue( with .Value( in the following.
                        wc.iAND(UserRolesTable.UserRoleID, BaseFilter.ComparisonOperator.EqualsTo, pkValue.GetColumnValue(UserRolesTable.UserRoleID).ToString())
                    Else
                        wc.iAND(UserRolesTable.UserRoleID, BaseFilter.ComparisonOperator.EqualsTo, UserRoles )
                    End If

                        Return wc
            End If
      
	End Function

''' <summary>
''' This clears InnerFilter and returns a clause with no conditions.
''' </summary>
Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String) As WhereClause

            ' This CreateWhereClause is used for loading the data
            ' Create a where clause for the column(s) that are used for Auto-Type search in the table for this table.
            ' Build the WHERE clause using the data from Type Ahead control       
        UserRolesTable.Instance.InnerFilter = Nothing
        Dim wc As WhereClause = New WhereClause()

        
            Dim strAppRelatvieVirtualPath As String
            
            strAppRelatvieVirtualPath = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"), String)		
            
            Return wc
      
	End Function
		
''' <summary>
''' This builds one display string from resultItem around prefixText, cut to about columnLength with
''' "..." markers. It adds the string to resultList and returns True only when the string was not
''' already in the list. Mode names are compared in invariant lower case.
''' </summary>
Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean
        ' The index is -1 when prefixText is absent and 0 when resultItem starts with it.
        Dim searchStartIndex As Integer = BaseClasses.Utils.StringUtils.InvariantLCase(resultItem).IndexOf(BaseClasses.Utils.StringUtils.InvariantLCase(prefixText)) ' get the index of prefixText in result
        Dim displayStr As String = ""
        Dim gotMatch As Boolean = False
        Dim matchFound As Boolean = False
        ' The separator string is used as regex syntax; prefixText is escaped and matched
        ' literally.
        If BaseClasses.Utils.StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And searchStartIndex <> 0 Then
            ' match words beginning with search string
            Dim searchRegex As Regex = New Regex(AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
            If searchRegex.IsMatch(resultItem) Then
                searchStartIndex = searchRegex.Match(resultItem).Index
                matchFound = True
            End If
            If resultItem(searchStartIndex).ToString <> " " Then
                searchRegex = New Regex("\S*" + AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                If searchRegex.IsMatch(resultItem) Then
                    searchStartIndex = searchRegex.Match(resultItem).Index
                    matchFound = True
                End If
            End If
        End If
       
        If searchStartIndex = 0 Or matchFound Or BaseClasses.Utils.StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
            ' if given prefixText is found in beginning of the result or if we need to match words 
            ' that start with the search string or anywhere in the string, extract the substring 
            If BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
                ' cutoff is at the beginning of the matched string
                Dim searchRegex As Regex = New Regex("\S*" + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                If (BaseClasses.Utils.StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring")) Then
                    If searchRegex.IsMatch(resultItem) Then
                        searchStartIndex = searchRegex.Match(resultItem).Index
                        matchFound = True
                    End If
                End If
                ' Suppose columnLength is 20 and resultItem is 50 characters long. A match at 0
                ' gives the first 17 characters plus "...". A match at 10 gives "..." plus 14
                ' characters plus "...", 20 characters in all.
                If (Len(resultItem) - searchStartIndex) <= columnLength Then
                    If searchStartIndex = 0 Then
                        displayStr = resultItem
                    Else
                        displayStr = "..." + resultItem.Substring(searchStartIndex, Len(resultItem) - searchStartIndex)
                    End If
                Else
                    If searchStartIndex = 0 Then
                        displayStr = resultItem.Substring(searchStartIndex, columnLength - 3) + "..."
                    Else
                        displayStr = "..." + resultItem.Substring(searchStartIndex, columnLength - 6) + "..."
                    End If
                End If
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
                ' cutoff is at the middle of the matched string
                Dim stringOffset As Integer = CType(columnLength / 2, Integer)
                ' stringOffset is columnLength / 2 rounded to even by CType: 20 gives 10, 25 gives
                ' 12, 15 gives 8.
                If Len(resultItem) <= columnLength Then
                    displayStr = resultItem
                ElseIf (searchStartIndex + Len(prefixText)) = columnLength Then
                    displayStr = resultItem.Substring(0, columnLength) + "..."
                ElseIf (Len(resultItem) - searchStartIndex) < stringOffset Then
                    ' A match close to the end shows the last columnLength characters.
                    displayStr = "..." + resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                ElseIf searchStartIndex <= stringOffset Then
                    displayStr = resultItem.Substring(0, columnLength) + "..."
                Else
                    ' With columnLength 20 and a match at 40, this shows characters 30 to 49
                    ' between "..." markers.
                    displayStr = "..." + resultItem.Substring((searchStartIndex - stringOffset), columnLength) + "..."
                End If
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
                ' cutoff is at the end of the matched string
                Dim searchRegex As Regex = New Regex("\s", RegexOptions.IgnoreCase) ' match occurrence of whitespace char
                ' This moves the cut point to the first whitespace after the matched text, or to
                ' the end of the string. For "red apple pie" with the match at 4, the cut is at 9,
                ' giving "red apple...".
                If searchRegex.IsMatch(resultItem, searchStartIndex + Len(prefixText)) Then
                    searchStartIndex = searchRegex.Match(resultItem, searchStartIndex + Len(prefixText)).Index
                Else
                    searchStartIndex = resultItem.Length
                End If
                If searchStartIndex > Len(resultItem) Then
                    searchStartIndex = Len(resultItem)
                End If
                If searchStartIndex <= columnLength Then
                    If searchStartIndex = Len(resultItem) Then
                        displayStr = resultItem.Substring(0, searchStartIndex)
                    Else
                        displayStr = resultItem.Substring(0, searchStartIndex) + "..."
                    End If
                Else
                    If searchStartIndex = Len(resultItem) Then
                        ' A cut point past columnLength shows the columnLength - 3 characters
                        ' before it, after a leading "...".
                        displayStr = "..." + resultItem.Substring(searchStartIndex - (columnLength - 3), columnLength - 3)
                    Else
                        displayStr = "..." + resultItem.Substring(searchStartIndex - (columnLength - 6), columnLength - 6) + "..."
                    End If
                End If
            End If
            ' Line breaks are trimmed relative to this position of prefixText in the cut string.
            Dim indexInDisplayStr As Integer = displayStr.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase) ' get the location of search string in displayStr 
     
            ' search for returns dont include in the string  
            Dim returnRegex As Regex = New Regex("(" + ControlChars.CrLf + "|" + ControlChars.Lf + ")", RegexOptions.IgnoreCase)
            Dim location1 As Integer = -1 ' stores the first return characters index
            ' Text from the first line break at or after the match is dropped. A trailing "..." is
            ' kept if the string had one.
            If returnRegex.IsMatch(displayStr, indexInDisplayStr) Then
                location1 = returnRegex.Match(displayStr, indexInDisplayStr).Index
            End If
            If location1 > -1 Then
                ' if return char is found, display the string only before the return char
                If displayStr.EndsWith("...") Then
                    displayStr = displayStr.Substring(0, location1) + "..."
                Else
                    displayStr = displayStr.Substring(0, location1)
                End If
            End If
            
            ' search for right-to-left returns dont include in the string 
            Dim returnRegex2 As Regex = New Regex("(" + ControlChars.CrLf + "|" + ControlChars.Lf + ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)

            Dim location2 As Integer = -1 ' stores the second return characters index
            ' The RightToLeft regex scans back from the match to the nearest line break, and text
            ' up to and including it is dropped. The match length is 2 for CrLf and 1 for Lf.
            If returnRegex2.IsMatch(displayStr, indexInDisplayStr) Then
                location2 = returnRegex2.Match(displayStr, indexInDisplayStr).Index
            End If
         
            If (location2 > -1) Then
                ' if return char is found, display the string only after the return char
                If displayStr.StartsWith("...") Then
                    displayStr = "..." + displayStr.Substring(location2 + returnRegex2.Match(displayStr, indexInDisplayStr).Length)
                Else
                    displayStr = displayStr.Substring(location2 + returnRegex2.Match(displayStr, indexInDisplayStr).Length)
                End If
            End If
            
            If Not displayStr Is Nothing Then
                ' Different items that produce the same display string are listed once. The repeat
                ' returns False.
                If (Not (resultList.Contains(displayStr))) Then
                    resultList.Add(displayStr)
                    gotMatch = True
                End If
            End If
        End If
        Return gotMatch
    End Function


    ' This method is called by the containing page to do any validation
    ' required before the data is saved to the database.
Public Overridable Sub Validate() 
        ' Peform any validation on the user interface control values 
        ' For example, make sure text for the FirstName field is entered by the user.
    End Sub

    ' This method is called by the containing page to delete the current record 
    ' from the database.
Public Overridable Sub Delete() 
        ' Nothing is deleted for an unsaved record. Otherwise RecordUniqueId must hold the XML key
        ' that DataBind wrote.
        If Me.IsNewRecord Then Return
        Dim pkValue As KeyValue = KeyValue.XmlToKey( RecordUniqueId)

        ' Delete the record from the database.
        UserRolesTable.DeleteRecord(pkValue)  
    End Sub

    ' This event handler is called when the control is about to be rendered.
    ' In most cases you can simply synchronize the contents of the container
    ' and the UI in this method. 
Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.PreRender
        Try
            DbUtils.StartTransaction
            ' Reloading is skipped when ErrorOnPage is set, so a failed click keeps what the user
            ' sees.
            If Not Me.Page.ErrorOnPage And (Me.Page.IsPageRefresh Or Me.DataChanged Or Me.ResetData) Then
                    ' Re-load the data and reset the UI
                    Me.LoadData()               
                    Me.DataBind()
            End If
        Catch ex As Exception		
	    	' Errors during the reload are shown as a script alert and do not propagate.
	    	' EndTransaction always runs.
	    	Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
                DbUtils.EndTransaction
        End Try
    End Sub

#End Region

#Region "Helper Properties"
    ''' <summary>
    ''' Empty stored values are ignored, so IsNewRecord keeps its default of True. Boolean.Parse
    ''' reads the "True" or "False" text written by SaveViewState.
    ''' </summary>
    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState)

        Dim isNewRecordValue As String = CType(ViewState("IsNewRecord"), String)
        If Not isNewRecordValue Is Nothing AndAlso isNewRecordValue.Trim <> "" Then
            Me.IsNewRecord = Boolean.Parse(isNewRecordValue)
        End If
        
        Dim checkSumValue As String = CType(ViewState("CheckSum"), String)
        If Not checkSumValue Is Nothing AndAlso checkSumValue.Trim <> "" Then
            Me.CheckSum = checkSumValue
        End If
       
    End Sub

    ''' <summary>
    ''' The values are written before the base call so they are part of the state it returns.
    ''' </summary>
    Protected Overrides Function SaveViewState() As Object
        ViewState("IsNewRecord") = Me.IsNewRecord.ToString
        ViewState("CheckSum") = Me.CheckSum
        Return MyBase.SaveViewState()
    End Function

    Public Overridable Property IsNewRecord() As Boolean
        Get
            Return Me._IsNewRecord
        End Get
        Set(ByVal value As Boolean)
            Me._IsNewRecord = value
        End Set
    End Property
    
    Public Overridable Property DataChanged() As Boolean
        Get
            Return Me._DataChanged
        End Get
        Set
            Me._DataChanged = value
        End Set
    End Property
   
    Public Overridable Property ResetData() As Boolean
        Get
            Return Me._ResetData
        End Get
        Set(ByVal value As Boolean)
            Me._ResetData = value
        End Set
    End Property


    ' Display the record id
    ' Using a field (RecordUniqueId) to save the record id because it will be used in
    ' DataBind() and in Page event handlers.
    Public Property RecordUniqueId() As String
        Get
            ' The record key lives directly in ViewState and survives postbacks. It is Nothing
            ' until DataBind or a caller sets it.
            Return CType(ViewState("BaseUserRolesRecordControl_Rec"), String)
        End Get
        Set
            ViewState("BaseUserRolesRecordControl_Rec") = value
        End Set
    End Property  

    ''' <summary>
    ''' DataSource is not persisted and is Nothing on each postback until LoadData or a caller sets
    ''' it.
    ''' </summary>
    Public Property DataSource() As UserRolesRecord
        Get
            Return Me._DataSource
        End Get
        Set(ByVal value As UserRolesRecord)
            Me._DataSource = value
        End Set
    End Property
    Private _DataSource As UserRolesRecord

    ' This control can be used in a normal (updatable) mode, in which case this
    ' property should be set to "", or in a read-only mode, in which case set
    ' this mode the XML value of the primary key of the record you want to display
    ' in read-only mode.


    ' Storing the CheckSum value in ViewState
    Public Overridable Property [CheckSum]() As String
        Get
            Return Me._checkSum
        End Get
        Set
            Me._checkSum = value
        End Set
    End Property
        Private _checkSum As String

  


    ''' <summary>
    ''' TotalPages, PageIndex and DisplayLastPage live in fields only, so they reset on every
    ''' request.
    ''' </summary>
    Public Property  TotalPages() As Integer
        Get
            Return Me._TotalPages
        End Get
        Set
            Me._TotalPages = value
        End Set
    End Property
    Private _TotalPages As Integer
    
    Public Property  PageIndex() As Integer
        Get
            Return Me._PageIndex
        End Get
        Set
            Me._PageIndex = value
        End Set
    End Property
    Private _PageIndex As Integer

    Public Property DisplayLastPage() As Boolean
        Get
            Return Me._DisplayLastPage
        End Get
        Set
            Me._DisplayLastPage = value
        End Set    
    End Property
    Private _DisplayLastPage As Boolean

#End Region

#Region "Helper Functions"

#End Region

#Region "Component Properties"
''' <summary>
''' Each child control is looked up by ID on every access. The result is not cached.
''' </summary>
Public ReadOnly Property UserRolesTitle() As System.Web.UI.WebControls.Literal
    Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesTitle"), System.Web.UI.WebControls.Literal)
    End Get
End Property

Public ReadOnly Property UserRolesDialogEditButton() As System.Web.UI.WebControls.ImageButton
    Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesDialogEditButton"), System.Web.UI.WebControls.ImageButton)
    End Get
End Property

Public ReadOnly Property UserIDLabel() As System.Web.UI.WebControls.Literal
    Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserIDLabel"), System.Web.UI.WebControls.Literal)
    End Get
End Property

Public ReadOnly Property RoleIDLabel() As System.Web.UI.WebControls.Literal
    Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "RoleIDLabel"), System.Web.UI.WebControls.Literal)
    End Get
End Property

Public ReadOnly Property ProjectIDLabel() As System.Web.UI.WebControls.Literal
    Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDLabel"), System.Web.UI.WebControls.Literal)
    End Get
End Property

Public ReadOnly Property UserId1() As System.Web.UI.WebControls.LinkButton
    Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserId1"), System.Web.UI.WebControls.LinkButton)
    End Get
End Property

Public ReadOnly Property RoleID() As System.Web.UI.WebControls.Literal
    Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "RoleID"), System.Web.UI.WebControls.Literal)
    End Get
End Property

Public ReadOnly Property ProjectID() As System.Web.UI.WebControls.LinkButton
    Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectID"), System.Web.UI.WebControls.LinkButton)
    End Get
End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Errors while getting the record are swallowed. A missing record fails only URLs containing
    ''' "{" tokens, so URLs without tokens still pass.
    ''' </summary>
    Public Overrides Function ModifyRedirectUrl(url As String, arg As String, ByVal bEncrypt As Boolean) As String
        Dim rec As UserRolesRecord = Nothing
    
        Try
            rec = Me.GetRecord()
        Catch       
        End Try
            
        If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
        End If
        ' This calls the overload that takes the record, which fills the URL tokens from its
        ' values.
        Return ModifyRedirectURL(url, arg, rec, bEncrypt)
    End Function

      
    ''' <summary>
    ''' The lookup order is the loaded DataSource, then a read by RecordUniqueId. When neither is
    ''' available it throws.
    ''' </summary>
    Public Function GetRecord() As UserRolesRecord
        If Not Me.DataSource Is Nothing Then
            Return Me.DataSource
        End if                 
        If Not Me.RecordUniqueId Is Nothing Then
            Return UserRolesTable.GetRecord(Me.RecordUniqueId, True)
        End If
        Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
    End Function

   
  
    ''' <summary>
    ''' DirectCast throws InvalidCastException if the hosting page does not derive from
    ''' BaseApplicationPage.
    ''' </summary>
    Shadows ReadOnly Property Page() As BaseApplicationPage
        Get
            Return DirectCast(MyBase.Page, BaseApplicationPage)
        End Get            
    End Property


#End Region

#Region "Custom Code Section"
        ' All custom code is contained below. During a code re-generation, any changes to the earlier sections
        ' will be lost. The five regions in this file must be modified only by adding code to the 
        ' regions in which they are defined.


#Region "Control Methods"


#Region "UserRolesDialogEditButton_Click (Image Button)"
    
''' <summary>
''' {PK} is filled from the current record by this control, then by the page. On failure the
''' transaction is rolled back, ErrorOnPage blocks the PreRender reload and the message is shown as
''' an alert.
''' </summary>
Public Overridable Sub UserRolesDialogEditButton_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)     
        Dim url As String = "../UserRoles/EditUserRolesPage.aspx?UserRoles={PK}"
        Dim shouldRedirect As Boolean = true
        Dim ReturnButton As String = Nothing
        Dim altPK As String = Nothing 
        Dim altSK As String = Nothing
        Dim arg As String = Nothing
         
         
        Try 
            DbUtils.StartTransaction()
            
                    url = ModifyRedirectUrl(url, "", False)  
		    url = Page.ModifyRedirectUrl(url, "", False)
            
    		
        Page.CommitTransaction(sender)
                
        Catch ex As Exception
            Page.RollBackTransaction(sender)
            shouldRedirect = False
	    
            Page.ErrorOnPage = True

            ' Note: we are not displaying the error here. Instead the page should
            ' specify an ErrorControl to display the error.
            ' Localization.
            	        	Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
	        
        Finally
            DbUtils.EndTransaction()
        End Try     
        if shouldRedirect
            Page.ShouldSaveControlsToSession = True
            ' Response.Redirect ends the request by throwing ThreadAbortException. It is kept
            ' outside the Try so that this exception is not caught, rolled back and reported as an
            ' error.
            Me.Page.Response.Redirect(url)
        Else
            If Not ReturnButton Is Nothing Then
                Page.ShouldSaveControlsToSession = True
                Page.CloseWindow(True)
            End If
        End If
    End Sub

#End Region

#Region "UserID1_Click (Link)"
    
Public Overridable Sub UserId1_Click(ByVal sender As Object, ByVal args As System.EventArgs)     
        ' The FK token is resolved from the current record by ModifyRedirectUrl. The steps and
        ' error handling match the edit button handler.
        Dim url As String = "../users/ShowUsersPage.aspx?Users={UserRolesRecordControl:FK:FK_UserRoles_users}"
        Dim shouldRedirect As Boolean = true
        Dim ReturnButton As String = Nothing
        Dim altPK As String = Nothing 
        Dim altSK As String = Nothing
        Dim arg As String = Nothing
         
         
        Try 
            DbUtils.StartTransaction()
            
                    url = ModifyRedirectUrl(url, "", False)  
		    url = Page.ModifyRedirectUrl(url, "", False)
            
    		
        Page.CommitTransaction(sender)
                
        Catch ex As Exception
            Page.RollBackTransaction(sender)
            shouldRedirect = False
	    
            Page.ErrorOnPage = True

            ' Note: we are not displaying the error here. Instead the page should
            ' specify an ErrorControl to display the error.
            ' Localization.
            	        	Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
	        
        Finally
            DbUtils.EndTransaction()
        End Try     
        if shouldRedirect
            Page.ShouldSaveControlsToSession = True
            Me.Page.Response.Redirect(url)
        Else
            If Not ReturnButton Is Nothing Then
                Page.ShouldSaveControlsToSession = True
                Page.CloseWindow(True)
            End If
        End If
    End Sub

#End Region

#Region "ProjectID_Click (Link)"
    
Public Overridable Sub ProjectID_Click(ByVal sender As Object, ByVal args As System.EventArgs)     
        ' The FK token is resolved from the current record by ModifyRedirectUrl. The steps and
        ' error handling match the edit button handler.
        Dim url As String = "../Projects/ShowProjectsPage.aspx?Projects={UserRolesRecordControl:FK:FK_UserRoles_Projects}"
        Dim shouldRedirect As Boolean = true
        Dim ReturnButton As String = Nothing
        Dim altPK As String = Nothing 
        Dim altSK As String = Nothing
        Dim arg As String = Nothing
         
         
        Try 
            DbUtils.StartTransaction()
            
                    url = ModifyRedirectUrl(url, "", False)  
		    url = Page.ModifyRedirectUrl(url, "", False)
            
    		
        Page.CommitTransaction(sender)
                
        Catch ex As Exception
            Page.RollBackTransaction(sender)
            shouldRedirect = False
	    
            Page.ErrorOnPage = True

            ' Note: we are not displaying the error here. Instead the page should
            ' specify an ErrorControl to display the error.
            ' Localization.
            	        	Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
	        
        Finally
            DbUtils.EndTransaction()
        End Try     
        if shouldRedirect
            Page.ShouldSaveControlsToSession = True
            Me.Page.Response.Redirect(url)
        Else
            If Not ReturnButton Is Nothing Then
                Page.ShouldSaveControlsToSession = True
                Page.CloseWindow(True)
            End If
        End If
    End Sub

#End Region





#End Region

#End Region

End class
End Namespace
