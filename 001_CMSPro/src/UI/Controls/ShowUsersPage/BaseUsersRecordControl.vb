#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports CMSPro.Business
Imports CMSPro.Business.Shared
Imports CMSPro.UI
Imports CMSPro.UI.Controls.ShowUsersPage

#End Region

  
Namespace UI.Controls.ShowUsersPage

#Region "Section 1: Do not modify this section."

''' <summary>
''' Shows one Users record read-only, picked either by the key kept in view state or by the "Users"
''' query-string value. The checksum taken at first display lets SaveData refuse to write over
''' changes made by someone else in the meantime.
''' </summary>
Public Class BaseUsersRecordControl
        Inherits CMSPro.UI.BaseApplicationRecordControl

        Public Sub New()
            MyBase.New()
            ' A control counts as new until DataBind finds a record that already exists in the
            ' database.
            Me._IsNewRecord = true
            Me._DataChanged = false
            Me._ResetData = false
        End Sub

        Protected Overridable Sub Control_Init(Byval sender As Object, Byval e as EventArgs) handles MyBase.Init
            AddHandler Me.UsersDialogEditButton.Click, AddressOf UsersDialogEditButton_Click
        
        End Sub
        
        Protected Overridable Sub Control_Load(Byval sender As Object, Byval e as EventArgs) handles MyBase.Load
        End Sub
        
        ''' <summary>
        ''' The stored key wins over the query string, so after the first bind, postbacks reload the
        ''' same record even if the address changes.
        ''' </summary>
        Public Overridable Sub LoadData()
            ' Load the data from the database into the DataSource.
            
            If (Not (Me.RecordUniqueId) Is Nothing) AndAlso ((Me.RecordUniqueId.Trim <> "")) Then
                ' Load by Primary Key.
                ' The static Get method on the Table class is a simpler way to
                ' retrieve a single record, but it doesn't allow you specify a
                ' LockType, so we need to call the GetRecord method on Table.
                Me.DataSource = UsersTable.GetRecord(Me.RecordUniqueId, true)
                Return
            End If
            Dim wc As WhereClause = Me.CreateWhereClause()
            If wc Is Nothing OrElse (Not wc.RunQuery) Then
                Me.DataSource = new UsersRecord()
                Return
            End If
            ' Retrieve the record and assign it to the Datasource.
            ' The call to Table.GetRecords retrieves a collection of records,
            ' based on the where clause of the query.  If you need to
            ' do anything with the resulting record, make sure to first check
            ' that at least one record was retrieved.
            Dim list() As UsersRecord = UsersTable.GetRecords(wc, Nothing, 0, 2)
            If list.Length = 0 Then
                Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
            End If
            ' The record is fetched again by its key so that it comes back through the same
            ' locking GetRecord call as the key path above.
            Me.DataSource = UsersTable.GetRecord(list(0).GetID.ToXmlString(), true)
        End Sub

        Public Overrides Sub DataBind()
            ' The DataBind method binds the user interface controls to the values
            ' of the record that are in the Datasource.  You may write custom
            ' formatting logic here or call your own base function which performs
            ' some formatting logic automatically.
            ' Make sure to call the base class's function
            MyBase.DataBind()
             
            ' Make sure that the DataSource is initialized.
            If Me.DataSource Is Nothing Then
               Return
            End If
            
            ' Call the Set methods for each controls on the panel

            If (Not (Me.DataSource.GetCheckSumValue()) Is Nothing) AndAlso (Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "") Then
                Me.CheckSum = Me.DataSource.GetCheckSumValue().Value
            End If
             
                  
    
            ' The value is HTML-encoded before it is measured. At 100 or more encoded characters
            ' only the first 100 are kept and "..." is added. For example, 250 encoded characters
            ' give 100 characters plus "...", 103 in all. Entities such as "&amp;" count as five
            ' characters here.
            If Me.DataSource.emailSpecified Then
                Dim orig_email As String = Me.DataSource.Format(UsersTable.email)
                orig_email = HttpUtility.HtmlEncode(orig_email)
                If (Not (orig_email) Is Nothing) Then
                    Dim max_length As Integer = Len(orig_email)
                    If max_length > 100 Then max_length = 100
                    If max_length = 100 then
                        Dim encoded_email As String = NetUtils.EncodeStringForHtmlDisplay(orig_email.Substring(0, max_length))
                        encoded_email &= "..."
                        orig_email = encoded_email
                    End If
                
                End If
                email.Text = orig_email
            Else
                email.Text = UsersTable.email.Format(UsersTable.email.DefaultValue)
            End If
            ' A blank value becomes a non-breaking space so the Literal still writes something to
            ' the page.
            If email.Text Is Nothing OrElse email.Text.Trim = "" Then
                email.Text = "&nbsp;"
            End If
          
                  
    
            If Me.DataSource.FirstNameSpecified Then
                Dim orig_FirstName As String = Me.DataSource.Format(UsersTable.FirstName)
                orig_FirstName = HttpUtility.HtmlEncode(orig_FirstName)
                If (Not (orig_FirstName) Is Nothing) Then
                    Dim max_length As Integer = Len(orig_FirstName)
                    If max_length > 100 Then max_length = 100
                    If max_length = 100 then
                        Dim encoded_FirstName As String = NetUtils.EncodeStringForHtmlDisplay(orig_FirstName.Substring(0, max_length))
                        encoded_FirstName &= "..."
                        orig_FirstName = encoded_FirstName
                    End If
                
                End If
                FirstName.Text = orig_FirstName
            Else
                FirstName.Text = UsersTable.FirstName.Format(UsersTable.FirstName.DefaultValue)
            End If
            If FirstName.Text Is Nothing OrElse FirstName.Text.Trim = "" Then
                FirstName.Text = "&nbsp;"
            End If
          
                  
    
            If Me.DataSource.LastNameSpecified Then
                Dim orig_LastName As String = Me.DataSource.Format(UsersTable.LastName)
                orig_LastName = HttpUtility.HtmlEncode(orig_LastName)
                If (Not (orig_LastName) Is Nothing) Then
                    Dim max_length As Integer = Len(orig_LastName)
                    If max_length > 100 Then max_length = 100
                    If max_length = 100 then
                        Dim encoded_LastName As String = NetUtils.EncodeStringForHtmlDisplay(orig_LastName.Substring(0, max_length))
                        encoded_LastName &= "..."
                        orig_LastName = encoded_LastName
                    End If
                
                End If
                LastName.Text = orig_LastName
            Else
                LastName.Text = UsersTable.LastName.Format(UsersTable.LastName.DefaultValue)
            End If
            If LastName.Text Is Nothing OrElse LastName.Text.Trim = "" Then
                LastName.Text = "&nbsp;"
            End If
          
                  
    
            If Me.DataSource.UserName0Specified Then
                Dim orig_UserName1 As String = Me.DataSource.Format(UsersTable.UserName0)
                orig_UserName1 = HttpUtility.HtmlEncode(orig_UserName1)
                If (Not (orig_UserName1) Is Nothing) Then
                    Dim max_length As Integer = Len(orig_UserName1)
                    If max_length > 100 Then max_length = 100
                    If max_length = 100 then
                        Dim encoded_UserName1 As String = NetUtils.EncodeStringForHtmlDisplay(orig_UserName1.Substring(0, max_length))
                        encoded_UserName1 &= "..."
                        orig_UserName1 = encoded_UserName1
                    End If
                
                End If
                UserName1.Text = orig_UserName1
            Else
                UserName1.Text = UsersTable.UserName0.Format(UsersTable.UserName0.DefaultValue)
            End If
            If UserName1.Text Is Nothing OrElse UserName1.Text.Trim = "" Then
                UserName1.Text = "&nbsp;"
            End If
          
            ' IsNewRecord and RecordUniqueId come from the bound record. They go to view state, so
            ' Delete, GetRecord and the next LoadData rely on this step having run.
            Me.IsNewRecord = true
            If Me.DataSource.IsCreated
                Me.IsNewRecord = false
                Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
            End If
        End Sub

        ''' <summary>
        ''' LoadData must run first. The whole record is saved, and the checksum check needs the
        ''' current database value. No comparison takes place when no checksum is held.
        ''' </summary>
        Public Overridable Sub SaveData()
            ' 1. Load the existing record from the database. Since we save the entire record, this ensures 
            ' that fields that are not displayed also properly initialized.
            LoadData
            
            ' The checksum logic prevents the record from being updated if it has been modified since the last time it was loaded.
            If (Not (Me.DataSource.GetCheckSumValue()) Is Nothing) AndAlso Me.CheckSum IsNot Nothing AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue().Value Then
                Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
            End If
            
            ' 2. Validate the data.  Override in the final class to add your own
            ' validation. Be sure to call this base class's Validate method also.
            Me.Validate
            
            ' 3. Set the values in the record with data from UI controls.
            Me.GetUIData
            
            ' 4. Save in the database.
            ' We should not save the record if the data did not change. It also would save a history record in the database even though
            ' nothing got changed.
            ' Save the record to the database if any of the values were actually changed from what was in the database.
            If Me.DataSource.IsAnyValueChanged
                Me.DataSource.Save
            End If
            ' These flags make PreRender reload and rebind. Clearing the checksum lets DataBind
            ' take the one from the saved record.
            Me.DataChanged = true
            Me.ResetData = True
            Me.CheckSum = ""
        End Sub
       
        ''' <summary>
        ''' Every field on this panel is a Literal, so no control gives a value back here.
        ''' </summary>
        Public Overridable Sub GetUIData()
            ' This is called in SaveData.  Each DataBoundControl on the panel is asked to give the new field values
            ' that they contain and these are assigned to the corresponding fields of the DataSource.  The
            ' DataSource will be saved by SaveData.
            
                         
        End Sub

      
        ''' <summary>
        ''' This clears the table's inner filter first, so that filter cannot narrow the lookup. A
        ''' missing or blank "Users" parameter is an error. The parameter may be an XML key or a
        ''' bare UserId0 value.
        ''' </summary>
        Public Overridable Function CreateWhereClause() As WhereClause
                UsersTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = new WhereClause()
            ' Compose the WHERE clause.

            Dim qsArg As String
            qsArg = CType(Page,CMSPro.UI.BaseApplicationPage).Request.QueryString("Users")
            If qsArg Is Nothing OrElse qsArg.Trim = "" Then
                Throw New Exception(Page.GetResourceValue("Err:UrlParamMissing", "CMSPro").Replace("{URL}","Users"))
            End If
            ' The raw parameter goes into the session before its form is checked.
            HttpContext.Current.Session("SelectedID") = qsArg
            If KeyValue.IsXmlKey(qsArg) Then
                Dim pkvalue As KeyValue = KeyValue.XmlToKey(qsArg)
                wc.iAND(UsersTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, pkvalue.GetColumnValue(UsersTable.UserId0).ToString())
            Else
                wc.iAND(UsersTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, qsArg)
            End If

            Return wc
        End Function

        ''' <summary>
        ''' This overload returns a clause with no conditions, after clearing the inner filter.
        ''' </summary>
        Public Overridable Function CreateWhereClause(Byval searchText As String, Byval fromSearchControl as String, Byval AutoTypeAheadSearch As String, Byval AutoTypeAheadWordSeparators As String) As WhereClause
                    UsersTable.Instance.InnerFilter = Nothing
       
            Dim wc As WhereClause = new WhereClause()
            Dim AppRelativeVirtualPath As String = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"), String)
                      
            Return wc
        End Function
	
        ''' <summary>
        ''' Adds the display text for one matching item to resultList. It returns True only when the
        ''' text was not in the list before. Matching ignores case; idx is -1 when prefixText does
        ''' not occur.
        ''' </summary>
        Public Overridable Function FormatSuggestions(Byval prefixText as String, Byval resultItem as String, Byval columnLength as Integer, Byval AutoTypeAheadDisplayFoundText as String, Byval autoTypeAheadSearch as String, Byval AutoTypeAheadWordSeparators as String, Byval resultList As ArrayList) As Boolean
        ' The FormatSuggestions method to return appropriate autotypeahead results
            Dim idx As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
            Dim DisplayItem As String = ""
            Dim WordsStartingWithStartString As Boolean = False
            Dim resultAdded As Boolean = False
            
            If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And idx <> 0
                ' The separator text is used as a pattern. prefixText is escaped, so its
                ' characters always match literally.
                Dim separatorRegex As Regex = New Regex(AutoTypeAheadWordSeparators + Regex.Escape(prefixText), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If separatorRegex.IsMatch(resultItem) Then
                    idx = separatorRegex.Match(resultItem).Index
                    WordsStartingWithStartString = true
                End If
                
                If resultItem(idx).ToString <> " " Then
                    Dim regex2 As Regex = New Regex("\S*" + AutoTypeAheadWordSeparators + Regex.Escape(prefixText), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If regex2.IsMatch(resultItem) Then
                         idx = regex2.Match(resultItem).Index
                        WordsStartingWithStartString = true
                    End If
                End If
            End If
          
            If idx = 0 Or WordsStartingWithStartString Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring")
                If (StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring"))
                    Dim singleWordEndRegex As Regex = New Regex("\S*" + Regex.Escape(prefixText), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso singleWordEndRegex.IsMatch(resultItem)
                            idx = singleWordEndRegex.Match(resultItem).Index
                            WordsStartingWithStartString = true
                    End If
                    
                    ' Here the display starts at the match. For columnLength 20, length 50 and idx
                    ' 10, the 40 characters left are too many, so the result is "..." plus 14
                    ' characters plus "...", 20 in all. At idx 0 it is the first 17 characters
                    ' plus "...".
                    If (Len(resultItem) - idx <= columnLength) Then
                        If (idx = 0) Then
                            DisplayItem = resultItem
                        Else
                            DisplayItem = "..." & resultItem.Substring(idx, Len(resultItem) - idx)
                        End If
                    Else
                        If (idx = 0) Then
                            DisplayItem = resultItem.Substring(idx, columnLength - 3) & "..."
                        Else
                            DisplayItem = "..." & resultItem.Substring(idx, columnLength - 6) & "..."
                        End If
                    End If
                ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring")
                    ' The display is centred on the match. CInt rounds halves to even, so a
                    ' columnLength of 25 gives 12. For columnLength 20, length 80 and idx 30, the
                    ' 20 characters from index 20 are shown with "..." on both sides.
                    Dim start_char As Integer = CInt(columnLength / 2)
                    If Len(resultItem) <= columnLength Then
                        DisplayItem = resultItem
                    ElseIf (idx + Len(prefixText)) = columnLength then
                        DisplayItem = resultItem.Substring(0, columnLength) & "..."
                    ElseIf (Len(resultItem) - idx < start_char) Then
                        DisplayItem = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                    ElseIf idx <= start_char Then
                        DisplayItem = resultItem.Substring(0, columnLength) & "..."
                    Else
                        DisplayItem = "..." & resultItem.Substring(idx - start_char, columnLength) & "..."
                    End If
                    
                    
                ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring")
                    ' idx moves to the first whitespace after the matched text, or to the end of
                    ' the text. The shown text then ends at the end of the matched word.
                    Dim regexSpace As Regex = New Regex("\s", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If regexSpace.IsMatch(resultItem, idx + Len(prefixText)) Then
                        idx = regexSpace.Match(resultItem, idx + Len(prefixText)).Index
                    Else
                        idx = resultItem.Length
                    End If
                    
                    If idx > Len(resultItem) Then
                        idx = Len(resultItem)
                    End If
                    
                    If idx <= columnLength Then
                        If idx = Len(resultItem) Then
                            DisplayItem = resultItem.Substring(0, idx)
                        Else
                            DisplayItem = resultItem.Substring(0, idx) & "..."
                        End If
                    Else
                        If idx = Len(resultItem) Then
                            ' Three characters are taken off for one ellipsis and six for two, so
                            ' the text stays within columnLength.
                            DisplayItem = "..." & resultItem.Substring(idx - (columnLength - 3), columnLength - 3)
                        Else
                            DisplayItem = "..." & resultItem.Substring(idx - (columnLength - 6), columnLength - 6) & "..."
                        End If
                    End If
                End If
                
                'Remove paragraphs and line fromn the string if any.
                Dim resultPrefixIdx As Integer = DisplayItem.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)
                ' The shown text is cut at the first line break at or after the prefix, keeping a
                ' trailing "..." if there was one.
                Dim regexBegin As Regex = New Regex("(" & vbCrLf & "|" & vbLf & ")", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Dim regexBeginIdx As Integer = -1
                If regexBegin.IsMatch(DisplayItem, resultPrefixIdx) Then
                    regexBeginIdx = regexBegin.Match(DisplayItem, resultPrefixIdx).Index
                End If
                If regexBeginIdx > -1 Then
                    If DisplayItem.EndsWith("...") Then
                        DisplayItem = DisplayItem.Substring(0, regexBeginIdx) + "..."
                    Else
                        DisplayItem = DisplayItem.Substring(0, regexBeginIdx)
                    End If
                End If
                ' With RightToLeft the search runs back from the prefix position. Text up to and
                ' including the nearest earlier line break is dropped, and a leading "..." is
                ' kept.
                Dim regexEnd As Regex = New Regex("(" & vbCrLf & "|" & vbLf & ")", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.RightToLeft)
                Dim regexEndIdx As Integer = -1
                If regexEnd.IsMatch(DisplayItem, resultPrefixIdx) Then
                    regexEndIdx = regexEnd.Match(DisplayItem, resultPrefixIdx).Index
                End If
                If regexEndIdx > -1 Then
                    If DisplayItem.StartsWith("...") Then
                        DisplayItem = "..." + DisplayItem.Substring(regexEndIdx + regexEnd.Match(DisplayItem, resultPrefixIdx).Length)
                    Else
                        DisplayItem = DisplayItem.Substring(regexEndIdx + regexEnd.Match(DisplayItem, resultPrefixIdx).Length)
                    End If
                End If
                
                ' Suggestions that would look the same are added only once.
                If Not DisplayItem Is Nothing AndAlso Not resultList.Contains(DisplayItem) Then
                    resultList.Add(DisplayItem)
                    resultAdded = true
                End If
            End If
            
            Return resultAdded
        End Function
        
        Public Overridable Sub Validate()
        End Sub
        
        ''' <summary>
        ''' A record that was never saved is left alone. Otherwise the key stored by DataBind picks
        ''' the row to delete.
        ''' </summary>
        Public Overridable Sub Delete()
            ' This is called when the user clicks a "Delete" button.  It deletes
            ' the record that is currently loaded into the page.
            ' This sample performs a physical delete of the specified record.
            ' However, a soft delete can also be implemented, to allow for the 
            ' ability to recover the record at a later time and preserve the integrity
            ' of the relationship. You can implement soft delete by setting an active
            ' field as false ("active=no", for example).
            If(Me.IsNewRecord) Then
                Return 
            End If

            Dim key As KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)
            UsersTable.DeleteRecord(key)
            
        End Sub
 
        ''' <summary>
        ''' Reloading happens only on a page refresh or after a save or reset, and never when the
        ''' page already has an error, so the data shown is left unchanged. Failures show as a
        ''' script alert instead of being raised. The transaction is always ended.
        ''' </summary>
        Private Sub Control_PreRender(sender as object, e as EventArgs) Handles MyBase.PreRender
            ' 1. Load the existing record from the database.
            ' 2. Populate the UI controls with the values from the DataSource.
            Try
                DbUtils.StartTransaction
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh  OrElse Me.DataChanged OrElse Me.ResetData) Then
                    Me.LoadData
                    Me.DataBind
                End If
            Catch ex As Exception
                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
        
        End Sub
        
        ' To customize, override this method in BaseUsersRecordControl.
        Protected Overloads Overrides Sub LoadViewState( ByVal savedState As Object)
            ' Blank stored values are not restored, so the values from the constructor stay.
            MyBase.LoadViewState(savedState)

            Dim isNewRecordValue as String = CType(ViewState("IsNewRecord"), String)
            If isNewRecordValue IsNot Nothing AndAlso isNewRecordValue.Trim <> "" Then
                Me.IsNewRecord = Boolean.Parse(isNewRecordValue)
            End If
            Dim cks as String = CType(ViewState("CheckSum"), String)
            If cks IsNot Nothing AndAlso cks.Trim <> "" Then
                Me.CheckSum = cks
            End If
                     
        End Sub

        ' To customize, override this method in BaseUsersRecordControl.
        Protected Overloads Overrides Function SaveViewState() As Object
            ' Boolean.ToString writes "True" or "False", which LoadViewState reads back with
            ' Boolean.Parse.
            ViewState("IsNewRecord") = Me.IsNewRecord.ToString
            ViewState("CheckSum") = Me.CheckSum
                    
            Return MyBase.SaveViewState
        End Function
        Public Overridable Sub UsersDialogEditButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 
        
            ' ModifyRedirectUrl fills in {PK} from the current record. The control runs first,
            ' then the page.
            Dim AspxToRedirectTo As String = "../users/EditUsersPage.aspx?Users={PK}"
            
            Dim populate_Succesful As Boolean = True  ' Set to False in case of any problem while reading records
            Dim TargetKey As String = Nothing
            Dim source_tableName As String = Nothing
            Dim searchCirterianame As String = Nothing  'name of the search criteria
            Dim writeUniqueKey As String = Nothing        
        
            Try
                DbUtils.StartTransaction()
                
                AspxToRedirectTo = Me.ModifyRedirectUrl(AspxToRedirectTo, "", False)
                AspxToRedirectTo = Page.ModifyRedirectUrl(AspxToRedirectTo, "", False)
                
                        
                Page.CommitTransaction(sender)
            Catch ex As Exception
                Page.RollBackTransaction(sender)
                populate_Succesful = False
                Me.Page.ErrorOnPage = True
            
                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction()    
            End Try
                    
            ' The redirect sits outside the Try, so its end-of-response exception is not caught
            ' and shown as an error.
            If populate_Succesful
                Page.ShouldSaveControlsToSession = True

                CType(Me.Page, BaseApplicationPage).Response.Redirect(AspxToRedirectTo)
            ElseIf Not (TargetKey) Is Nothing AndAlso Not populate_Succesful Then
                Page.ShouldSaveControlsToSession = True
                Page.CloseWindow(true)
            End If
            
             End Sub
        
        
        Public Overridable Property IsNewRecord() As Boolean
            Set(ByVal Value As Boolean)
                _IsNewRecord = Value
            End Set
            
            Get
                Return (_IsNewRecord)
            End Get
        End Property
        Private _IsNewRecord As Boolean
            
        Public Overridable Property DataChanged() As Boolean
            Set(ByVal Value As Boolean)
                _DataChanged = Value
            End Set
            
            Get
                Return (_DataChanged)
            End Get
        End Property
        Private _DataChanged As Boolean

        Public Overridable Property ResetData() As Boolean
            Set(ByVal Value As Boolean)
                _ResetData = Value
            End Set
            
            Get
                Return (_ResetData)
            End Get
        End Property
        Private _ResetData As Boolean
      ''' <summary>
      ''' The key lives in view state and survives postbacks. DataSource is an ordinary field, so it
      ''' is empty again on each request until LoadData runs.
      ''' </summary>
      Public Property RecordUniqueId() As String
        Get
            Return CType(ViewState("BaseUsersRecordControl_Rec"), String)
        End Get
        Set(ByVal value As String)
            ViewState("BaseUsersRecordControl_Rec") = value
        End Set
      End Property

      Public Property DataSource() As UsersRecord
        Get
          Return _DataSource
        End Get
        Set(value As UsersRecord)
          _DataSource = value
        End Set
      End Property

      Private _DataSource As UsersRecord
      
      Public Overridable Property CheckSum() As String
        Get
          Return _checkSum
        End Get
        Set(ByVal Value As String)
            _checkSum = Value
        End Set
      End Property
      
      Private _checkSum As String
          
      Public Property [TotalPages]() As Integer
        Get
          Return _TotalPages
        End Get
        Set(ByVal value As Integer)
          _TotalPages = value
        End Set
      End Property
      Private _TotalPages As Integer
      Public Property [PageIndex]() As Integer
        Get
          Return _PageIndex
        End Get
        Set(ByVal value As Integer)
          _PageIndex = value
        End Set
      End Property
      Private _PageIndex As Integer
      Public Property [DisplayLastPage]() As Boolean
        Get
          Return _DisplayLastPage
        End Get
        Set(ByVal value As Boolean)
          _DisplayLastPage = value
        End Set
      End Property
      Private _DisplayLastPage As Boolean
      
    ' Get references to child controls.
        
        
        Public ReadOnly Property email() As System.Web.UI.WebControls.Literal
          Get
            ' Each access searches the child controls again. The result is Nothing when no control
            ' has this ID.
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "email"), System.Web.UI.WebControls.Literal)
          End Get
        End Property
      
        Public ReadOnly Property emailLabel() As System.Web.UI.WebControls.Literal
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "emailLabel"), System.Web.UI.WebControls.Literal)
          End Get
        End Property
      
        Public ReadOnly Property FirstName() As System.Web.UI.WebControls.Literal
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "FirstName"), System.Web.UI.WebControls.Literal)
          End Get
        End Property
      
        Public ReadOnly Property FirstNameLabel() As System.Web.UI.WebControls.Literal
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "FirstNameLabel"), System.Web.UI.WebControls.Literal)
          End Get
        End Property
      
        Public ReadOnly Property LastName() As System.Web.UI.WebControls.Literal
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "LastName"), System.Web.UI.WebControls.Literal)
          End Get
        End Property
      
        Public ReadOnly Property LastNameLabel() As System.Web.UI.WebControls.Literal
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "LastNameLabel"), System.Web.UI.WebControls.Literal)
          End Get
        End Property
      
        Public ReadOnly Property UserName1() As System.Web.UI.WebControls.Literal
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserName1"), System.Web.UI.WebControls.Literal)
          End Get
        End Property
      
        Public ReadOnly Property usernameLabel() As System.Web.UI.WebControls.Literal
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "usernameLabel"), System.Web.UI.WebControls.Literal)
          End Get
        End Property
      
        Public ReadOnly Property UsersDialogEditButton() As System.Web.UI.WebControls.ImageButton
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersDialogEditButton"), System.Web.UI.WebControls.ImageButton)
          End Get
        End Property
      
        Public ReadOnly Property UsersTitle() As System.Web.UI.WebControls.Literal
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersTitle"), System.Web.UI.WebControls.Literal)
          End Get
        End Property
      
        ''' <summary>
        ''' Failures while getting the record are ignored unless the URL holds a "{" marker that
        ''' needs the record. In that case they become the "not initialized" error.
        ''' </summary>
        Public Overrides Function ModifyRedirectUrl(Byval url As String, Byval arg As String, ByVal bEncrypt As Boolean) As String 
           ' Replaces the "{icon}", "{formname}" and "{pk}" marker in the URL with appropriate values.
        Dim Rec As UsersRecord = Nothing
        Try
          Rec = Me.GetRecord()
        Catch ex As Exception
          ' Do Nothing
        End Try        
        If (Rec Is Nothing) AndAlso (url.IndexOf("{") >= 0) Then
            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
        End If
        Return Me.ModifyRedirectUrl(url, arg, Rec, bEncrypt)
        End Function
        
        ''' <summary>
        ''' The order is the loaded record, then a locked fetch by the stored key. With neither, it
        ''' fails.
        ''' </summary>
        Public Function GetRecord() As UsersRecord
          If Not Me.DataSource Is Nothing Then 
            Return Me.DataSource
          End If
          
          If Not Me.RecordUniqueId Is Nothing Then
            Return UsersTable.GetRecord(Me.RecordUniqueId, True)
          End If
          
          ' Localization.
          Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
        End Function

            
        ''' <summary>
        ''' The cast fails when the control sits on a page that does not derive from
        ''' BaseApplicationPage.
        ''' </summary>
        ReadOnly Property Page() As CMSPro.UI.BaseApplicationPage
            Get
                Return CType(MyBase.Page,CMSPro.UI.BaseApplicationPage)
            End Get
        End Property

End Class

#End Region

End Namespace
