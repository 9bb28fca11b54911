#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports CMSPro.Business
Imports CMSPro.UI


#End Region


  
Namespace UI.Controls.EditUserRolesPage

#Region "Section 1: Do not modify this section."

''' <summary>
''' Record control for one UserRoles row. It loads the row by key, binds three pick lists, saves
''' with a checksum check and deletes. The record key, IsNewRecord and CheckSum must survive
''' postbacks and are kept in view state.
''' </summary>
Public Class BaseUserRolesRecordControl
        Inherits BaseApplicationRecordControl
#End Region
        
        Public Sub New()
            
        End Sub
#Region "Event Handlers"

        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        
            ' The add-user page receives the list to fill as Target (this list's UniqueID) and the
            ' display column LastName as DFKA. Both are appended to whatever RedirectUrl the link
            ' already carries.
            Me.UserId1AddRecordLink.Attributes.Item("RedirectUrl") &= "?Target=" & Me.UserId1.UniqueID & "&DFKA=LastName"
            ' The click opens that URL in a new 900 by 700 window and returns false, so in the
            ' browser the click normally does not post back. UserId1AddRecordLink_Click handles a
            ' postback that does happen.
            Me.UserId1AddRecordLink.Attributes("onClick") = "window.open('" & Me.UserId1AddRecordLink.Attributes("RedirectUrl") & "','_blank', 'width=900, height=700, resizable, scrollbars, modal=yes'); return false;"
            	
            AddHandler Me.UserId1AddRecordLink.Click, AddressOf UserId1AddRecordLink_Click
            
            Me.ProjectIDAddRecordLink.Attributes.Item("RedirectUrl") &= "?Target=" & Me.ProjectID.UniqueID & "&DFKA=ProjectName"
            Me.ProjectIDAddRecordLink.Attributes("onClick") = "window.open('" & Me.ProjectIDAddRecordLink.Attributes("RedirectUrl") & "','_blank', 'width=900, height=700, resizable, scrollbars, modal=yes'); return false;"
            	
            AddHandler Me.ProjectIDAddRecordLink.Click, AddressOf ProjectIDAddRecordLink_Click
            
            ' Each list's change handler keeps a posted value selectable even when the value is
            ' missing from the list.
            AddHandler Me.UserId1.SelectedIndexChanged, AddressOf UserId1_SelectedIndexChanged
            
            AddHandler Me.RoleID.SelectedIndexChanged, AddressOf RoleID_SelectedIndexChanged
            
            AddHandler Me.ProjectID.SelectedIndexChanged, AddressOf ProjectID_SelectedIndexChanged
        
        End Sub
        
        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
                    
        End Sub
        
        Public Overridable Sub LoadData()
            ' Read data from database. Returns a record that is assigned
            ' to the DataSource property.
            
            If Me.RecordUniqueId IsNot Nothing AndAlso Me.RecordUniqueId.Trim <> "" Then
                ' A non-blank RecordUniqueId takes precedence over the query string, so after the
                ' first bind the record is read by its key.
                DataSource = UserRolesTable.GetRecord(Me.RecordUniqueId, True)
            Else
                Dim recList() As UserRolesRecord
                ' The WHERE clause will be empty when displaying all records in table.
                Dim wc As WhereClause = CreateWhereClause
                ' Without a where clause that may run, the form works on a new, empty record that
                ' is not yet created.
                If wc Is Nothing OrElse Not wc.RunQuery Then
                    ' Initialize an empty record
                    DataSource = New UserRolesRecord()
                Else
                    ' At most two rows are read and only the first is used. An empty result raises
                    ' the "no record retrieved" message instead of showing a blank form.
                    recList = UserRolesTable.GetRecords(wc, Nothing, 0, 2)
                    If recList.Length = 0 Then
                        Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
                    End If
                    ' The record is read again by its own key, so DataSource comes from the same
                    ' GetRecord call as on the RecordUniqueId path above.
                    DataSource = UserRolesTable.GetRecord(recList(0).GetID.ToXmlString(), True)
                End If
            End If
        End Sub
      
        ' May column(s) within this UserRoles 
		' record.
        Public Overrides Sub DataBind()
            ' The DataBind method binds user interface controls to the values from
            ' a record. To do this, it calls the DataBind method of each of the user
            ' interface controls on the page, typically one for each column in the table.
        
            ' It is called after the LoadData method is called.  When values from a record are put into the user interface
            ' by assigning them to the DataValue property of user interface controls, a Formatting step occurs to  
            ' convert internal values to display values. The DataBind method can be used to 
            ' change the properties of the user interface controls before the formatting occurs. 
           
            ' Common scenarios for overriding the DataBind method would be to call a
            ' stored procedure to retrieve the values to assign to the user interface
            ' control, or to alter some property of the user interface control
            ' (e.g., set the ForeColor to Red if the value of a field is negative,
            ' set the Enabled property to false based on some field condition, etc.).
            
            MyBase.DataBind
                        
            ' When adding an OnClick attribute to buttons, be sure to add a 
            ' "return validateUserControls();" call to prevent users from 
            ' submitting partially filled out forms. If you're using client-side
            ' validation controls like RequiredFieldValidators, be sure to add a 
            ' Page.IsValid check before doing any processing in an OnClick handler, 
            ' to make sure the field contents actually validated.
              
            ' Be sure to check for nulls when the record variable must be used in a 
            ' calculation; if it's common to have nulls for a column, be sure you 
            ' have initialized the record with default values, or surround the 
            ' variable with an If statement to check the column for a null. Or you 
            ' can check for nulls in a BeforeApplyChanges event handler or when the 
            ' data is actually being saved using these same techniques.
            
            ' Be sure to check for nulls before using constructs like myvar.Value.ToString(),
            ' since nulls don't have a value or ToString method. Instead, use
            ' the String.Format method like this: String.Format("{0}", myVar.Value).
            
            If DataSource Is Nothing Then
                Return
            End If
            
            ' Initialize the page-level variable CheckSum with the hash value.
            If DataSource.GetCheckSumValue IsNot Nothing Then
                ' The checksum is taken only when none is held yet. Rebinding during a postback
                ' therefore keeps the value from when the record was last shown, and SaveData
                ' compares against that value. Clearing it after a save lets the next bind pick up
                ' the checksum of the saved row.
                If (Me.CheckSum Is Nothing) OrElse _
                    Me.CheckSum.Trim = "" Then
                    Me.CheckSum = DataSource.GetCheckSumValue().Value
                End If 
            End If

            ' Bind a DropDownList control to UserId1Value
            If DataSource.UserId0Specified Then
                ' An existing value is preselected. A record not yet created gets the column
                ' default, and otherwise nothing is preselected.
                PopulateUserId1DropDownList(DataSource.UserId0.ToString, 100)
            ElseIf Not DataSource.IsCreated Then
                PopulateUserId1DropDownList(CType(UserRolesTable.UserId0, BaseColumn).DefaultValue, 100)
            Else 
                PopulateUserId1DropDownList(Nothing, 100)
            End If
            
            ' Bind a DropDownList control to RoleIDValue
            If DataSource.RoleIDSpecified Then
                PopulateRoleIDDropDownList(DataSource.RoleID.ToString, 100)
            ElseIf Not DataSource.IsCreated Then
                PopulateRoleIDDropDownList(CType(UserRolesTable.RoleID, BaseColumn).DefaultValue, 100)
            Else 
                PopulateRoleIDDropDownList(Nothing, 100)
            End If
            
            ' Bind a DropDownList control to ProjectIDValue
            If DataSource.ProjectIDSpecified Then
                PopulateProjectIDDropDownList(DataSource.ProjectID.ToString, 100)
            ElseIf Not DataSource.IsCreated Then
                PopulateProjectIDDropDownList(CType(UserRolesTable.ProjectID, BaseColumn).DefaultValue, 100)
            Else 
                PopulateProjectIDDropDownList(Nothing, 100)
            End If
            
            ' Determine whether this is a new record or an existing record.
            ' This is done by checking if the record has been created.
            
            Me.IsNewRecord = True
            ' IsNewRecord is kept in view state. Delete uses it to skip records that were never
            ' created.
            If DataSource.IsCreated Then 
                Me.IsNewRecord = False
                
                ' Once this is set, later LoadData calls read the record by this key and no longer
                ' need the query string. Delete also parses this value as an XML key.
                Me.RecordUniqueId = DataSource.GetID.ToXmlString()
            End If
        End Sub

        Public Overridable Sub SaveData()
            ' The DataSource (a UserRolesRecord) is populated with data from the UI
            ' by the GetUIData method.
            ' Perform any additional server-side logic needed before saving the data here.
            ' The Validate method is called which should contain
            ' logic to validate the data. If the data is not valid, an exception should
            ' be thrown.
            LoadData
                        
            ' Check that the record has not been deleted or modified by another user.
            If DataSource.GetCheckSumValue IsNot Nothing AndAlso Me.CheckSum IsNot Nothing Then
                ' LoadData has just re-read the row, so this compares the checksum seen when the
                ' form was shown with the one stored now. Any difference means the row changed in
                ' between, and nothing is validated or saved. The check is skipped when either
                ' side is Nothing.
                If Me.CheckSum <> DataSource.GetCheckSumValue().Value Then
                    Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
                End If
            End If
            
            ' Validate runs before GetUIData, so at this point the record still holds the values
            ' read from the database, not the posted ones.
            Validate()
            
            GetUIData()
            
            If DataSource.IsAnyValueChanged Then
                DataSource.Save()
            End If
            ' This is set even when no value changed and nothing was saved, so Control_PreRender
            ' still reloads and rebinds the record. Together with the cleared CheckSum below, this
            ' refreshes the held checksum to the row as it now stands.
            Me.DataChanged = True
            Me.ResetData = True
            ' Clean out the checksum value.
            Me.CheckSum = ""
        End Sub

        Public Overridable Sub GetUIData()
            ' Retrieve the values entered by the user on the HTML form.
            
            ' Place the values back into the record. Note that this does not
            ' update the database.
            
            DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.UserId1), UserRolesTable.UserId0)
                   
            DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.RoleID), UserRolesTable.RoleID)
                   
            DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.ProjectID), UserRolesTable.ProjectID)
                                                            
        End Sub
        
        
        
        Public Overridable Function CreateWhereClause() As WhereClause
        
            ' This CreateWhereClause is used for loading the data.
            UserRolesTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = new WhereClause()
   
            ' The "UserRoles" query string value is required. A missing or blank value stops
            ' loading with the "URL parameter missing" message, with the parameter name filled in.
            Dim filterValue as String = Me.Page.Request.QueryString("UserRoles")
            If filterValue Is Nothing OrElse filterValue.Trim = "" Then
                Throw New Exception(Page.GetResourceValue("Err:UrlParamMissing", "CMSPro").Replace("{URL}", "UserRoles"))
            End If
            ' Save this value in the session to get returned with page 
            ' since query string will not be returned on the post.
            HttpContext.Current.Session("SelectedID") = filterValue
            
            ' The value may be an XML key or a bare UserRoleID. For an XML key, only its
            ' UserRoleID column is used in the filter.
            If KeyValue.IsXmlKey(filterValue) Then
                ' Load the key from the QueryString.
                Dim key As KeyValue = KeyValue.XmlToKey(filterValue)
                
                wc.iAND(UserRolesTable.UserRoleID, BaseFilter.ComparisonOperator.EqualsTo, key.GetColumnValue(UserRolesTable.UserRoleID).ToString())
            Else
                
                ' The raw text is passed as the UserRoleID value without further parsing.
                wc.iAND(UserRolesTable.UserRoleID, BaseFilter.ComparisonOperator.EqualsTo, filterValue)
            End If     

            Return wc
            
        End Function
        
        Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String) As WhereClause
           
            UserRolesTable.Instance.InnerFilter = Nothing
            ' This CreateWhereClause is used for loading the list of suggestions for UserType-Ahead.
            Dim wc As WhereClause = New WhereClause()
            
            Dim searchTxt As String = CType(System.Web.HttpContext.Current.Session("AppRelatvieVirtualPath"), String)

            Return wc
            
        End Function 
        
        ''' <summary>
        ''' Builds one display line for a type-ahead suggestion from resultItem and adds it to
        ''' resultList. Returns True only when a new line was added.
        ''' AutoTypeAheadWordSeparators goes into the regex patterns as it is, so its regex
        ''' characters keep their special meaning; prefixText is escaped and matched literally.
        ''' </summary>
        Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean
            ' This method is called from the Pagecontroller class to format the entries for UserType Ahead functionality.
            Dim beginIndex As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
            Dim recHasWordsThatStartWithSearchString As Boolean = False
            Dim recHasWordsEqualToSearchString As Boolean = False
            
            Dim formattedText As String = ""

            ' In word-start mode, a match that is not at position 0 is moved to the start of a
            ' word beginning with prefixText. Such a word is found as a separator followed by the
            ' prefix.
            If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And beginIndex <> 0 Then
               
                Dim wordsStartingWithPrefixText As Regex = New Regex(AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)

                If (wordsStartingWithPrefixText.IsMatch(resultItem)) Then
                    beginIndex = wordsStartingWithPrefixText.Match(resultItem).Index
                    recHasWordsThatStartWithSearchString = True
                End If

                If resultItem(beginIndex).ToString() <> " " Then
                    
                        Dim wordsEndingWithPrefixText As Regex = New Regex("\S*" & AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                        If (wordsEndingWithPrefixText.IsMatch(resultItem)) Then
                            beginIndex = wordsEndingWithPrefixText.Match(resultItem).Index
                            recHasWordsThatStartWithSearchString = True
                        End If
                    
                End If
            End If

            ' An item is shown only when the match is at position 0, a word-start match was found,
            ' or the mode is anywhere-in-string.
            If beginIndex = 0 Or recHasWordsThatStartWithSearchString Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
                ' Each "..." marker takes three characters of columnLength, hence the -3 and -6.
                ' Example: a 50-character item with the match at index 10 and columnLength 20 has
                ' 40 characters left, more than 20, so the line is "..." plus 14 characters plus
                ' "...", 20 in all.
                If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
                    
                    Dim wordsEqualToPrefixText As Regex = New Regex("\S*" & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                    If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso (wordsEqualToPrefixText.IsMatch(resultItem)) Then
                        beginIndex = wordsEqualToPrefixText.Match(resultItem).Index
                        recHasWordsThatStartWithSearchString = True
                    End If
                    'handle beginning of string
                    If (Len(resultItem) - beginIndex) <= columnLength Then
                        'get what's left
                        If beginIndex = 0 Then
                            formattedText = resultItem
                        Else
                            formattedText = "..." & resultItem.Substring(beginIndex, (Len(resultItem) - beginIndex))
                        End If
                    Else
                        If beginIndex = 0 Then
                            formattedText = resultItem.Substring(beginIndex, columnLength - 3) & "..."
                        Else
                            formattedText = "..." & resultItem.Substring(beginIndex, columnLength - 6) & "..."
                        End If
                    End If
                ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
                    '   handle in the middle of the string
                    Dim MidLen As Integer = CType(columnLength / 2, Integer)
                    ' enough room for everything
                    If Len(resultItem) <= columnLength Then
                        formattedText = resultItem
                        ' create elision at beginning
                    ElseIf beginIndex + Len(prefixText) = columnLength Then
                        formattedText = resultItem.Substring(0, columnLength) & "..."
                        ' create elision at end
                    ElseIf (Len(resultItem) - beginIndex) < MidLen Then
                        formattedText = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                        ' create elision at beginning and end
                    ElseIf (beginIndex <= MidLen) Then
                        formattedText = resultItem.Substring(0, columnLength) & "..."
                    Else
                        ' This shows a window of columnLength characters that starts MidLen before
                        ' the match. With columnLength 20, MidLen is 10, and a match at index 30
                        ' gives characters 20 to 39 with "..." on both sides. CType rounds a half
                        ' to the nearest even number, so columnLength 25 gives MidLen 12.
                        formattedText = "..." & resultItem.Substring(beginIndex - MidLen, columnLength) & "..."
                    End If
                ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
                    ' display the matched term plus everything to the left of it to fill up the columnLength
                    
                    Dim wordSeparators As Regex = New Regex("\s", RegexOptions.IgnoreCase)
                    ' The match position moves to the first whitespace after the matched text,
                    ' which is the end of the matched word, or to the end of the item if there is
                    ' none.
                    If wordSeparators.IsMatch(resultItem, beginIndex + Len(prefixText)) Then

                        beginIndex = wordSeparators.Match(resultItem, beginIndex + Len(prefixText)).Index
                    Else
                        beginIndex = resultItem.Length
                    End If

                    ' don't want the index to exceed the length of the string
                    If (beginIndex > Len(resultItem)) Then
                        beginIndex = Len(resultItem)
                    End If
                    ' handle search term occuring before end of string
                    If beginIndex <= columnLength Then
                        ' there's room for the whole string, start at the beginning
                        If beginIndex = Len(resultItem) Then
                            formattedText = resultItem.Substring(0, beginIndex)
                        Else
                            formattedText = resultItem.Substring(0, beginIndex) & "..."
                        End If
                    Else
                        ' show a portion of the string ending at the end of the found term
                        If beginIndex = Len(resultItem) Then
                            formattedText = "..." & resultItem.Substring(beginIndex - (columnLength - 3), (columnLength - 3))
                        Else
                            ' Example: a 60-character item whose matched word ends at index 45,
                            ' with columnLength 20, gives "..." plus characters 31 to 44 plus
                            ' "...", 20 in all.
                            formattedText = "..." & resultItem.Substring(beginIndex - (columnLength - 6), (columnLength - 6)) & "..."
                        End If
                    End If
                End If
                ' cut the text at newline characters around the found term for display in the auto-suggest list box.
                Dim foundTextIndex As Integer = formattedText.IndexOf(prefixText, System.StringComparison.InvariantCultureIgnoreCase)

                ' The kept text is limited to the line that holds the match. It is cut at the
                ' first line break after the match, then everything through the last line break
                ' before the match is dropped. Both CRLF and LF count as breaks.
                Dim nextNewLine As Regex = New Regex("(" & ChrW(13) & ChrW(10) & "|" & ChrW(10) & ")", RegexOptions.IgnoreCase)
                Dim newlineIndex As Integer = -1
                If nextNewLine.IsMatch(formattedText, foundTextIndex) Then
                    newlineIndex = nextNewLine.Match(formattedText, foundTextIndex).Index
                End If
                If newlineIndex > -1 Then

                    ' A trailing "..." that the cut removed is added back.
                    If formattedText.EndsWith("...") Then
                        formattedText = formattedText.Substring(0, newlineIndex) & "..."
                    Else
                        formattedText = formattedText.Substring(0, newlineIndex)
                    End If
                End If

                Dim previousNewLine As Regex = New Regex("(" & ChrW(13) & ChrW(10) & "|" & ChrW(10) & ")", (RegexOptions.IgnoreCase Or RegexOptions.RightToLeft))
                newlineIndex = -1
                If previousNewLine.IsMatch(formattedText, foundTextIndex) Then
                    newlineIndex = previousNewLine.Match(formattedText, foundTextIndex).Index
                End If
                If newlineIndex > -1 Then
                    If formattedText.StartsWith("...") Then
                        ' The match is taken again to get its length, so that a two-character CRLF
                        ' and a one-character LF are both removed entirely. A leading "..." is
                        ' kept.
                        formattedText = "..." & formattedText.Substring(newlineIndex + previousNewLine.Match(formattedText, foundTextIndex).Length)
                    Else
                        formattedText = formattedText.Substring(newlineIndex + previousNewLine.Match(formattedText, foundTextIndex).Length)
                    End If
                End If
                ' avoid duplicates in the returned result list.
                If formattedText IsNot Nothing AndAlso Not resultList.Contains(formattedText) Then

                    resultList.Add(formattedText)
                    recHasWordsEqualToSearchString = True
                End If
            End If
            Return recHasWordsEqualToSearchString
        End Function

        
        
        Public Overridable Sub Validate()
            ' If the conditions for saving the record are not valid,
            ' throw an Exception. The text of the exception message
            ' would be displayed to the user.

        End Sub

        ''' <summary>
        ''' A record that was never created has nothing to delete. Otherwise RecordUniqueId must
        ''' hold the XML key set by DataBind.
        ''' </summary>
        Public Overridable Sub Delete()
            If me.IsNewRecord Then
                Return
            End If
            Dim pk As KeyValue = KeyValue.XmlToKey(RecordUniqueId)
            UserRolesTable.DeleteRecord(pk)
            
        End Sub

        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            ' PreRender event is raised just before content of Web page is rendered.
            ' Since the event handler can make changes to DataBound user interface
            ' controls, the control may become dirty.  To ensure that data shown to
            ' is consistent with the database, we reload the data from the database
            ' after the event handling routine has completed.
            
            ' Note, there is a danger of overwriting the changes you make in the event
            ' handlers (e.g., Button_Click(), etc.) if you make changes to the 
            ' database directly (e.g., by executing some SQL) and not using the DataSource.
            
            Try
                DbUtils.StartTransaction
            
                ' If the record was changed we need to refresh the databound fields.
                If Not Page.ErrorOnPage AndAlso (Page.IsPageRefresh OR Me.DataChanged) Then
                    ' The reload shows the stored record, so its checksum is taken again.
                    Me.CheckSum = ""
                    Me.LoadData()
                    Me.DataBind()
                End If
                
                
            Catch ex As Exception
                ' Errors from reloading are shown as a script alert rather than thrown, and
                ' EndTransaction runs in either case.
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
        
        End Sub
#End Region

#Region "Section 3: Do not modify this section."

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)
            
            ' Each value is restored only when it was stored non-blank. A blank stored value
            ' leaves the property as it was.
            Dim isNewRecordValue As String = CType(ViewState("IsNewRecord"), String)
            If isNewRecordValue IsNot Nothing AndAlso isNewRecordValue.Trim <> "" Then
                Me.IsNewRecord = Boolean.Parse(isNewRecordValue)
            End If
            Dim myCheckSum As String = CType(ViewState("CheckSum"), String)
            If myCheckSum IsNot Nothing AndAlso myCheckSum.Trim <> "" Then
                Me.CheckSum = myCheckSum
            End If
        End Sub
        
        Protected Overrides Function SaveViewState() As Object
            ViewState("IsNewRecord") = Me.IsNewRecord.ToString
            ' CheckSum travels in view state so that the concurrency check in SaveData spans
            ' postbacks.
            ViewState("CheckSum") = Me.CheckSum
            Return MyBase.SaveViewState
        End Function

        ''' <summary>
        ''' Returns an empty clause, so the user list is limited only by maxItems.
        ''' </summary>
        Public Overridable Function CreateWhereClause_UserId1DropDownList() As WhereClause
            Dim wc As New WhereClause()
            ' This function is called while loading the Where clause for the UserId1 UserControl.
            ' This Where clause is used to restrict the items displayed in the UserControl 
            ' when the DropDownList is displayed.  
            ' Examples: 
            ' wc.iAND(UserColumn.FirstName, BaseFilter.ComparisonOperator.EqualsTo, "John")
            ' -- OR alternatively, you can restrict the records being displayed in the 
            ' -- DropDownList to those associated with the record being shown in the page
            ' -- using a relationship.
            ' -- wc.iAND(UserColumn.UserId, BaseFilter.ComparisonOperator.EqualsTo, MyBase.RecordUniqueId)
            '
            Return wc
            
        End Function

        Public Overridable Function CreateWhereClause_RoleIDDropDownList() As WhereClause
            Dim wc As New WhereClause()
            ' This function is called while loading the Where clause for the RoleID UserControl.
            ' This Where clause is used to restrict the items displayed in the UserControl 
            ' when the DropDownList is displayed.  
            ' Examples: 
            ' wc.iAND(RolesColumn.FirstName, BaseFilter.ComparisonOperator.EqualsTo, "John")
            ' -- OR alternatively, you can restrict the records being displayed in the 
            ' -- DropDownList to those associated with the record being shown in the page
            ' -- using a relationship.
            ' -- wc.iAND(RolesColumn.RoleId, BaseFilter.ComparisonOperator.EqualsTo, MyBase.RecordUniqueId)
            '
            Return wc
            
        End Function

        Public Overridable Function CreateWhereClause_ProjectIDDropDownList() As WhereClause
            Dim wc As New WhereClause()
            ' This function is called while loading the Where clause for the ProjectID UserControl.
            ' This Where clause is used to restrict the items displayed in the UserControl 
            ' when the DropDownList is displayed.  
            ' Examples: 
            ' wc.iAND(ProjectsColumn.FirstName, BaseFilter.ComparisonOperator.EqualsTo, "John")
            ' -- OR alternatively, you can restrict the records being displayed in the 
            ' -- DropDownList to those associated with the record being shown in the page
            ' -- using a relationship.
            ' -- wc.iAND(ProjectsColumn.ProjectId, BaseFilter.ComparisonOperator.EqualsTo, MyBase.RecordUniqueId)
            '
            Return wc
            
        End Function

        protected Overridable Sub PopulateUserId1DropDownList(ByVal selectedValue As String, ByVal maxItems As Integer) 
            ' The UserId1 dropdownlist will be populated with choices obtained
            ' from the Users table
            ' This DropDownList contains UsersTable.LastName
            ' values for the text of each option.
            ' Every time the page is loaded, this function is called to 
            ' repopulate the DropDownList by reloading the items from the database so that the 
            ' latest values are always shown in the DropDownList.

            Dim wc As WhereClause = CreateWhereClause_UserId1DropDownList()

            '  Create the OrderBy clause for the dropdownlist.
            Dim orderBy As OrderBy = new OrderBy(False, True)
            orderBy.Add(UsersTable.LastName, OrderByItem.OrderDir.Asc)
            ' The list is rebuilt from the database on every call, so any items added to it
            ' earlier in the request are discarded.
            UserId1.Items.Clear()
            
            ' Set DropDownList items by using the static Broker methods.
            ' The static methods in the Broker classes are more efficient 
            ' than instance methods particularly for code running under ASP.NET
            ' because these methods can implement instance pooling and reuse
            ' of the objects thereby cutting down significantly on the 
            ' amount of objects created and destroyed on each page refresh.
            
            Dim itemValue As String
            Dim itemText As String
            Dim item As ListItem 
            
            ' Only the first maxItems rows in LastName order are loaded. DataBind passes 100.
            For Each itemRecord As UsersRecord In UsersTable.GetRecords(wc,  orderBy, 0, maxItems)
            	
            	' Create the item and add to DropDownList.
                itemValue = Nothing
                itemText = Nothing
            	
                ' Setup the item value by including UserId0's value
                ' formatted for display.
                If itemrecord.UserId0Specified Then
                    itemValue = itemrecord.UserId0.ToString
                        
                    itemText = itemRecord.Format(UsersTable.LastName)
                End If
                
                item = New ListItem(itemText, itemValue)
                UserId1.Items.Add(item)
        
            Next
            
            ' The current value may not be among the loaded rows, either as its raw value or in
            ' column format, for example when it lies beyond the first maxItems rows or outside
            ' the where clause. In that case it is added at the top as the selected item, so it is
            ' still shown and posted back unchanged. The placeholder is inserted afterwards, so it
            ' always ends up first, above any such added item.
            If selectedValue IsNot Nothing AndAlso selectedValue.Trim <> "" AndAlso 
                    Not MiscUtils.SetSelectedValue(UserId1, selectedValue) AndAlso 
                    Not MiscUtils.SetSelectedValue(UserId1, CType(UserRolesTable.UserId0, BaseColumn).Format(selectedValue)) Then
                Dim newItemText As String = CType(UserRolesTable.UserId0, BaseColumn).Format(selectedValue)
                Dim newItem As ListItem = New ListItem(newItemText, selectedValue)
                newItem.Selected = true
                UserId1.Items.Insert(0, newItem)
            End If
            
            'Add in --PLEASE_SELECT-- 
            UserId1.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))
            
        End Sub
        
        protected Overridable Sub PopulateRoleIDDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer) 
            ' The RoleID dropdownlist will be populated with choices obtained
            ' from the Roles table
            ' This DropDownList contains RolesTable.Role
            ' values for the text of each option.
            ' Every time the page is loaded, this function is called to 
            ' repopulate the DropDownList by reloading the items from the database so that the 
            ' latest values are always shown in the DropDownList.

            Dim wc As WhereClause = CreateWhereClause_RoleIDDropDownList()

            '  Create the OrderBy clause for the dropdownlist.
            Dim orderBy As OrderBy = new OrderBy(False, True)
            orderBy.Add(RolesTable.Role, OrderByItem.OrderDir.Asc)
            RoleID.Items.Clear()
            
            ' Set DropDownList items by using the static Broker methods.
            ' The static methods in the Broker classes are more efficient 
            ' than instance methods particularly for code running under ASP.NET
            ' because these methods can implement instance pooling and reuse
            ' of the objects thereby cutting down significantly on the 
            ' amount of objects created and destroyed on each page refresh.
            
            Dim itemValue As String
            Dim itemText As String
            Dim item As ListItem 
            
            For Each itemRecord As RolesRecord In RolesTable.GetRecords(wc,  orderBy, 0, maxItems)
            	
            	' Create the item and add to DropDownList.
                itemValue = Nothing
                itemText = Nothing
            	
                ' Setup the item value by including RoleID's value
                ' formatted for display.
                If itemrecord.RoleIDSpecified Then
                    itemValue = itemrecord.RoleID.ToString
                        
                    itemText = itemRecord.Format(RolesTable.Role)
                End If
                
                item = New ListItem(itemText, itemValue)
                RoleID.Items.Add(item)
        
            Next
            
            ' Same rule as the user list: a current role missing from the loaded rows is inserted
            ' and selected, and the placeholder then goes above it.
            If selectedValue IsNot Nothing AndAlso selectedValue.Trim <> "" AndAlso 
                    Not MiscUtils.SetSelectedValue(RoleID, selectedValue) AndAlso 
                    Not MiscUtils.SetSelectedValue(RoleID, CType(UserRolesTable.RoleID, BaseColumn).Format(selectedValue)) Then
                Dim newItemText As String = CType(UserRolesTable.RoleID, BaseColumn).Format(selectedValue)
                Dim newItem As ListItem = New ListItem(newItemText, selectedValue)
                newItem.Selected = true
                RoleID.Items.Insert(0, newItem)
            End If
            
            'Add in --PLEASE_SELECT-- 
            RoleID.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))
            
        End Sub
        
        protected Overridable Sub PopulateProjectIDDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer) 
            ' The ProjectID dropdownlist will be populated with choices obtained
            ' from the Projects table
            ' This DropDownList contains ProjectsTable.ProjectName
            ' values for the text of each option.
            ' Every time the page is loaded, this function is called to 
            ' repopulate the DropDownList by reloading the items from the database so that the 
            ' latest values are always shown in the DropDownList.

            Dim wc As WhereClause = CreateWhereClause_ProjectIDDropDownList()

            '  Create the OrderBy clause for the dropdownlist.
            Dim orderBy As OrderBy = new OrderBy(False, True)
            orderBy.Add(ProjectsTable.ProjectName, OrderByItem.OrderDir.Asc)
            ProjectID.Items.Clear()
            
            ' Set DropDownList items by using the static Broker methods.
            ' The static methods in the Broker classes are more efficient 
            ' than instance methods particularly for code running under ASP.NET
            ' because these methods can implement instance pooling and reuse
            ' of the objects thereby cutting down significantly on the 
            ' amount of objects created and destroyed on each page refresh.
            
            Dim itemValue As String
            Dim itemText As String
            Dim item As ListItem 
            
            For Each itemRecord As ProjectsRecord In ProjectsTable.GetRecords(wc,  orderBy, 0, maxItems)
            	
            	' Create the item and add to DropDownList.
                itemValue = Nothing
                itemText = Nothing
            	
                ' Setup the item value by including ProjectID's value
                ' formatted for display.
                If itemrecord.ProjectIDSpecified Then
                    itemValue = itemrecord.ProjectID.ToString
                        
                    itemText = itemRecord.Format(ProjectsTable.ProjectName)
                End If
                
                item = New ListItem(itemText, itemValue)
                ProjectID.Items.Add(item)
        
            Next
            
            ' Same rule as the user list: a current project missing from the loaded rows is
            ' inserted and selected, and the placeholder then goes above it.
            If selectedValue IsNot Nothing AndAlso selectedValue.Trim <> "" AndAlso 
                    Not MiscUtils.SetSelectedValue(ProjectID, selectedValue) AndAlso 
                    Not MiscUtils.SetSelectedValue(ProjectID, CType(UserRolesTable.ProjectID, BaseColumn).Format(selectedValue)) Then
                Dim newItemText As String = CType(UserRolesTable.ProjectID, BaseColumn).Format(selectedValue)
                Dim newItem As ListItem = New ListItem(newItemText, selectedValue)
                newItem.Selected = true
                ProjectID.Items.Insert(0, newItem)
            End If
            
            'Add in --PLEASE_SELECT-- 
            ProjectID.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))
            
        End Sub
        
#End Region

#Region "Custom Methods and other Subs"

        Public Overridable Sub UserId1AddRecordLink_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs) 
        	
        	Dim url As String = "../users/AddUsersPage.aspx"
        	Dim redirected As Boolean = True
            Dim invokeArg As String = Nothing
        	Dim appRelativeVirtualPath As String = Nothing
        	Dim originalUrl As String = Nothing
            Dim originalModuleRelativeVirtualPath As String = Nothing
            
            Try
                DbUtils.StartTransaction
                ' The control first fills URL tokens from its record, then the page applies its
                ' own changes. A failure in either step rolls back, shows the message as a script
                ' alert, flags the page as in error and cancels the redirect.
                url = Me.ModifyRedirectUrl(url, "", False)
                url = Page.ModifyRedirectUrl(url, "", False)
                Page.CommitTransaction(sender)
            Catch ex0 As Exception
                
                Page.RollBackTransaction(sender) 
                redirected = False
                Page.ErrorOnPage = True
                
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex0.Message)
                
            Finally
                DbUtils.EndTransaction
            End Try
            ' Response.Redirect is called outside the Try, so ending the response there cannot
            ' reach the rollback in the Catch above. The transaction has already been committed
            ' and ended at this point.
            If redirected Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
            ElseIf Not invokeArg Is Nothing Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
            
        End Sub
        
        ''' <summary>
        ''' Same flow as UserId1AddRecordLink_Click, leading to the add-project page.
        ''' </summary>
        Public Overridable Sub ProjectIDAddRecordLink_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs) 
        	
        	Dim url As String = "../Projects/AddProjectsPage.aspx"
        	Dim redirected As Boolean = True
            Dim invokeArg As String = Nothing
        	Dim appRelativeVirtualPath As String = Nothing
        	Dim originalUrl As String = Nothing
            Dim originalModuleRelativeVirtualPath As String = Nothing
            
            Try
                DbUtils.StartTransaction
                url = Me.ModifyRedirectUrl(url, "", False)
                url = Page.ModifyRedirectUrl(url, "", False)
                Page.CommitTransaction(sender)
            Catch ex0 As Exception
                
                Page.RollBackTransaction(sender) 
                redirected = False
                Page.ErrorOnPage = True
                
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex0.Message)
                
            Finally
                DbUtils.EndTransaction
            End Try
            ' As above, the redirect stays outside the Try so it cannot trigger the rollback.
            If redirected Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
            ElseIf Not invokeArg Is Nothing Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
            
        End Sub
        
        Protected Overridable Sub UserId1_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs)
        
            ' The value is read from the posted request. If it is not in the list, by raw or
            ' formatted value, it is inserted at the top and selected so the user's choice is
            ' kept.
            Dim selectedVal as String = MiscUtils.GetValueSelectedPageRequest(Me.UserId1)
            If selectedVal IsNot Nothing AndAlso selectedVal.Trim <> "" AndAlso 
                    Not MiscUtils.SetSelectedValue(UserId1, selectedVal) AndAlso 
                    Not MiscUtils.SetSelectedValue(UserId1, CType(UserRolesTable.UserId0, BaseColumn).Format(selectedVal)) Then
                Dim newItemText As String = CType(UserRolesTable.UserId0, BaseColumn).Format(selectedVal)
                Dim newItem As ListItem = New ListItem(newItemText, selectedVal)
                newItem.Selected = true
                UserId1.Items.Insert(0, newItem)
            End If
            
        End Sub
        
        Protected Overridable Sub RoleID_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs)
        
            ' Same rule as for the user list, applied to the role list.
            Dim selectedVal as String = MiscUtils.GetValueSelectedPageRequest(Me.RoleID)
            If selectedVal IsNot Nothing AndAlso selectedVal.Trim <> "" AndAlso 
                    Not MiscUtils.SetSelectedValue(RoleID, selectedVal) AndAlso 
                    Not MiscUtils.SetSelectedValue(RoleID, CType(UserRolesTable.RoleID, BaseColumn).Format(selectedVal)) Then
                Dim newItemText As String = CType(UserRolesTable.RoleID, BaseColumn).Format(selectedVal)
                Dim newItem As ListItem = New ListItem(newItemText, selectedVal)
                newItem.Selected = true
                RoleID.Items.Insert(0, newItem)
            End If
            
        End Sub
        
        Protected Overridable Sub ProjectID_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs)
        
            Dim selectedVal as String = MiscUtils.GetValueSelectedPageRequest(Me.ProjectID)
            If selectedVal IsNot Nothing AndAlso selectedVal.Trim <> "" AndAlso 
                    Not MiscUtils.SetSelectedValue(ProjectID, selectedVal) AndAlso 
                    Not MiscUtils.SetSelectedValue(ProjectID, CType(UserRolesTable.ProjectID, BaseColumn).Format(selectedVal)) Then
                Dim newItemText As String = CType(UserRolesTable.ProjectID, BaseColumn).Format(selectedVal)
                Dim newItem As ListItem = New ListItem(newItemText, selectedVal)
                newItem.Selected = true
                ProjectID.Items.Insert(0, newItem)
            End If
            
        End Sub
        
        Private _IsNewRecord As Boolean = True
        Public Overridable Property IsNewRecord() As Boolean
            Get
                Return _IsNewRecord
            End Get
            Set (ByVal value As Boolean)
                _IsNewRecord = value
            End Set
        End Property
        
        Private _DataChanged As Boolean = False
        Public Overridable Property DataChanged() As Boolean
            Get
                Return _DataChanged
            End Get
            Set (ByVal value As Boolean)
                _DataChanged = value
            End Set
        End Property
        
        Private _ResetData As Boolean = False
        Public Overridable Property ResetData() As Boolean
            Get
                Return _ResetData
            End Get
            Set (ByVal value As Boolean)
                _ResetData = value
            End Set
        End Property
        
        Public Property RecordUniqueId() As String
            Get
                ' The key is kept in view state so it survives postbacks. DataSource is a plain
                ' field and starts as Nothing on each request.
                Return CType(ViewState("BaseUserRolesRecordControl_Rec"), String)
            End Get
            Set (ByVal value As String)
                ViewState("BaseUserRolesRecordControl_Rec") = value
            End Set
        End Property
        
        private _DataSource As UserRolesRecord
        public Property DataSource() As UserRolesRecord
            Get
                return _DataSource
            End Get
            Set (ByVal value As UserRolesRecord)
                _DataSource = value
            End Set
        End Property
        
		
		Private _checkSum As String
		Public Overridable Property CheckSum() As String
            Get
                Return _checkSum
            End Get
            Set (ByVal value As String)
                _checkSum = value
            End Set
        End Property
        
        Private _TotalPages As Integer
        Public Property TotalPages() As Integer
            Get
                Return _TotalPages
            End Get
            Set (ByVal value As Integer)
                _TotalPages = value
            End Set
        End Property
        
        Private _PageIndex As Integer
        Public Property PageIndex() As Integer
            Get
                Return _PageIndex
            End Get
            Set (ByVal value As Integer)
                _PageIndex = value
            End Set
        End Property
        
        Private _DisplayLastPage As Boolean
        Public Property DisplayLastPage() As Boolean
            Get
                Return _DisplayLastPage
            End Get
            Set (ByVal value As Boolean)
                _DisplayLastPage = value
            End Set
        End Property

        Public ReadOnly Property UserRolesTitle() As System.Web.UI.WebControls.Literal
            Get
                Return CType(MiscUtils.FindControlRecursively(Me, "UserRolesTitle"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        
        Public ReadOnly Property UserIDLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(MiscUtils.FindControlRecursively(Me, "UserIDLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        
        Public ReadOnly Property RoleIDLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(MiscUtils.FindControlRecursively(Me, "RoleIDLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        
        Public ReadOnly Property ProjectIDLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(MiscUtils.FindControlRecursively(Me, "ProjectIDLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        
        Public ReadOnly Property UserId1() As System.Web.UI.WebControls.DropDownList
            Get
                Return CType(MiscUtils.FindControlRecursively(Me, "UserId1"), System.Web.UI.WebControls.DropDownList)
            End Get
        End Property
        
        Public ReadOnly Property UserId1AddRecordLink() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(MiscUtils.FindControlRecursively(Me, "UserId1AddRecordLink"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
        
        Public ReadOnly Property RoleID() As System.Web.UI.WebControls.DropDownList
            Get
                Return CType(MiscUtils.FindControlRecursively(Me, "RoleID"), System.Web.UI.WebControls.DropDownList)
            End Get
        End Property
        
        Public ReadOnly Property ProjectID() As System.Web.UI.WebControls.DropDownList
            Get
                Return CType(MiscUtils.FindControlRecursively(Me, "ProjectID"), System.Web.UI.WebControls.DropDownList)
            End Get
        End Property
        
        Public ReadOnly Property ProjectIDAddRecordLink() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(MiscUtils.FindControlRecursively(Me, "ProjectIDAddRecordLink"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
#End Region

#Region "Section 4: Do not modify this section."

        ' This function replaces tokens in the URL with values from the record
        Public Overrides Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
            Dim rec As UserRolesRecord = Nothing
            Try
                rec = Me.GetRecord
            Catch
            End Try 
            ' A failed GetRecord is ignored unless the URL contains "{" tokens, which need record
            ' values to replace them.
            If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                ' this means we could not get a record object, but we need one since the url needs parameters
                Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
            End If
            
            Return ModifyRedirectURL(url, arg, rec, bEncrypt)
        End Function


        ''' <summary>
        ''' Prefers the record already loaded in this request. Otherwise it reads the record by
        ''' RecordUniqueId, and it throws when neither is available.
        ''' </summary>
        Public Function GetRecord() As UserRolesRecord
            If Not Me.DataSource Is Nothing Then
                Return Me.DataSource
            End If
            
            If Not Me.RecordUniqueId Is Nothing Then
                Return UserRolesTable.GetRecord(Me.RecordUniqueId, True)
            End If
            
            Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
        End Function

        ''' <summary>
        ''' The hosting page must be a BaseApplicationPage; CType throws otherwise.
        ''' </summary>
        Public ReadOnly Property Page() As BaseApplicationPage
            Get
                Return CType(MyBase.Page, BaseApplicationPage)
            End Get
        End Property
#End Region

End Class
 
 End Namespace
