#Region "Imports statements"

Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI

Imports CMSPro.Business
Imports CMSPro.UI
Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Data


#End Region

  
Namespace UI.Controls.AddUsersPage

#Region "Section 1: Do not modify this section."

''' <summary>
''' Web form control that shows and edits a single Users record: the text boxes are filled from a
''' UsersRecord in DataBind, written back in GetUIData and stored by SaveData, with a checksum
''' carried across postbacks to catch edits made by someone else in the meantime.
''' </summary>
Public Class BaseUsersRecordControl
        Inherits BaseApplicationRecordControl

        ''' <summary>
        ''' Runs late in the page cycle so a reload happens only after postback handlers have had
        ''' their chance to set DataChanged or ResetData.
        ''' </summary>
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
      
      ' Loading and binding share one database transaction, and any failure is shown to the user
      ' as a script alert instead of an error page.
      Try
        DbUtils.StartTransaction
        If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
            'Load Data from the Database
          Me.LoadData()
          Me.DataBind()
        End If
      Catch ex As Exception
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        ' Sits in Finally so the transaction is closed even when LoadData or DataBind throws.
        DbUtils.EndTransaction
      End Try
    End Sub

    #Region "Event Handlers"

    Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Init
    End Sub

    Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    End Sub

    #End Region

    Public Overridable Property IsNewRecord() As Boolean
      Get
        Return Me._IsNewRecord
      End Get
      Set(ByVal value As Boolean)
        Me._IsNewRecord = value
      End Set
    End Property
    ''' <summary>
    ''' Starts True; DataBind and LoadViewState are the places that change it, and Delete does
    ''' nothing while it stays True.
    ''' </summary>
    Private _IsNewRecord As Boolean = True

    Public Overridable Property DataChanged() As Boolean
      Get
        Return Me._DataChanged
      End Get
      Set(ByVal value As Boolean)
        Me._DataChanged = value
      End Set
    End Property
    ''' <summary>
    ''' Set by SaveData so the next PreRender reloads and rebinds the saved values.
    ''' </summary>
    Private _DataChanged As Boolean = False

    Public Overridable Property ResetData() As Boolean
      Get
        Return Me._ResetData
      End Get
      Set(ByVal value As Boolean)
        Me._ResetData = value
      End Set
    End Property
    Private _ResetData As Boolean = False

    ''' <summary>
    ''' Picks the record in order of preference: the key kept in view state from an earlier bind,
    ''' then the "Users" query string value, and otherwise a blank UsersRecord for an add.
    ''' </summary>
    Public Overridable Sub LoadData()
      If Me.RecordUniqueId IsNot Nothing AndAlso Me.RecordUniqueId.Trim <> "" Then
        Me.DataSource = Business.UsersTable.GetRecord(Me.RecordUniqueId, True)
        Return
      End If
      
      Dim wc As WhereClause = Me.CreateWhereClause()
      ' A Nothing clause (no "Users" query value) or one that should not run leads to an empty
      ' record, so the form opens blank instead of failing.
      If wc Is Nothing OrElse Not wc.RunQuery Then
        Me.DataSource = New UsersRecord()
        ' Initialize an empty record
        Return
      End If
      
			' Retrieve the record from the database
      Dim recList() As UsersRecord = Business.UsersTable.GetRecords(wc, _
            Nothing, 0, 2)
      ' A key was given but matched no row, so the user gets a localized error rather than an
      ' empty form.
      If recList.Length = 0 Then
        Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
      End If
      
      ' Only the first record found is kept, as a copy made by BaseRecord.Copy.
      Me.DataSource = CType(BaseRecord.Copy(recList(0), False), UsersRecord)
    End Sub
    
    ''' <summary>
    ''' Fills each text box from DataSource, using the column's formatted default when the record
    ''' has no value for that field.
    ''' </summary>
    Public Overrides Sub DataBind()
      MyBase.DataBind()
      
      ' Make sure that the DataSource is initialized.
      If Me.DataSource Is Nothing Then
        Return
      End If
      
      ' Validate the version of the data in the database to ensure that
      ' an intervening change has not occurred.
			If (Not (Me.DataSource.GetCheckSumValue()) Is Nothing) Then
				' The checksum is captured only while it is still empty, so the value from the
				' first load survives postbacks through view state and SaveData can compare it
				' with the current row.
				If (Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "") Then
					Me.CheckSum = Me.DataSource.GetCheckSumValue.Value
				End If
			End If
      
      ' For each field, check to see if a value is specified.  If a value is specified,
      ' then format the value for display.  If no value is specified, then either use the 
      ' default value (if on a new record) or display nothing.

      If Me.DataSource.emailSpecified Then
          Dim formattedValue As String = Me.DataSource.Format(UsersTable.email)
          Me.email.Text = formattedValue
      Else
          Me.email.Text = UsersTable.email.Format(UsersTable.email.DefaultValue)
      End If

      If Me.DataSource.FirstNameSpecified Then
          Dim formattedValue As String = Me.DataSource.Format(UsersTable.FirstName)
          Me.FirstName.Text = formattedValue
      Else
          Me.FirstName.Text = UsersTable.FirstName.Format(UsersTable.FirstName.DefaultValue)
      End If

      If Me.DataSource.LastNameSpecified Then
          Dim formattedValue As String = Me.DataSource.Format(UsersTable.LastName)
          Me.LastName.Text = formattedValue
      Else
          Me.LastName.Text = UsersTable.LastName.Format(UsersTable.LastName.DefaultValue)
      End If

      If Me.DataSource.passwordSpecified Then
          Dim formattedValue As String = Me.DataSource.Format(UsersTable.password)
          Me.password.Text = formattedValue
      Else
          Me.password.Text = UsersTable.password.Format(UsersTable.password.DefaultValue)
      End If


      ' The UserName1 text box is bound to the UserName0 column.
      If Me.DataSource.UserName0Specified Then
          Dim formattedValue As String = Me.DataSource.Format(UsersTable.UserName0)
          Me.UserName1.Text = formattedValue
      Else
          Me.UserName1.Text = UsersTable.UserName0.Format(UsersTable.UserName0.DefaultValue)
      End If

      
      ' Set the IsNewRecord property to false to indicate that this 
      ' record is based on an existing database record.
      Me.IsNewRecord = True
      ' Only a record that already exists in the database gets a key; that XML key goes into
      ' RecordUniqueId and makes later LoadData calls fetch by key.
      If Me.DataSource.IsCreated Then
        Me.IsNewRecord = False
        
        ' Set the record id for this record
        Me.RecordUniqueId = CType(Me.DataSource.GetID.ToXmlString(),String)
      End If

    End Sub
    
    ''' <summary>
    ''' Order matters: reload first, then check the checksum, then copy the UI values onto the fresh
    ''' record, so a save never writes over a change made by another user.
    ''' </summary>
    Public Overridable Sub SaveData()
      
      ' Reload the Data and check if concurrency error has occurred
      Me.LoadData()
      ' Throws only when both checksums exist and differ; a record without a checksum value, or a
      ' control with no stored checksum, skips the check.
      If (Not (Me.DataSource.GetCheckSumValue()) Is Nothing) AndAlso _
				Not Me.CheckSum Is Nothing AndAlso _
      Not Me.CheckSum = Me.DataSource.GetCheckSumValue.Value Then
        Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
      End If
      
      ' Validate the data before performing the save
      Me.Validate()
      Me.GetUIData()
      ' Skips the database write when the parsed values match what was loaded.
      If Me.DataSource.IsAnyValueChanged Then
        Me.DataSource.Save()
      End If
      
      Me.DataChanged = True
      Me.ResetData = True
      
      ' Clearing the checksum lets the rebind in PreRender capture the value of the row just
      ' saved.
      Me.CheckSum = ""
    End Sub

    ''' <summary>
    ''' Copies text box contents onto DataSource by parsing each one against its column; SaveData
    ''' calls it after LoadData has set DataSource.
    ''' </summary>
    Public Overridable Sub GetUIData()
    
      ' If the current DataSource is not editable, then create a new
      ' editable instance.
      Dim col As BaseColumn
      Dim isReadOnlyDataSource As Boolean = False
      ' If any column has the type with code 19, the loaded record is swapped for a new, empty
      ' UsersRecord before parsing.
      For Each col In Business.UsersRecord.TableUtils.TableDefinition.Columns
        If col.ColumnType.Equals(CType(19, BaseColumn.ColumnTypes)) Then
          isReadOnlyDataSource = True
        End If
      Next
      If isReadOnlyDataSource Then
        Me.DataSource = new UsersRecord()
      End If

      Me.DataSource.Parse(Me.email.Text, UsersTable.email)
      Me.DataSource.Parse(Me.FirstName.Text, UsersTable.FirstName)
      Me.DataSource.Parse(Me.LastName.Text, UsersTable.LastName)
      ' In password mode the browser does not echo the value back, so a blank box means "keep the
      ' current password"; the value is also left alone when it equals the formatted stored one.
      If Me.password.TextMode <> TextBoxMode.Password OrElse _
				Me.password.Text.Trim <> "" Then
				Dim formattedVal As String = Me.DataSource.Format(UsersTable.password)
				If Me.password.Text.Trim <> formattedVal Then
					Me.DataSource.Parse(Me.password.Text, UsersTable.password)
				End If
      End If
      Me.DataSource.Parse(Me.UserName1.Text, UsersTable.UserName0)
    End Sub

    ''' <summary>
    ''' Builds the lookup filter from the "Users" query string value, which may be an XML key or a
    ''' plain UserId0 value.
    ''' </summary>
    Public Overridable Function CreateWhereClause() As WhereClause
    ' Clears any filter left on the shared table instance so it does not combine with this clause.
    Business.UsersTable.Instance.InnerFilter = Nothing
    Dim wc As WhereClause = New WhereClause()
    Dim qs_Users As String = CType(Page, BaseApplicationPage).Request.QueryString("Users")
        If qs_Users Is Nothing OrElse qs_Users.Trim = "" Then
            ' Returning Nothing tells LoadData to start a blank record.
            Return Nothing
        End If
        ' The raw query value is also kept in session under "SelectedID" for use elsewhere.
        HttpContext.Current.Session("SelectedID") = qs_Users
        If KeyValue.IsXmlKey(qs_Users) Then
            ' Pulls the UserId0 value out of the XML key so the filter compares a plain value.
            Dim pkValue As KeyValue = KeyValue.XmlToKey(qs_Users)
            
            wc.iAND(UsersTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, CType(pkValue.GetColumnValue(UsersTable.UserId0).ToString(), String))
        Else
            
            wc.iAND(UsersTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, qs_Users)
        End If
        
    Return wc
  End Function

    ''' <summary>
    ''' Overload used for search requests; it clears the table filter and returns a clause with no
    ''' conditions, so nothing is filtered.
    ''' </summary>
    Public Overridable Function CreateWhereClause(searchText As String, fromSearchControl As String _
                    , AutoTypeAheadSearch As String, AutoTypeAheadWordSeparators As String) As WhereClause
    Business.UsersTable.Instance.InnerFilter = Nothing
    Dim wc As WhereClause = New WhereClause()
    Dim apppath As String = HttpContext.Current.Session("AppRelatvieVirtualPath")
    
    Return wc
  End Function


    ''' <summary>
    ''' Turns one matching value into a shortened suggestion string, adds it to resultList unless it
    ''' is already there, and returns True only when it was added.
    ''' </summary>
    Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, _
        ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, _
        ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean

        Dim alreadyAdded As Boolean = False
        ' Case-insensitive position of the typed text, -1 when absent; a value of 0 means the item
        ' starts with it.
        Dim valueCharacterIndex As Integer = BaseClasses.Utils.StringUtils.InvariantLCase(resultItem).IndexOf(BaseClasses.Utils.StringUtils.InvariantLCase(prefixText))
        Dim isMatchAtWordStarting As Boolean
        Dim formattedText As String = ""
        isMatchAtWordStarting = False
        alreadyAdded = False

        ' In word-start mode a match in mid-item counts only if it follows a separator pattern;
        ' AutoTypeAheadWordSeparators is used as raw regex text, so it must be a valid pattern.
        If BaseClasses.Utils.StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And Not valueCharacterIndex = 0 Then

            ' Example with separator " ", prefix "jo" and item "Mary Jones": IndexOf gives 5, the
            ' pattern " jo" matches at 4, so the index becomes 4 and the match counts as a word
            ' start.
            Dim regExStartingMatch As New Regex(AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
            If regExStartingMatch.IsMatch(resultItem) Then
                valueCharacterIndex = regExStartingMatch.Match(resultItem).Index
                isMatchAtWordStarting = True
            End If

            ' When the character at the found index is not a space, the match is widened back over
            ' the non-space run before the separator, so the whole word is shown.
            If resultItem.Chars(valueCharacterIndex).ToString <> Global.Microsoft.VisualBasic.ChrW(32) Then

                regExStartingMatch = New Regex("\S*" + AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                If regExStartingMatch.IsMatch(resultItem) Then
                    valueCharacterIndex = regExStartingMatch.Match(resultItem).Index
                    isMatchAtWordStarting = True
                End If

            End If

        End If

        ' Items that start with the text, match at a word start, or are searched anywhere get
        ' formatted; all others are left out and False is returned.
        If valueCharacterIndex = 0 Or isMatchAtWordStarting Or BaseClasses.Utils.StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
            Dim regHavingSpace As Regex
            ' Beginning mode shows the text from the match onward, cut to columnLength with "..."
            ' marking removed parts; for "Mary Jones" at index 4 and columnLength 20, 10 - 4 = 6
            ' fits, giving "... Jones".
            If BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then

                regHavingSpace = New Regex("\S*" + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                If BaseClasses.Utils.StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then

                    If regHavingSpace.IsMatch(resultItem) Then
                        valueCharacterIndex = regHavingSpace.Match(resultItem).Index
                        isMatchAtWordStarting = True
                    End If

                End If

                ' When the tail from the match fits, only the part before it is dropped; otherwise
                ' three or six characters are kept free for the ellipses.
                If (Len(resultItem) - valueCharacterIndex) <= columnLength Then
                    If valueCharacterIndex = 0 Then
                        formattedText = resultItem
                    Else
                        formattedText = "..." + resultItem.Substring(valueCharacterIndex, Len(resultItem) - valueCharacterIndex)
                    End If
                ElseIf valueCharacterIndex = 0 Then
                    formattedText = resultItem.Substring(valueCharacterIndex, columnLength - 3) + "..."
                Else

                    formattedText = "..." + resultItem.Substring(valueCharacterIndex, columnLength - 6) + "..."
                End If

            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then

                ' Half the display width; CType rounds to the nearest even value, so a
                ' columnLength of 7 gives 4 and 5 gives 2.
                Dim middleValue As Integer = CType((columnLength / 2), Int32)
                ' Middle mode centres the match in a window of columnLength characters: for length
                ' 30, columnLength 10, index 12 and prefix length 2, none of the earlier cases
                ' apply and the result is "..." + the 10 characters from 7 + "...".
                If Len(resultItem) <= columnLength Then
                    formattedText = resultItem
                ElseIf valueCharacterIndex + Len(prefixText) = columnLength Then
                    formattedText = resultItem.Substring(0, columnLength) + "..."
                ElseIf (Len(resultItem) - valueCharacterIndex) < middleValue Then
                    formattedText = "..." + resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                ElseIf valueCharacterIndex <= middleValue Then
                    formattedText = resultItem.Substring(0, columnLength) + "..."
                Else
                    formattedText = "..." + resultItem.Substring(valueCharacterIndex - middleValue, columnLength) + "..."
                End If

            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then

                Dim regExMatch As New Regex("\s", RegexOptions.IgnoreCase)
                If regExMatch.IsMatch(resultItem, valueCharacterIndex + Len(prefixText)) Then
                    valueCharacterIndex = regExMatch.Match(resultItem, valueCharacterIndex + Len(prefixText)).Index
                Else
                    valueCharacterIndex = resultItem.Length
                End If

                If valueCharacterIndex > Len(resultItem) Then
                    valueCharacterIndex = Len(resultItem)
                End If

                ' A cut point within columnLength shows the item from its start; otherwise a
                ' window ending at the cut point is shown, with columnLength less three or six
                ' characters to leave room for the ellipses.
                If valueCharacterIndex <= columnLength Then
                    If valueCharacterIndex = Len(resultItem) Then
                        formattedText = resultItem.Substring(0, valueCharacterIndex)
                    Else
                        formattedText = resultItem.Substring(0, valueCharacterIndex) + "..."
                    End If
                Else
                    If valueCharacterIndex = Len(resultItem) Then
                        formattedText = "..." + (resultItem.Substring(valueCharacterIndex - (columnLength - 3), columnLength - 3))
                    Else
                        formattedText = "..." + (resultItem.Substring(valueCharacterIndex - (columnLength - 6), columnLength - 6)) + "..."
                    End If
                End If

            End If

            ' The next two searches keep only the line of a multi-line value that holds the match:
            ' one cuts at the first line break after it and the other drops everything up to the
            ' last break before it.
            Dim Index As Integer = formattedText.IndexOf(prefixText, System.StringComparison.InvariantCultureIgnoreCase)
            Dim regExAtTopMatch As New Regex("(" + Global.Microsoft.VisualBasic.ChrW(13) + Global.Microsoft.VisualBasic.ChrW(10) + "|" + Global.Microsoft.VisualBasic.ChrW(10) + ")", RegexOptions.IgnoreCase)
            Dim indexAtTop As Integer = -1

            ' The forward search starts at the match, so the first line break found ends the
            ' matching line.
            If regExAtTopMatch.IsMatch(formattedText, Index) Then
                indexAtTop = regExAtTopMatch.Match(formattedText, Index).Index
            End If

            If indexAtTop > -1 Then

                If formattedText.EndsWith("...") Then
                    formattedText = formattedText.Substring(0, indexAtTop) + "..."
                Else
                    formattedText = formattedText.Substring(0, indexAtTop)
                End If

            End If

            ' RightToLeft makes the search scan back from the match, finding the nearest line
            ' break before it.
            Dim regExStartMatch As New Regex("(" + Global.Microsoft.VisualBasic.ChrW(13) + Global.Microsoft.VisualBasic.ChrW(10) + "|" + Global.Microsoft.VisualBasic.ChrW(10) + ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
            Dim indexStart As Integer = -1

            If regExStartMatch.IsMatch(formattedText, Index) Then
                indexStart = regExStartMatch.Match(formattedText, Index).Index
            End If

            If indexStart > -1 Then
                If formattedText.StartsWith("...") Then
                    ' The start is moved past the break, skipping one or two characters for "\n"
                    ' or "\r\n".
                    formattedText = "..." + formattedText.Substring(indexStart + regExStartMatch.Match(formattedText, Index).Length)
                Else
                    formattedText = formattedText.Substring(indexStart + regExStartMatch.Match(formattedText, Index).Length)
                End If

            End If

            ' The Contains check stops the same shortened text from being listed twice.
            If (formattedText IsNot Nothing) AndAlso Not resultList.Contains(formattedText) Then
                resultList.Add(formattedText)
                alreadyAdded = True
            End If

        End If
        Return alreadyAdded
    End Function


    ''' <summary>
    ''' Empty hook called by SaveData before values are read; field checks go in an override.
    ''' </summary>
    Public Overridable Sub Validate()
    End Sub

    Public Overridable Sub Delete()

      ' A record never saved has nothing in the database, and its RecordUniqueId may be empty.
      If Me.IsNewRecord Then
        Return
      End If
      
      ' RecordUniqueId holds the XML key written by DataBind.
      Dim pk As KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)
			UsersTable.DeleteRecord(pk)

    End Sub
    
    ''' <summary>
    ''' Restores the new-record flag and checksum stored by SaveViewState; empty or missing entries
    ''' leave the current values alone.
    ''' </summary>
    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
      MyBase.LoadViewState(savedState)
      
      Dim isNewRecordValue As String = CType(Me.ViewState("IsNewRecord"), String)
      If isNewRecordValue IsNot Nothing AndAlso isNewRecordValue.Trim <> "" Then
        Me.IsNewRecord = Boolean.Parse(isNewRecordValue)
      End If

      Dim checkSumValue As String = CType(Me.ViewState("CheckSum"), String)
      If checkSumValue IsNot Nothing AndAlso checkSumValue.Trim <> "" Then
        Me.CheckSum = checkSumValue
      End If
    End Sub
    
    ''' <summary>
    ''' Values are written into ViewState before the base call so they are part of the state it
    ''' returns.
    ''' </summary>
    Protected Overrides Function SaveViewState() As Object
      Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
      Me.ViewState("CheckSum") = Me.CheckSum
      Return MyBase.SaveViewState()
    End Function
    
    Private _checkSum As String
    
    Public Overridable Property CheckSum() As String
      Get
        Return Me._checkSum
      End Get
      Set(ByVal value As String)
        Me._checkSum = value
      End Set
    End Property

    ''' <summary>
    ''' Kept straight in view state, so the record key lasts across postbacks without its own save
    ''' or load code.
    ''' </summary>
    Public Property RecordUniqueId() As String
      Get
        Return CType(Me.ViewState("BaseUsersRecordControl_Rec"), String)
      End Get
      Set(ByVal value As String)
        Me.ViewState("BaseUsersRecordControl_Rec") = value
      End Set
    End Property
    
    Private _DataSource As UsersRecord

    Public Property DataSource() As UsersRecord
      Get
        Return Me._DataSource
      End Get
      Set(ByVal value As UsersRecord)
        Me._DataSource = value
      End Set
    End Property

    #Region "Helper Properties"
    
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

    ''' <summary>
    ''' Each control property searches the child tree by ID on every access and returns Nothing when
    ''' no control has that ID or it is of another type.
    ''' </summary>
    Public ReadOnly Property email() As TextBox
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "email"), TextBox)
      End Get
    End Property

    Public ReadOnly Property emailLabel() As Literal
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "emailLabel"), Literal)
      End Get
    End Property

    Public ReadOnly Property FirstName() As TextBox
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "FirstName"), TextBox)
      End Get
    End Property

    Public ReadOnly Property FirstNameLabel() As Literal
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "FirstNameLabel"), Literal)
      End Get
    End Property

    Public ReadOnly Property LastName() As TextBox
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "LastName"), TextBox)
      End Get
    End Property

    Public ReadOnly Property LastNameLabel() As Literal
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "LastNameLabel"), Literal)
      End Get
    End Property

    Public ReadOnly Property password() As TextBox
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "password"), TextBox)
      End Get
    End Property

    Public ReadOnly Property passwordLabel() As Literal
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "passwordLabel"), Literal)
      End Get
    End Property

    Public ReadOnly Property UserName1() As TextBox
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "UserName1"), TextBox)
      End Get
    End Property

    Public ReadOnly Property usernameLabel() As Literal
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "usernameLabel"), Literal)
      End Get
    End Property

    Public ReadOnly Property UsersTitle() As Literal
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "UsersTitle"), Literal)
      End Get
    End Property
    #End Region

    #Region "Methods to control visiblity of fields"

    ''' <summary>
    ''' Fills placeholders in the redirect URL from the current record; a failing GetRecord leaves
    ''' rec as Nothing, and a URL containing "{" then raises a localized error.
    ''' </summary>
    Public Overrides Function ModifyRedirectUrl(url As String, arg As String, _
                                         bEncrypt As Boolean) As String
      Dim rec As UsersRecord = Nothing
      Try
        rec = Me.GetRecord()
      Catch ignore As Exception
      End Try
      If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
        ' Localization.
        Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
      End If
      Return Me.ModifyRedirectUrl(url, arg, rec, bEncrypt)
    End Function
    
    ''' <summary>
    ''' Never returns Nothing: with no DataSource it gives a new, empty UsersRecord.
    ''' </summary>
    Public Function GetRecord() As UsersRecord
      If Me.DataSource IsNot Nothing Then
        Return Me.DataSource
      End If
      Return New UsersRecord()
    End Function
    #End Region

    #Region "Helper Functions"

    ''' <summary>
    ''' Hides the base Page property with one typed as BaseApplicationPage, for its resource lookups
    ''' and page flags.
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
