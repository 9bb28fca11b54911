Imports Microsoft.VisualBasic
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CMSPro.Business

Namespace UI.Controls.AddUserRolesPage

''' <summary>
''' Edit form for a single UserRoles record: user, role and project lists, with a checksum guard
''' against concurrent edits.
''' </summary>
Public Class BaseUserRolesRecordControl
  Inherits CMSPro.UI.BaseApplicationRecordControl

#Region "Utility Methods"

  Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
  
    ' &= appends to the RedirectUrl attribute set in markup. Target passes this list's UniqueID so
    ' the popup can write the new key back into it. DFKA names LastName, the column the list
    ' displays.
    Me.UserId1AddRecordLink.Attributes("RedirectUrl") &= "?Target=" & Me.UserId1.UniqueID & "&DFKA=LastName"
    
    ' Returning false from onClick cancels the postback, so the server Click handler only runs if
    ' this script does not.
    Me.UserId1AddRecordLink.Attributes("onClick") = "window.open('" & Me.UserId1AddRecordLink.Attributes("RedirectUrl") & "','_blank', 'width=900, height=700, resizable, scrollbars, modal=yes'); return false;"

    AddHandler Me.UserId1AddRecordLink.Click, AddressOf UserId1AddRecordLink_Click
  
    Me.ProjectIDAddRecordLink.Attributes("RedirectUrl") &= "?Target=" & Me.ProjectID.UniqueID & "&DFKA=ProjectName"
    
    Me.ProjectIDAddRecordLink.Attributes("onClick") = "window.open('" & Me.ProjectIDAddRecordLink.Attributes("RedirectUrl") & "','_blank', 'width=900, height=700, resizable, scrollbars, modal=yes'); return false;"

    AddHandler Me.ProjectIDAddRecordLink.Click, AddressOf ProjectIDAddRecordLink_Click

    ' Handlers are attached in Init so they exist before ASP.NET raises postback change events.
    AddHandler Me.UserId1.SelectedIndexChanged, AddressOf UserId1_SelectedIndexChanged
    AddHandler Me.RoleID.SelectedIndexChanged, AddressOf RoleID_SelectedIndexChanged
    AddHandler Me.ProjectID.SelectedIndexChanged, AddressOf ProjectID_SelectedIndexChanged
    
  End Sub

  Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
  
  End Sub

#End Region

#Region "Event Handlers"

  Private Sub Control_PreRender( ByVal sender As Object, ByVal e As System.EventArgs ) Handles MyBase.PreRender 
    Try
    
      DbUtils.StartTransaction
      ' When an earlier handler set ErrorOnPage, the reload is skipped so the user's posted
      ' selections stay in the lists. Exceptions become a browser alert instead of an error page,
      ' and the transaction is always ended.
      If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
        ' Load data from record
        Me.LoadData()
        ' Fill data into UI
        Me.DataBind()
      End If
    Catch ex As Exception
      Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
    Finally
      DbUtils.EndTransaction
    End Try
  End Sub
   
  Protected Overrides Sub LoadViewState(ByVal savedState As Object)
    MyBase.LoadViewState(savedState)
   
    ' LoadViewState runs before Load and before postback events. SaveData and Delete therefore see
    ' the restored flag and checksum.
    Dim IsNewRecord as String = CStr(ViewState("IsNewRecord"))
    ' Reads as (Trim = "") = False, meaning "not blank". Boolean.Parse accepts the True/False text
    ' that SaveViewState writes and throws on anything else.
    If Not IsNewRecord Is Nothing AndAlso IsNewRecord.Trim = "" = false Then
      Me.IsNewRecord = Boolean.Parse(IsNewRecord)
    End If

    Dim cs As String = CStr(ViewState("CheckSum"))
    If Not cs Is Nothing AndAlso cs.Trim = "" = false Then
      Me.CheckSum = cs
    End If
  End Sub

  Protected Overrides Function SaveViewState() As Object
    
    ' Save the new record flag
    ViewState("IsNewRecord") = Me.IsNewRecord.ToString
    
    ' Save the check sum
    ViewState("CheckSum") = Me.CheckSum
    
    Return MyBase.SaveViewState()
  End Function
  
#End Region

#Region "Helper Properties"
  
  ''' <summary>
  ''' Starts True and is only cleared by DataBind once the data source is known to exist in the
  ''' database.
  ''' </summary>
  Public Overridable Property IsNewRecord() As Boolean = True
  Public Overridable Property DataChanged() As Boolean = false
  Public Overridable Property ResetData() As Boolean = false
  
  ''' <summary>
  ''' Held in view state as the XML form of the record key. LoadData reloads by it, and Delete
  ''' parses it with XmlToKey.
  ''' </summary>
  Public Property RecordUniqueId() As String
    Get
      Return CType(ViewState("BaseUserRolesRecordControl_Rec"), String)
    End Get
    Set(ByVal value As String)
      ViewState("BaseUserRolesRecordControl_Rec") = value
    End Set
  End Property
  Private _DataSource As UserRolesRecord
  Public Property DataSource() As UserRolesRecord
    Get
      Return Me._DataSource
    End Get
    Set(ByVal value As UserRolesRecord)
      Me._DataSource = Value
    End Set
  End Property

  Private _checkSum as String
  Public Overridable Property CheckSum() As String
    Get
      Return Me._checkSum
    End Get
    Set(ByVal value As String)
      Me._checkSum = Value
    End Set
  End Property
  
  Public Property TotalPages() As Integer
  Public Property PageIndex() As Integer
  Public Property DisplayLastPage() As Boolean
  
  ''' <summary>
  ''' Each of these properties searches the control tree on every access, with no caching.
  ''' </summary>
  Public ReadOnly Property UserRolesTitle() As System.Web.UI.WebControls.Literal
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "UserRolesTitle"), System.Web.UI.WebControls.Literal)
      End Get
    End Property
    
  Public ReadOnly Property UserIDLabel() As System.Web.UI.WebControls.Literal
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "UserIDLabel"), System.Web.UI.WebControls.Literal)
      End Get
    End Property
    
  Public ReadOnly Property RoleIDLabel() As System.Web.UI.WebControls.Literal
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "RoleIDLabel"), System.Web.UI.WebControls.Literal)
      End Get
    End Property
    
  Public ReadOnly Property ProjectIDLabel() As System.Web.UI.WebControls.Literal
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDLabel"), System.Web.UI.WebControls.Literal)
      End Get
    End Property
    
  Public ReadOnly Property UserId1() As System.Web.UI.WebControls.DropDownList
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "UserId1"), System.Web.UI.WebControls.DropDownList)
      End Get
    End Property
    
  Public ReadOnly Property UserId1AddRecordLink() As System.Web.UI.WebControls.ImageButton
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "UserId1AddRecordLink"), System.Web.UI.WebControls.ImageButton)
      End Get
    End Property
    
  Public ReadOnly Property RoleID() As System.Web.UI.WebControls.DropDownList
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "RoleID"), System.Web.UI.WebControls.DropDownList)
      End Get
    End Property
    
  Public ReadOnly Property ProjectID() As System.Web.UI.WebControls.DropDownList
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ProjectID"), System.Web.UI.WebControls.DropDownList)
      End Get
    End Property
    
  Public ReadOnly Property ProjectIDAddRecordLink() As System.Web.UI.WebControls.ImageButton
      Get
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDAddRecordLink"), System.Web.UI.WebControls.ImageButton)
      End Get
    End Property
    
  Public Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
  
    Dim rec As UserRolesRecord = Nothing
    Try
      rec = Me.GetRecord()
    Catch
      ' If no record is available ignore binding
    End Try
    ' rec stays Nothing only when GetRecord throws. A URL with "{" placeholders cannot then be
    ' filled from record fields, so this stops with an error rather than redirecting with unfilled
    ' braces.
    If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
      ' Localization.
      Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
    End If
    
    Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
  End Function
  
  ''' <summary>
  ''' This never returns Nothing. Without a DataSource it hands back a fresh unsaved record.
  ''' </summary>
  Public Function GetRecord() As UserRolesRecord
  
    If Not Me.DataSource Is Nothing Then
      Return Me.DataSource
    End If
     
    Return New UserRolesRecord()
  End Function
  
  ''' <summary>
  ''' Hides the base Page property with a typed cast. Hosting this control on a page that is not a
  ''' BaseApplicationPage throws InvalidCastException here.
  ''' </summary>
  Public ReadOnly Property Page() As BaseApplicationPage
    Get
      Return CType(MyBase.Page, BaseApplicationPage)
    End Get
  End Property

#End Region

  
#Region "Main Control Methods"
    
  Public Overridable Sub LoadData()
    ' Read data from database and assign it to the DataSource.
  
    If Not Me.RecordUniqueId Is Nothing AndAlso Me.RecordUniqueId.Trim = "" = False Then
        ' A key kept in view state from an earlier bind takes precedence over the URL, so
        ' postbacks keep working on the same record.
        Me.DataSource = BaseUserRolesTable.GetRecord(Me.RecordUniqueId, True)
    Else
        Dim recList() As UserRolesRecord
        Dim wc As WhereClause = Me.CreateWhereClause()
        ' Nothing means the URL carried no UserRoles parameter, which is the add case: the form
        ' starts from an empty record.
        If wc Is Nothing OrElse Not wc.RunQuery Then
            ' No query to run, start with a new record.
            Me.DataSource = New UserRolesRecord()
        Else
            recList = BaseUserRolesTable.GetRecords(wc, Nothing, 0, 2)
            ' An empty result throws instead of falling back to a blank record. Otherwise a stale
            ' or invalid id would silently turn an edit into an add. Only the first returned
            ' record is used.
            If recList.Length = 0 Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
            End If
            Me.DataSource = CType(BaseRecord.Copy(recList(0), False), UserRolesRecord)
        End If
    End If
  End Sub

  Public Overrides Sub DataBind()
    ' The DataBind method binds the user interface controls to the values from the record
    ' and populates the lookup lists.

    MyBase.DataBind()

    ' Make sure that the DataSource is initialized.
    If Me.DataSource Is Nothing Then
      Return
    End If

    ' The block below populates the checksum field with the
    ' checksum value from the database value.
    ' This would have been already filled in the SaveData method
    ' Hence it is done conditionally only if SaveData was not called. 
    
    If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
      ' The checksum is only filled when empty, so the value from the page's first render survives
      ' postbacks in view state. Overwriting it on every bind would make the SaveData comparison
      ' always pass.
      If (Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim() = "") Then
        Me.CheckSum = Me.DataSource.GetCheckSumValue().Value
      End If
    End If
    ' There are three cases. A stored value is selected. A record not yet in the database gets the
    ' column default. An existing record with no value shows no selection. The same pattern
    ' applies to RoleID and ProjectID below.
    If Me.DataSource.UserId0Specified Then
      Me.PopulateUserId1DropDownList(Me.DataSource.UserId0.ToString(), 100)
    Else
      If Not Me.DataSource.IsCreated Then
        Me.PopulateUserId1DropDownList(BaseUserRolesTable.UserId0.DefaultValue, 100)
      Else
        Me.PopulateUserId1DropDownList(Nothing, 100)
      End If
    End If
    If Me.DataSource.RoleIDSpecified Then
      Me.PopulateRoleIDDropDownList(Me.DataSource.RoleID.ToString(), 100)
    Else
      If Not Me.DataSource.IsCreated Then
        Me.PopulateRoleIDDropDownList(BaseUserRolesTable.RoleID.DefaultValue, 100)
      Else
        Me.PopulateRoleIDDropDownList(Nothing, 100)
      End If
    End If
    If Me.DataSource.ProjectIDSpecified Then
      Me.PopulateProjectIDDropDownList(Me.DataSource.ProjectID.ToString(), 100)
    Else
      If Not Me.DataSource.IsCreated Then
        Me.PopulateProjectIDDropDownList(BaseUserRolesTable.ProjectID.DefaultValue, 100)
      Else
        Me.PopulateProjectIDDropDownList(Nothing, 100)
      End If
    End If
    ' Setting IsNewRecord to be true or false, based on whether datasource was newly created
    Me.IsNewRecord = True
    ' The key is only stored for records that exist in the database. Delete relies on this:
    ' IsNewRecord stays True otherwise, and it returns without parsing RecordUniqueId.
    If Me.DataSource.IsCreated Then
      Me.IsNewRecord = False

      ' Setting the record id. This is used on the client side for the parent/child relationships.
      Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
    End If

  End Sub  ' DataBind

  Public Overridable Sub SaveData()
  
    ' Save record to database but do not commit.
    LoadData()

    ' Optimistic concurrency check. CheckSum holds the value captured when the page first showed
    ' the record, and the record was just reloaded from the database. A mismatch means another
    ' user saved the row in between, so this throws before Validate or GetUIData touch anything.
    ' When either checksum is Nothing (for example, a new record), the check is skipped.
    If Not Me.DataSource.GetCheckSumValue() Is Nothing _
      AndAlso Not Me.CheckSum Is Nothing AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue().Value Then
      Throw New Exception(Me.Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
    End If ' Get check sum may be null
    Me.Validate()
    Me.GetUIData()
    ' Save runs only when a parsed value differs from the loaded one. DataChanged is set either
    ' way, so the form still reloads.
    If Me.DataSource.IsAnyValueChanged Then
      Me.DataSource.Save()
    End If
    ' These flags make PreRender reload and rebind from the database after the save. The cleared
    ' CheckSum then gets refilled from the saved record's new checksum in DataBind.
    Me.DataChanged = True
    Me.ResetData = True

    ' check sum for next user interface refresh
    Me.CheckSum = ""
  End Sub

  Public Overridable Sub GetUIData()
    Dim hasAggregates as Boolean = false
    For Each col As BaseColumn In BaseUserRolesRecord.TableUtils.TableDefinition.Columns
      If col.ColumnType = BaseColumn.ColumnTypes.Aggregate Then
        hasAggregates = true
      End If
    Next
    ' With any aggregate column, the loaded record is replaced by an empty one, so only the three
    ' posted values get set on it before the save.
    If hasAggregates Then
      ' If there are aggregate columns, delay load the record
      Me.DataSource = New UserRolesRecord()
    End If
    Me.DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.UserId1), BaseUserRolesTable.UserId0)
    Me.DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.RoleID), BaseUserRolesTable.RoleID)
    Me.DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.ProjectID), BaseUserRolesTable.ProjectID)
  End Sub

 
  Public Overridable Function CreateWhereClause() As WhereClause
    ' This CreateWhereClause is used for loading a record.
     
    UserRolesTable.Instance.InnerFilter = Nothing
    Dim wc As WhereClause = New WhereClause()

    Dim UserRoles As String = Me.Page.Request.QueryString("UserRoles")

    ' Retrieve the record id from the URL parameter.
    If ( UserRoles Is Nothing OrElse UserRoles.Trim = "") = False Then

      ' Parse the URL parameter.
      
      HttpContext.Current.Session("SelectedID") = UserRoles
       
      ' The parameter may be either an XML-encoded key or a bare UserRoleID value. Both end up as
      ' the same equality filter.
      If KeyValue.IsXmlKey(UserRoles) Then
      
        Dim pkValue As KeyValue = KeyValue.XmlToKey(UserRoles)
        
        ' Add record filter as AND condition.
        wc.iAND(BaseUserRolesTable.UserRoleID, BaseFilter.ComparisonOperator.EqualsTo, pkValue.GetColumnValue(BaseUserRolesTable.UserRoleID).ToString())
        
      Else
      
        ' Add record filter as AND condition.
        wc.iAND(BaseUserRolesTable.UserRoleID, BaseFilter.ComparisonOperator.EqualsTo, UserRoles)
        
      End If
    Else
      ' Returning null wc because the key column was not found.
      Return Nothing
    End If

    Return wc
  End Function

  
  Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String) As WhereClause
    ' This CreateWhereClause is used for loading the list of suggestions for Auto Type Ahead feature.
  
    UserRolesTable.Instance.InnerFilter = Nothing
    Dim wc As WhereClause = New WhereClause()

    Dim appRelativeVirtualPath As String = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"), String)

    Return wc
  End Function

  
  Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean
  ' This method formats the output suggestion item to appropriate length and creates required context,
  ' then adds it to the result list.
    
    Dim strIndexOf As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
    Dim hasWordBeginning As Boolean = false
    ' Holds the formatted string
    Dim resultStr As String = ""

    ' Holds value stating that the input search string was found at the beginning of a word
    Dim isWordFound As Boolean = false
    If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And Not strIndexOf = 0 Then
      Dim regex As Regex = New Regex(AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
      If regex.IsMatch(resultItem) Then
        strIndexOf = regex.Match(resultItem).Index
        ' Setting the value stating that the match was found in the beginning of a word
        isWordFound = true
      End If
      
      If resultItem(strIndexOf).ToString() <> " " Then
        Dim regex1 As Regex = New Regex("\" & "S*" + AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
        If regex1.IsMatch(resultItem) Then
          strIndexOf = regex1.Match(resultItem).Index
          ' Setting the value stating that the match was found in the beginning of a word
          isWordFound = true
        End If
      End If
    End If
    
    ' An item qualifies when the match is at position 0, at a word beginning, or when the mode is
    ' anywhereinstring.
    If strIndexOf = 0 Or isWordFound Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
      ' Get the substring based upon the setting of Auto type ahead settings
    
      If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
        ' Finds how many characters can be taken in total
        Dim words As Regex = New Regex("\" & "S*" + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
        If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso words.IsMatch(resultItem) Then
          strIndexOf = words.Match(resultItem).Index
          isWordFound = true
        End If
        ' Worked example, with columnLength 20 and an item of 30 characters. A match at 0 gives
        ' the first 17 characters plus "...", 20 in all. A match at 5 leaves 25 characters, which
        ' is more than 20, so the result is "..." + 14 characters + "...", again 20.
        If Len(resultItem) - strIndexOf <= columnLength Then
          If strIndexOf = 0 Then
            resultStr = resultItem
          Else
            resultStr = "..." & resultItem.Substring(strIndexOf, Len(resultItem) - strIndexOf)
          End If
        Else
          If strIndexOf = 0 Then
            resultStr = resultItem.Substring(strIndexOf, columnLength - 3) & "..."
          Else
            resultStr = "..." & resultItem.Substring(strIndexOf, columnLength - 6) & "..."
          End If
        End If
      ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
        ' CInt rounds halves to even, so a columnLength of 21 gives a tempLength of 10.
        Dim tempLength As Integer = CInt(columnLength / 2)
        If Len(resultItem) <= columnLength Then
          resultStr = resultItem
        Else
          If strIndexOf + Len(prefixText) = columnLength Then
            resultStr = resultItem.Substring(0, columnLength) & "..."
          Else
            If Len(resultItem) - strIndexOf < tempLength Then
              resultStr = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
            Else
              If strIndexOf <= tempLength Then
                resultStr = resultItem.Substring(0, columnLength) & "..."
              Else
                ' Centres the window on the match. With columnLength 20 and a match at 30,
                ' characters 20 through 39 are shown between ellipses.
                resultStr = "..." & resultItem.Substring(strIndexOf - tempLength, columnLength) & "..."
              End If
            End If
          End If
        End If
      Else
        If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
          ' Finds word ending
          Dim words As Regex = New Regex("\s", RegexOptions.IgnoreCase)
          ' Moves strIndexOf to the first whitespace after the matched text, or to the end of the
          ' item. The text shown then ends at a word boundary. For example, with an end at 12 and
          ' columnLength 20, the result is the first 12 characters plus "..." unless that is the
          ' whole item.
          If words.IsMatch(resultItem, strIndexOf + Len(prefixText)) Then
            strIndexOf = words.Match(resultItem, strIndexOf + Len(prefixText)).Index
          Else
            strIndexOf = resultItem.Length
          End If
          If strIndexOf > Len(resultItem) Then
            strIndexOf = Len(resultItem)
          End If
          If strIndexOf <= columnLength Then
            If strIndexOf = Len(resultItem) Then
              resultStr = resultItem.Substring(0, strIndexOf)
            Else
              resultStr = resultItem.Substring(0, strIndexOf) & "..."
            End If
          Else
            If strIndexOf = Len(resultItem) Then
              resultStr = "..." & resultItem.Substring(strIndexOf - (columnLength - 3), columnLength - 3)
            Else
              resultStr = "..." & resultItem.Substring(strIndexOf - (columnLength - 6), columnLength - 6) & "..."
            End If
          End If
        End If
      End If
    
      ' Replaces line break if present
      Dim lstIdxOfSearchText As Integer = resultStr.IndexOf(prefixText, System.StringComparison.InvariantCultureIgnoreCase)
      Dim rgrBreak As Regex = New Regex("(" & vbCrLf & "|\n)", RegexOptions.IgnoreCase)
      Dim strCutHere As Integer = -1
      
      ' Cuts at the first line break after the match, so the suggestion shows only one line. A
      ' trailing "..." is kept.
      If rgrBreak.IsMatch(resultStr, lstIdxOfSearchText) Then
        strCutHere = rgrBreak.Match(resultStr, lstIdxOfSearchText).Index
      End If

      If strCutHere > -1 Then
        If resultStr.EndsWith("...") Then
          resultStr = resultStr.Substring(0, strCutHere) & "..."
        Else
          resultStr = resultStr.Substring(0, strCutHere)
        End If
      End If
    
      ' RightToLeft searches backwards from the match, dropping everything up to and including the
      ' last line break before it.
      Dim rgrNewBreak As Regex = New Regex("(" & vbCrLf & "|\n)", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
      Dim strCutFrom As Integer = -1
      
      If rgrNewBreak.IsMatch(resultStr, lstIdxOfSearchText) Then
        strCutFrom = rgrNewBreak.Match(resultStr, lstIdxOfSearchText).Index
      End If

      If strCutFrom > -1 Then
        If resultStr.StartsWith("...") Then
          resultStr = "..." + resultStr.Substring(strCutFrom + rgrNewBreak.Match(resultStr, lstIdxOfSearchText).Length)
        Else
          resultStr = resultStr.Substring(strCutFrom + rgrNewBreak.Match(resultStr, lstIdxOfSearchText).Length)
        End If
      End If
    
      ' Adds formatted string to the result list. Checks whether the same result was already added, if present does not add.
      If resultStr IsNot Nothing Then
        ' Duplicates are dropped. The function returns True only when a new string was actually
        ' added.
        If resultList.Contains(resultStr) = False Then
          resultList.Add(resultStr)
          hasWordBeginning = true
        End If
      End If
    End If
    
    Return hasWordBeginning
  End Function
 
 
  Public Overridable Sub Validate()
    ' The Validate method is called by SaveData and should contain any logic
    ' to check for valid field values before the record is saved to the database.

  End Sub

  Public Overridable Sub Delete()

    ' A record that was never saved has no key to delete.
    If Me.IsNewRecord Then
      Return
    End If

    Dim pk As KeyValue = KeyValue.XmlToKey(RecordUniqueId)
    
    BaseUserRolesTable.DeleteRecord(pk)
  End Sub

#End Region
  
#Region "Lookup Controls Methods"

  Public Overridable Function CreateWhereClause_UserId1DropDownList() As WhereClause
    Dim wc As WhereClause = New WhereClause()
    ' Add additional where clauses here to restrict the items shown in the lookup control.

    Return wc
  End Function
  Public Overridable Function CreateWhereClause_RoleIDDropDownList() As WhereClause
    Dim wc As WhereClause = New WhereClause()
    ' Add additional where clauses here to restrict the items shown in the lookup control.

    Return wc
  End Function
  Public Overridable Function CreateWhereClause_ProjectIDDropDownList() As WhereClause
    Dim wc As WhereClause = New WhereClause()
    ' Add additional where clauses here to restrict the items shown in the lookup control.

    Return wc
  End Function

  Protected Overridable Sub PopulateUserId1DropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)
    ' Setup the WhereClause and the list of columns to be shown.
    Dim wc As WhereClause = Me.CreateWhereClause_UserId1DropDownList()
    Dim orderBy As OrderBy = New OrderBy(false, true)
  
    orderBy.Add(UsersTable.LastName, OrderByItem.OrderDir.Asc)

    Me.UserId1.Items.Clear()
    ' Iterate through the Users in the database and add items to the UserId1.
    Dim itemValue As String
    Dim itemText As String
    Dim item As ListItem
    Dim newText As String
    Dim newItem As ListItem
    
    ' Only the first maxItems users by last name are listed (100 from DataBind). A saved value
    ' outside that range is added back below.
    For Each Users As UsersRecord In UsersTable.GetRecords(wc, orderBy, 0, maxItems)
      ' Create the item and add to the list.
      itemValue = Nothing
      itemText = Nothing

      If Users.UserId0Specified  Then
        itemValue = Users.UserId0.ToString()
        itemText = Users.Format(UsersTable.LastName)
      End If
      ' A record without a key yields an item whose text and value are both Nothing.
      item = New ListItem(itemText, itemValue)
       
      Me.UserId1.Items.Add(item)
    Next
    ' Setting the selected value
    
    If Not selectedValue Is Nothing AndAlso selectedValue.Trim = "" = false Then
      ' The raw value is tried first, then the column-formatted form, because the list values come
      ' from ToString and may differ in format from the stored value.
      If Not MiscUtils.SetSelectedValue(Me.UserId1,selectedValue) AndAlso Not MiscUtils.SetSelectedValue(Me.UserId1,UserRolesTable.UserId0.Format(selectedValue)) Then
        ' The selected value is still not found.
        ' This can be due to an additional where clause being specified for this drop down.
        ' Add the item manually, so that it shows up on this page.
        
        newText = UserRolesTable.UserId0.Format(selectedValue)
        
        newItem = new ListItem(newText, selectedValue)
        newItem.Selected = true
        ' Inserted at index 0 before the Please Select item is also inserted at 0. The final order
        ' is therefore Please Select, this restored item, then the database items.
        Me.UserId1.Items.Insert(0, newItem)
      End If
    End If
    ' Add the Not Set item.
    
    Me.UserId1.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))

  End Sub
    
  Protected Overridable Sub PopulateRoleIDDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)
    ' Setup the WhereClause and the list of columns to be shown.
    Dim wc As WhereClause = Me.CreateWhereClause_RoleIDDropDownList()
    Dim orderBy As OrderBy = New OrderBy(false, true)
  
    orderBy.Add(RolesTable.Role, OrderByItem.OrderDir.Asc)

    Me.RoleID.Items.Clear()
    ' Iterate through the Roles in the database and add items to the RoleID.
    Dim itemValue As String
    Dim itemText As String
    Dim item As ListItem
    Dim newText As String
    Dim newItem As ListItem
    
    For Each Roles As RolesRecord In RolesTable.GetRecords(wc, orderBy, 0, maxItems)
      ' Create the item and add to the list.
      itemValue = Nothing
      itemText = Nothing

      If Roles.RoleIDSpecified  Then
        itemValue = Roles.RoleID.ToString()
        itemText = Roles.Format(RolesTable.Role)
      End If
      item = New ListItem(itemText, itemValue)
       
      Me.RoleID.Items.Add(item)
    Next
    ' Setting the selected value
    
    If Not selectedValue Is Nothing AndAlso selectedValue.Trim = "" = false Then
      If Not MiscUtils.SetSelectedValue(Me.RoleID,selectedValue) AndAlso Not MiscUtils.SetSelectedValue(Me.RoleID,UserRolesTable.RoleID.Format(selectedValue)) Then
        ' The selected value is still not found.
        ' This can be due to an additional where clause being specified for this drop down.
        ' Add the item manually, so that it shows up on this page.
        
        newText = UserRolesTable.RoleID.Format(selectedValue)
        
        newItem = new ListItem(newText, selectedValue)
        newItem.Selected = true
        Me.RoleID.Items.Insert(0, newItem)
      End If
    End If
    ' Add the Not Set item.
    
    Me.RoleID.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))

  End Sub
    
  Protected Overridable Sub PopulateProjectIDDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)
    ' Setup the WhereClause and the list of columns to be shown.
    Dim wc As WhereClause = Me.CreateWhereClause_ProjectIDDropDownList()
    Dim orderBy As OrderBy = New OrderBy(false, true)
  
    orderBy.Add(ProjectsTable.ProjectName, OrderByItem.OrderDir.Asc)

    Me.ProjectID.Items.Clear()
    ' Iterate through the Projects in the database and add items to the ProjectID.
    Dim itemValue As String
    Dim itemText As String
    Dim item As ListItem
    Dim newText As String
    Dim newItem As ListItem
    
    For Each Projects As ProjectsRecord In ProjectsTable.GetRecords(wc, orderBy, 0, maxItems)
      ' Create the item and add to the list.
      itemValue = Nothing
      itemText = Nothing

      If Projects.ProjectIDSpecified  Then
        itemValue = Projects.ProjectID.ToString()
        itemText = Projects.Format(ProjectsTable.ProjectName)
      End If
      item = New ListItem(itemText, itemValue)
       
      Me.ProjectID.Items.Add(item)
    Next
    ' Setting the selected value
    
    If Not selectedValue Is Nothing AndAlso selectedValue.Trim = "" = false Then
      If Not MiscUtils.SetSelectedValue(Me.ProjectID,selectedValue) AndAlso Not MiscUtils.SetSelectedValue(Me.ProjectID,UserRolesTable.ProjectID.Format(selectedValue)) Then
        ' The selected value is still not found.
        ' This can be due to an additional where clause being specified for this drop down.
        ' Add the item manually, so that it shows up on this page.
        
        newText = UserRolesTable.ProjectID.Format(selectedValue)
        
        newItem = new ListItem(newText, selectedValue)
        newItem.Selected = true
        Me.ProjectID.Items.Insert(0, newItem)
      End If
    End If
    ' Add the Not Set item.
    
    Me.ProjectID.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))

  End Sub

   
  Public Overridable Sub UserId1AddRecordLink_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
    ' Redirect page
    ' Page type: Edit
    Dim redirectUrl As String = "../users/AddUsersPage.aspx"

    Dim success As Boolean = True
    Dim col As String = Nothing
    Dim colVal As String = Nothing
    Dim dfka As String = Nothing
    Dim errMsg As String = Nothing
    Try
      DbUtils.StartTransaction
      redirectUrl = ModifyRedirectUrl(redirectUrl, "", False)
      redirectUrl = Me.Page.ModifyRedirectUrl(redirectUrl, "", False)
      Me.Page.CommitTransaction(sender)
    Catch ex As Exception
      ' On failure the transaction is rolled back and ErrorOnPage is set. PreRender then skips its
      ' reload, keeping what the user entered.
      Me.Page.RollBackTransaction(sender)
      success = False
      Me.Page.ErrorOnPage = True
    
      ' Report the error message to the end user
      Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
    Finally
      DbUtils.EndTransaction
    End Try
    If success Then
      ' When successful we redirect to the target page for add record.
      Me.Page.ShouldSaveControlsToSession = true
      ' Response.Redirect with one argument ends the response by throwing ThreadAbortException.
      ' That is why it sits after the Try block, where that exception is not caught as a failure.
      ' Session saving is switched on first so the current selections can be restored on return.
      Me.Page.Response.Redirect(redirectUrl)
    Else
      ' Only if the add record operation did not succeed, we save the state of the control
      ' in this page in session to restore after post back.
      If Not col Is Nothing AndAlso Not success Then
        Me.Page.ShouldSaveControlsToSession = true
        Me.Page.CloseWindow(true)
      End If
    End If
  End Sub

   
  Public Overridable Sub ProjectIDAddRecordLink_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
    ' Redirect page
    ' Page type: Edit
    Dim redirectUrl As String = "../Projects/AddProjectsPage.aspx"

    Dim success As Boolean = True
    Dim col As String = Nothing
    Dim colVal As String = Nothing
    Dim dfka As String = Nothing
    Dim errMsg As String = Nothing
    Try
      DbUtils.StartTransaction
      redirectUrl = ModifyRedirectUrl(redirectUrl, "", False)
      redirectUrl = Me.Page.ModifyRedirectUrl(redirectUrl, "", False)
      Me.Page.CommitTransaction(sender)
    Catch ex As Exception
      Me.Page.RollBackTransaction(sender)
      success = False
      Me.Page.ErrorOnPage = True
    
      ' Report the error message to the end user
      Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
    Finally
      DbUtils.EndTransaction
    End Try
    If success Then
      ' When successful we redirect to the target page for add record.
      Me.Page.ShouldSaveControlsToSession = true
      Me.Page.Response.Redirect(redirectUrl)
    Else
      ' Only if the add record operation did not succeed, we save the state of the control
      ' in this page in session to restore after post back.
      If Not col Is Nothing AndAlso Not success Then
        Me.Page.ShouldSaveControlsToSession = true
        Me.Page.CloseWindow(true)
      End If
    End If
  End Sub

  
  ''' <summary>
  ''' The posted value may be missing from the list when a where clause narrows it. It is re-added
  ''' at the top so the selection survives the postback.
  ''' </summary>
  Protected Overridable Sub UserId1_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs)
    ' Setting the selected value in case additional wheres are defined on the control
    ' and the target get's changed

    Dim selectedValue As String = Utils.MiscUtils.GetValueSelectedPageRequest(Me.UserId1)
    If Not selectedValue Is Nothing AndAlso selectedValue.Trim = "" = false Then
      If Not Utils.MiscUtils.SetSelectedValue(Me.UserId1,selectedValue) AndAlso Not Utils.MiscUtils.SetSelectedValue(Me.UserId1,UserRolesTable.UserId0.Format(selectedValue)) Then
        ' The selected value is still not found.
        ' This can be due to an additional where clause being specified for this drop down.
        ' Add the item manually, so that it shows up on this page.
        
        Dim newText As String = UserRolesTable.UserId0.Format(selectedValue)
               
        Dim newItem As New ListItem(newText, selectedValue)
        newItem.Selected = true
        Me.UserId1.Items.Insert(0, newItem)
      End If
    End If
    
  End Sub
    
  Protected Overridable Sub RoleID_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs)
    ' Setting the selected value in case additional wheres are defined on the control
    ' and the target get's changed

    Dim selectedValue As String = Utils.MiscUtils.GetValueSelectedPageRequest(Me.RoleID)
    If Not selectedValue Is Nothing AndAlso selectedValue.Trim = "" = false Then
      If Not Utils.MiscUtils.SetSelectedValue(Me.RoleID,selectedValue) AndAlso Not Utils.MiscUtils.SetSelectedValue(Me.RoleID,UserRolesTable.RoleID.Format(selectedValue)) Then
        ' The selected value is still not found.
        ' This can be due to an additional where clause being specified for this drop down.
        ' Add the item manually, so that it shows up on this page.
        
        Dim newText As String = UserRolesTable.RoleID.Format(selectedValue)
               
        Dim newItem As New ListItem(newText, selectedValue)
        newItem.Selected = true
        Me.RoleID.Items.Insert(0, newItem)
      End If
    End If
    
  End Sub
    
  Protected Overridable Sub ProjectID_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs)
    ' Setting the selected value in case additional wheres are defined on the control
    ' and the target get's changed

    Dim selectedValue As String = Utils.MiscUtils.GetValueSelectedPageRequest(Me.ProjectID)
    If Not selectedValue Is Nothing AndAlso selectedValue.Trim = "" = false Then
      If Not Utils.MiscUtils.SetSelectedValue(Me.ProjectID,selectedValue) AndAlso Not Utils.MiscUtils.SetSelectedValue(Me.ProjectID,UserRolesTable.ProjectID.Format(selectedValue)) Then
        ' The selected value is still not found.
        ' This can be due to an additional where clause being specified for this drop down.
        ' Add the item manually, so that it shows up on this page.
        
        Dim newText As String = UserRolesTable.ProjectID.Format(selectedValue)
               
        Dim newItem As New ListItem(newText, selectedValue)
        newItem.Selected = true
        Me.ProjectID.Items.Insert(0, newItem)
      End If
    End If
    
  End Sub

#End Region
 
End Class  'BaseUserRolesRecordControl
End Namespace
