#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CMSPro.Business


#End Region

  
Namespace UI.Controls.EditUsersPage

#Region "Section 1: Do not modify this section."

Public Class BaseUsersRecordControl
        Inherits BaseApplicationRecordControl

#End Region

  
  
#Region "Event Handlers"

' ' To customize, override this method in Users.vb
    Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles Me.Init
    End Sub ' Control_Init
    
' ' To customize, override this method in Users.vb
    Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.Load
    End Sub ' Control_Load
    
    Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.PreRender
        ' Bind data only when there was no Event (like sort, page index change) on the page.
            Try
' Use this event for making changes to the markup of the Web server control 
' prior to its being rendered to the client.
                DbUtils.StartTransaction
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' The reload shows the stored record, so its checksum is taken again.
                    Me.CheckSum = ""
                    ' Load data from the database
                    LoadData()

                    DataBind()
                     
                End if
            Catch ex as Exception
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
	End Sub ' Control_PreRender

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState)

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
        ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
        ViewState("CheckSum") = Me.CheckSum

        Return MyBase.SaveViewState()
    End Function

	Public Overridable Property IsNewRecord() As Boolean = True
    Public Overridable Property DataChanged() As Boolean = False
    Public Overridable Property ResetData() As Boolean = False

#End Region

  
#Region "Accessors"

     
    Public Property RecordUniqueId() As String
        Get
            Return CType(ViewState("BaseUsersRecordControl_Rec"), String)
        End Get
        Set(ByVal value As String)
            ViewState("BaseUsersRecordControl_Rec") = value
        End Set
    End Property
    
    Public Property DataSource() As CMSPro.Business.UsersRecord
        Get
            Return Me._DataSource
        End Get
        Set(Byval value As CMSPro.Business.UsersRecord)
            Me._DataSource = value
        End Set
    End Property
    Private _DataSource As CMSPro.Business.UsersRecord
    Public Overridable Property CheckSum() As String
        Get
            Return Me._checkSum
        End Get
        Set(ByVal value As String)
            Me._checkSum = value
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
  
#End Region

  
#Region "Helper Properties"
    
    Public ReadOnly Property email() As System.Web.UI.WebControls.TextBox
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "email"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property emailLabel() As System.Web.UI.WebControls.Literal
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "emailLabel"), System.Web.UI.WebControls.Literal)
        End Get
    End Property

    Public ReadOnly Property FirstName() As System.Web.UI.WebControls.TextBox
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "FirstName"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property FirstNameLabel() As System.Web.UI.WebControls.Literal
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "FirstNameLabel"), System.Web.UI.WebControls.Literal)
        End Get
    End Property

    Public ReadOnly Property LastName() As System.Web.UI.WebControls.TextBox
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "LastName"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property LastNameLabel() As System.Web.UI.WebControls.Literal
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "LastNameLabel"), System.Web.UI.WebControls.Literal)
        End Get
    End Property

    Public ReadOnly Property password() As System.Web.UI.WebControls.TextBox
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "password"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property passwordLabel() As System.Web.UI.WebControls.Literal
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "passwordLabel"), System.Web.UI.WebControls.Literal)
        End Get
    End Property

    Public ReadOnly Property UserName1() As System.Web.UI.WebControls.TextBox
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "UserName1"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property

    Public ReadOnly Property usernameLabel() As System.Web.UI.WebControls.Literal
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "usernameLabel"), System.Web.UI.WebControls.Literal)
        End Get
    End Property

    Public ReadOnly Property UsersTitle() As System.Web.UI.WebControls.Literal
        Get
            Return CType(Utils.MiscUtils.FindControlRecursively(Me, "UsersTitle"), System.Web.UI.WebControls.Literal)
        End Get
    End Property


#End Region


#Region "Public Methods"

	Public Overrides Function ModifyRedirectUrl(url AS String, arg AS String, ByVal bEncrypt As Boolean) As String
        Dim rec As UsersRecord = Nothing
        Try
            rec = Me.GetRecord()
        Catch
        End Try
        
        If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
        End If

        Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
	End Function

    Public Function GetRecord() AS UsersRecord
        If Me.DataSource IsNot Nothing Then
            Return Me.DataSource
        End If
        If Me.RecordUniqueId IsNot Nothing Then
            ' Localization.
            Return BaseUsersTable.GetRecord(Me.RecordUniqueId, True)
        End If
        
        ' Localization.
        Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
    End Function

    Public Shadows ReadOnly Property Page() As BaseApplicationPage
        Get
            Return CType(MyBase.Page, BaseApplicationPage)
        End Get
    End Property

#End Region


#Region "Section 2: Do not modify this section."
     
    Public Overridable Sub LoadData()
        ' Read data from database. Returns an object of type UsersRecord
        If Me.RecordUniqueId IsNot Nothing _
                    AndAlso Me.RecordUniqueId.Trim <> "" Then
            Me.DataSource = BaseUsersTable.GetRecord(Me.RecordUniqueId, True)
            Return
        End If
        
        
        ' Get the pks 
        Dim pks As BaseClasses.Data.WhereClause = CreateWhereClause()
        If pks Is Nothing OrElse pks.RunQuery = False  Then
            Me.DataSource = New UsersRecord()
            Return
        End If
        
        Dim recList() As UsersRecord = BaseUsersTable.GetRecords(pks, Nothing, 0, 2)
        If recList.Length = 0 Then
            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
        End If
        Me.DataSource = BaseUsersTable.GetRecord(recList(0).GetID().ToXmlString(), True)

    End Sub

' ' To customize, override this method in Users.vb
    Public Overrides sub DataBind()
        ' The DataBind method binds the user interface controls to
        ' various columns in the table.  Bind only fields that are not
        ' hidden or read-only.  You should also bind Foreign Key fields
        ' to their corresponding look-up columns.
        
        MyBase.DataBind
        
        If Me.DataSource Is Nothing Then
            Exit Sub
        End If
        
        If Me.DataSource.GetCheckSumValue IsNot Nothing Then
            If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
                Me.CheckSum = Me.DataSource.GetCheckSumValue.Value
            End If
        End If
        
        ' For each column which is bound to a UI control, copy the 
        ' data from the column to the UI control.
        
    ' email
        If Me.DataSource.emailSpecified Then
            Dim email_text As String = Me.DataSource.Format(BaseUsersTable.email)
            email.Text = email_text
        Else
            email.Text = BaseUsersTable.email.Format(BaseUsersTable.email.DefaultValue)
        End If
    ' FirstName
        If Me.DataSource.FirstNameSpecified Then
            Dim FirstName_text As String = Me.DataSource.Format(BaseUsersTable.FirstName)
            FirstName.Text = FirstName_text
        Else
            FirstName.Text = BaseUsersTable.FirstName.Format(BaseUsersTable.FirstName.DefaultValue)
        End If
    ' LastName
        If Me.DataSource.LastNameSpecified Then
            Dim LastName_text As String = Me.DataSource.Format(BaseUsersTable.LastName)
            LastName.Text = LastName_text
        Else
            LastName.Text = BaseUsersTable.LastName.Format(BaseUsersTable.LastName.DefaultValue)
        End If
    ' password
        If Me.DataSource.passwordSpecified Then
            Dim password_text As String = Me.DataSource.Format(BaseUsersTable.password)
            password.Text = password_text
        Else
            password.Text = BaseUsersTable.password.Format(BaseUsersTable.password.DefaultValue)
        End If
    ' UserName0
        If Me.DataSource.UserName0Specified Then
            Dim UserName1_text As String = Me.DataSource.Format(BaseUsersTable.UserName0)
            UserName1.Text = UserName1_text
        Else
            UserName1.Text = BaseUsersTable.UserName0.Format(BaseUsersTable.UserName0.DefaultValue)
        End If
        
        Me.IsNewRecord = True
        If Me.DataSource.IsCreated Then
            Me.IsNewRecord = False
            
            Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
        End If
    End sub
    
    Public Overridable Sub SaveData()
        '  The SaveData method is called by the PostData event handler
        '  Calling this method will save the data in the editable controls
        '  to the database.
        '
        ' The saving of the data happens in five steps
        ' 1. Load the existing record from the database. Since we save
        ' only the fields that have changed by the user, we need to
        ' load the record and change only those fields that were
        ' changed by the user.
        '
        ' 2. The record is now loaded. We need to check that the record
        ' has not be deleted while the user was working with the
        ' page. We also check if the record has been changed
        ' by some other user. If no error occurs, we put the controls
        ' data to the database fields.
        '
        ' 3. Call the Validate() method to do any custom validation
        ' of data.
        '
        ' 4. Finally, save the data to the database.
        '
        ' 5. In the final step we do any after save processing.

        
        ' Step 1: Load the existing record from the database. Since we save
        ' only the fields that have changed by the user, we need to
        ' load the record and change only those fields that were
        ' changed by the user.
        LoadData()
        
        ' The checksum logic prevents the record from being saved if the underlying fields
        ' have been modified by another user since the page was originally loaded. 
        
        ' Step 2: The record is now loaded. We need to check that the record
        ' has not be deleted while the user was working with the
        ' page. We also check if the record has been changed
        ' by some other user. If no error occurs, we put the controls
        ' data to the database fields.
        ' Perform other validation as per your requirements.
        If Me.DataSource.GetCheckSumValue IsNot Nothing AndAlso Me.CheckSum IsNot Nothing AndAlso  Me.CheckSum <> Me.DataSource.GetCheckSumValue.Value Then
            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro")) 
        End If
        ' Call to Validate() method allows for validating data before it is saved.
        Me.Validate()
        
        Me.GetUIData()
        
        ' Step 4: Save the data to the database.
        ' Save the record to the database
        ' but do not save values that have not been changed by the user.
        If Me.DataSource.IsAnyValueChanged Then
            Me.DataSource.Save()
        End If
        
        ' Step 5: In the final step we do any after save processing.
        Me.DataChanged = True
        Me.ResetData = True
        
        
        Me.CheckSum = ""
    End Sub
    
    Public Overridable Sub GetUIData()
        Me.DataSource.Parse(Me.email.Text, BaseUsersTable.email)
        Me.DataSource.Parse(Me.FirstName.Text, BaseUsersTable.FirstName)
        Me.DataSource.Parse(Me.LastName.Text, BaseUsersTable.LastName)
        ' Do not save the Password if the UI value was not changed.
        If (Me.password.TextMode <> System.Web.UI.WebControls.TextBoxMode.Password OrElse Me.password.Text.Trim <> "") Then
            Dim formattedValue As String = Me.DataSource.Format(BaseUsersTable.password)
            If Me.password.Text.Trim <> formattedValue Then
                ' This will save the Password in the database
                ' without doing any encryption.
                ' If encryption is desired, overwrite this method
                ' in Users.vb and handle the
                ' encryption logic there.
                Me.DataSource.Parse(Me.password.Text, BaseUsersTable.password)
            End If
        End If
        Me.DataSource.Parse(Me.UserName1.Text, BaseUsersTable.UserName0)
    End Sub

    Public Overridable Function CreateWhereClause() As BaseClasses.Data.WhereClause
        UsersTable.Instance.InnerFilter = Nothing
        Dim wc As BaseClasses.Data.WhereClause = New BaseClasses.Data.WhereClause()
        ' Compose the WHERE clause consiting of:
        ' 1. Static clause defined at design time.
        ' 2. User selected search criteria.
        ' 3. User selected filter criteria.

        
        Dim urlValue As String
    ' UserId0
        urlValue = Me.Page.Request.QueryString("Users")
            If  urlValue Is Nothing OrElse urlValue.Trim = ""  Then
                ' For mandatory parameters, throw an exception if a value is not available.
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:UrlParamMissing", "CMSPro").Replace("{URL}", "Users"))
            Else
                ' Store URL Parameter in the current session.            
                HttpContext.Current.Session("SelectedID") = urlValue
                If BaseClasses.Data.KeyValue.IsXmlKey(urlValue) Then
            
                   ' KeyValue is an Xml-String comprising of primary key column names and values that uniquely identify a record.                   
                    Dim pkValue As BaseClasses.Data.KeyValue = KeyValue.XmlToKey(urlValue)
                    wc.iAND(BaseUsersTable.UserId0, BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, pkValue.GetColumnValue(BaseUsersTable.UserId0).ToString())
                Else
                    wc.iAND(BaseUsersTable.UserId0, BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, urlValue)
                End If
            End If
        
        Return wc
    End Function
    
    Public Overridable Function CreateWhereClause(ByVal searchText As String,  ByVal fromSearchControl As String,  ByVal AutoTypeAheadSearch As String,  ByVal AutoTypeAheadWordSeparators As String) As BaseClasses.Data.WhereClause

         UsersTable.Instance.InnerFilter = Nothing
         Dim wc As WhereClause = new WhereClause()
        Dim searchTextOrBlank As String
        searchTextOrBlank = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"),String)
        
        ' Compose the WHERE clause consiting of:
        ' 1. Static clause defined at design time.
        ' 2. User selected search criteria.
        ' 3. User selected filter criteria.

        
        
        Return wc
      End Function
    
    Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, autoTypeAheadSearch As String, AutoTypeAheadWordSeparators As String, resultList As ArrayList) As Boolean
        Dim startIndex As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
        Dim formatString As String = ""
        'take care of the searchtype and set the startIndex according
        Dim updateStartIndex As Boolean = False
        Dim returnVal As Boolean = False
        'if the user selected to show the first matched occurance of a word starting with the search string
        'this is like a regular expression matching where we match '[\s_#]' + 'searchstring*' 
        'in the displayed matched string
        Dim matchWordStartingWithPrefixText, matchSpacesInWordStartingWithPrefixText As Regex
        If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And startIndex <> 0 Then
            matchWordStartingWithPrefixText = New Regex(AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
            If matchWordStartingWithPrefixText.IsMatch(resultItem) Then
                startIndex = matchWordStartingWithPrefixText.Match(resultItem).Index
                updateStartIndex = True
            End If
            If resultItem(startIndex).ToString()<> " " Then
                matchSpacesInWordStartingWithPrefixText = New Regex("\S*"+ AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                If matchSpacesInWordStartingWithPrefixText.IsMatch(resultItem) Then
                    startIndex = matchSpacesInWordStartingWithPrefixText.Match(resultItem).Index
                    updateStartIndex = True
                End If
            End If
        End If
        
        If startIndex = 0 Or updateStartIndex Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
            If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
                'We Match the WhiteSpaces between successive words until the Next string starting with desired prefix is found or End of string is reached
                Dim matchRestOfWordsTillEndOfString As Regex = New Regex("\S*"+ Regex.Escape(prefixText) , RegexOptions.IgnoreCase)
             If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Andalso matchRestOfWordsTillEndOfString.IsMatch(resultItem) Then
                startIndex = matchRestOfWordsTillEndOfString.Match(resultItem).Index
                updateStartIndex = True
            End If
                If Len(resultItem) - startIndex <= columnLength Then
                    If startIndex = 0 Then
                        formatString = resultItem
                    Else
                        formatString = "..." + resultItem.Substring(startIndex, Len(resultItem) - startIndex)
                    End If
                Else
                    If startIndex = 0 Then
                        formatString = resultItem.Substring(startIndex, columnLength - 3) & "..."
                    Else
                        formatString = "..." + resultItem.Substring(startIndex, columnLength - 6) + "..."
                    End If
                End If
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
                'This calculates the start and end index of the result returned for display in case of InMiddleOfMatchedString mode
                Dim displayFromMiddleOfMatchedString As Integer = CType(columnLength / 2, Integer)
                If Len(resultItem) <= columnLength Then
                    formatString = resultItem
                Else
                    If (startIndex + Len(prefixText)) = columnLength Then
                        formatString = resultItem.Substring(0, columnLength) + "..."
                    Else
                        If (Len(resultItem) - startIndex) < displayFromMiddleOfMatchedString Then
                            formatString = "..." + resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                        Else
                            If startIndex <= displayFromMiddleOfMatchedString Then
                                formatString = resultItem.Substring(0, columnLength) + "..."
                            Else
                                formatString = "..." + resultItem.Substring(startIndex - displayFromMiddleOfMatchedString, columnLength) + "..."
                            End If
                        End If
                    End If
                End If

            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
                'this code calculates the start and end index of the result returned for display in case of AtEndOfMatchedString mode
                Dim findWhiteSpace As Regex = New Regex("\s", RegexOptions.IgnoreCase)
                If findWhiteSpace.IsMatch(resultItem, startIndex + Len(prefixText)) Then
                    startIndex = findWhiteSpace.Match(resultItem, startIndex + Len(prefixText)).Index
                Else
                    startIndex = resultItem.Length()
                End If
                If startIndex > Len(resultItem) Then
                    startIndex = Len(resultItem)
                End If
                If startIndex <= columnLength Then
                    If startIndex = Len(resultItem) Then
                        formatString = resultItem.Substring(0, startIndex)
                    Else
                        formatString = resultItem.Substring(0, startIndex) + "..."
                    End If
                Else
                    If startIndex = Len(resultItem) Then
                        formatString = "..." + resultItem.Substring((startIndex - (columnLength - 3)), columnLength - 3)
                    Else
                        formatString = "..." + resultItem.Substring((startIndex - (columnLength - 6)), columnLength - 6) + "..."
                    End If
                End If
            End If
            Dim startIndexIgnoringCase As Integer = formatString.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)
            Dim prefixrx As Regex = New Regex("(" & Chr(13) & Chr(10) & "|" & Chr(10) & ")", RegexOptions.IgnoreCase)
            Dim posFromStart As Integer = -1
            If prefixrx.IsMatch(formatString, startIndexIgnoringCase) Then
                posFromStart = prefixrx.Match(formatString, startIndexIgnoringCase).Index
            End If
            If posFromStart > -1 Then
                If formatString.EndsWith("...") Then
                    formatString = formatString.Substring(0, posFromStart) & "..."
                Else
                    formatString = formatString.Substring(0, posFromStart)
                End If
            End If

            Dim postfixrx As Regex = New Regex("(" & Chr(13) & Chr(10) & "|" & Chr(10) & ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
            Dim posFromEnd As Integer = -1
            If postfixrx.IsMatch(formatString, startIndexIgnoringCase) Then
                posFromEnd = postfixrx.Match(formatString, startIndexIgnoringCase).Index
            End If
            If posFromEnd > -1 Then
                If formatString.StartsWith("...") Then
                    formatString = "..." & formatString.Substring(posFromEnd + postfixrx.Match(formatString, startIndexIgnoringCase).Length)
                Else
                    formatString = formatString.Substring(posFromEnd + postfixrx.Match(formatString, startIndexIgnoringCase).Length)
                End If
            End If


            If Not formatString Is Nothing Then
                If resultList.Contains(formatString) = False Then
                    resultList.Add(formatString)
                    returnVal = True
                End If
            End If
        End If
        Return returnVal
    End Function

    Public Overridable Sub Validate()
    
    End Sub 'Validate


    Public Overridable Sub Delete() 
        ' Only records that have been saved in the database can be deleted.
        If Me.IsNewRecord Then
            Return
        End If

        ' Create a KeyValue structure to uniquely identify the record to be deleted
        ' The KeyValue object stores given name/value pairs that can be
        ' one or more columns that comprise the primary key of the record.
        Dim pkValue As BaseClasses.Data.KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)

        ' Call delete on the table object to delete the record from the database corresponding to the given key.
         BaseUsersTable.DeleteRecord(pkValue)
    End Sub

 #End Region

End Class

End Namespace
