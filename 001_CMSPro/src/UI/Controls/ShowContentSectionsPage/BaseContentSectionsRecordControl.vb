Option Strict Off
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Data.Common
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports CMSPro.Business
Imports CMSPro.UI


Namespace UI.Controls.ShowContentSectionsPage

''' <summary>
''' Shows one ContentSections record read-only. It loads the record by RecordUniqueId or by the
''' "ContentSections" URL parameter, and keeps a checksum so a save can detect edits made by another
''' user.
''' </summary>
Public Class BaseContentSectionsRecordControl
        Inherits BaseApplicationRecordControl

  Protected Overridable Sub Control_Init(ByVal sender as Object, ByVal e as System.EventArgs) Handles MyBase.Init
    ' Setup the delegates for button OnClick of each of the dialogs' interfaces
    AddHandler Me.ContentSectionsDialogEditButton.Click, AddressOf ContentSectionsDialogEditButton_Click
    AddHandler Me.ContentOwner.Click, AddressOf ContentOwner_Click
    AddHandler Me.ProjectID.Click, AddressOf ProjectID_Click
    
  End Sub

  Protected Overridable Sub Control_Load(ByVal sender as Object, ByVal e as System.EventArgs) Handles MyBase.Load
      ' The owner link and its label get the same role list, so they are authorized as a pair.
      Me.Page.Authorize(Me.ContentOwner, "1;2;3")
      Me.Page.Authorize(Me.ContentOwnerLabel, "1;2;3")
  End Sub ' Control_Load

  
  Public Overridable Sub LoadData() 
    ' Load the data from the database into the DataSource if not already loaded.
    ' Populates all the components with the underlying data.

    ' Get the primary key value of the record to retrieve from the database.
    ' If primary key value is not set, then attempt to load using search criteria.
    
    If (Not Me.RecordUniqueId Is Nothing) AndAlso (Me.RecordUniqueId.Trim <> "") Then

      ' Get the record from the database.
      Me.DataSource = ContentSectionsTable.GetRecord(Me.RecordUniqueId, True)
      
    Else

      ' Create the where clause based on the URL parameter.
      ' If all the required fields are set, then get the record from the database.
      Dim selectByFK As BaseClasses.Data.WhereClause = CreateWhereClause()
      
      ' If the required URL values are missing, the control binds to a new, empty record instead
      ' of failing.
      If selectByFK Is Nothing OrElse Not selectByFK.RunQuery Then

        ' One or more of the required values are not present, so return a new record instead of a record from the database.
        Me.DataSource = New ContentSectionsRecord()

      Else

        ' Get the record from the database.
        Dim recList() As ContentSectionsRecord = ContentSectionsTable.GetRecords(selectByFK, Nothing, 0, 2)

        ' When a usable where clause finds no row, this throws instead of falling back to a new
        ' record.
        If recList.Length = 0 Then
          Throw New System.Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
        End If
          ' The first row is fetched again by its key, so DataSource is loaded the same way as on
          ' the primary-key path.
          Me.DataSource = ContentSectionsTable.GetRecord(recList(0).GetID.ToXmlString, True)

      End If
    End If
  End Sub
  
  Public Overrides Sub DataBind() 

    ' The DataBind method binds the user interface controls to the values from the database record.
    ' To do this, it calls the Set() method of the columns of the record in DataSource.
    ' The Set() method, sets the values from the database record in the user interface controls,
    ' formatting them for display.
    ' Checks are added to make sure that DataSource is not null
    ' and that the data retrieved from the database is not null.

    MyBase.DataBind()

    ' Make sure that the DataSource is initialized.
    If Me.DataSource Is Nothing Then
      Return
    End If

    ' Setup the Set of the columns mapped to user interface fields (other than drop-downs).

    If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
        ' Set the CheckSum value.
      If Me.CheckSum Is Nothing OrElse (Me.CheckSum.Trim() = "") Then
        ' The checksum is captured only when empty, so the value from the first load, restored
        ' from view state, survives rebinding. SaveData can then compare it with the current
        ' database value.
        Me.CheckSum = Me.DataSource.GetCheckSumValue().Value
      End If
    End If
    
    ' ContentOwner
    If Me.DataSource.ContentOwnerSpecified Then

      ' Get the formatted value.
        Dim formattedValue As String = Me.DataSource.Format(ContentSectionsTable.ContentOwner)
      
      ' Set the formatted value in the ContentOwner field.
      Me.ContentOwner.Text = formattedValue
    
    Else
    
      ' Set the default value for a new record.
      Me.ContentOwner.Text = ContentSectionsTable.ContentOwner.Format(ContentSectionsTable.ContentOwner.DefaultValue)
      
    End If

    ' ProjectID
    If Me.DataSource.ProjectIDSpecified Then

      ' Get the formatted value.
        Dim formattedValue As String = Me.DataSource.Format(ContentSectionsTable.ProjectID)
      
      ' Set the formatted value in the ProjectID field.
      Me.ProjectID.Text = formattedValue
    
    Else
    
      ' Set the default value for a new record.
      Me.ProjectID.Text = ContentSectionsTable.ProjectID.Format(ContentSectionsTable.ProjectID.DefaultValue)
      
    End If

    ' SectionName
    If Me.DataSource.SectionNameSpecified Then

      ' Get the formatted value.
        Dim formattedValue As String = Me.DataSource.Format(ContentSectionsTable.SectionName)
      
        ' Encoding happens before the length check, so the 100-character limit counts encoded
        ' text: "&" counts as the 5 characters of "&amp;".
        formattedValue = HttpUtility.HtmlEncode(formattedValue)
        If Not formattedValue Is Nothing Then
            Dim displayStringLength As Integer
            Dim maxBubbleLength As Integer = 100
            Dim currLength As Integer = Len(formattedValue)
            If currLength > maxBubbleLength Then
                displayStringLength = maxBubbleLength
            Else
                displayStringLength = currLength
            End If
            ' A name of 100 or more characters becomes a link whose mouse-over fetches the full
            ' SectionName through GetRecordFieldValue. It shows only the first 100 characters plus
            ' "...". Example: a 250-character name shows 100 characters and "...".
            If Len(formattedValue) >= maxBubbleLength Then
                ' Each backslash in the record ID becomes four, because the ID sits inside a
                ' JavaScript string that is itself quoted inside another string. Two rounds of
                ' unescaping bring it back to one backslash.
                formattedValue = "<a OnClick = 'gPersist=true;' OnMouseOut='detailRolloverPopupClose();'OnMouseOver='SaveMousePosition(event); delayRolloverPopup(""" & "PageMethods.GetRecordFieldValue(\""CMSPro.Business.ContentSectionsTable, App_Code\"",\""" _
                & Me.DataSource.GetID.ToString.Replace("\", "\\\\") & "\"", \""" & "SectionName" & "\"", \""" & "Section Name" & "\"", false, 200, 300, true, PopupDisplayWindowCallBackWith20);" & """, " _
                & 500 & ");'>" & NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, displayStringLength))
                If displayStringLength = maxBubbleLength Then
                    formattedValue = formattedValue + "..." + "</a>"
                Else
                    formattedValue = formattedValue + "</a>"
                End If
            ElseIf displayStringLength = maxBubbleLength Then
                formattedValue = NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, displayStringLength))
                formattedValue = formattedValue + "..."
            End If
        End If

      ' Set the formatted value in the SectionName field.
      Me.SectionName.Text = formattedValue
    
    Else
    
      ' Set the default value for a new record.
      Me.SectionName.Text = ContentSectionsTable.SectionName.Format(ContentSectionsTable.SectionName.DefaultValue)
      
    End If

    ' An empty name renders as a non-breaking space instead of nothing.
    If (Me.SectionName.Text Is Nothing) OrElse (Me.SectionName.Text.Trim() = "") Then
      Me.SectionName.Text = "&nbsp;"
    End If

    ' Determine IsNewRecord state based on the record state.
    Me.IsNewRecord = True
      ' Storing the key of a saved record makes later postbacks reload it by primary key.
      If Me.DataSource.IsCreated Then 
        Me.IsNewRecord = False
        Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
      End If

  End Sub

  ''' <summary>
  ''' Order matters. LoadData re-reads the current row before the checksum comparison, and values
  ''' are validated and read from the UI before saving.
  ''' </summary>
  Public Overridable Sub SaveData() 
    ' Load the record from the database (in case it already exists,
    ' it needs to be updated) into the DataSource.
    LoadData()

    ' If this is not a new record and if it has been modified
    ' by another user then throw an error message and exit.
    If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
        ' With no stored checksum the comparison is skipped and the save goes ahead.
        If Not Me.CheckSum Is Nothing AndAlso (Me.CheckSum <> Me.DataSource.GetCheckSumValue().Value) Then
          Throw New System.Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
        End If
    End If

    ' Validate all values according to the business rules.
    Validate()

    ' Read the values from the user interface and save them in their corresponding table columns.
    GetUIData()

    ' Save the record to the database.
    If Me.DataSource.IsAnyValueChanged Then
      ' An unchanged record causes no database write.
      Me.DataSource.Save()
    End If
    
    ' Update the state variable to track whether the data was saved.
    Me.DataChanged = True
    ' These flags make PreRender reload and rebind. With the checksum cleared, DataBind captures
    ' the checksum of the saved row.
    Me.ResetData = True
    Me.CheckSum = "" ' Reset the checksum value.
    
  End Sub

  Public Overridable Sub GetUIData() 
    ' Read the values from each field in the user interface and save it in the corresponding table column.
  End Sub ' GetUIData

  Public Overridable Function CreateWhereClause() As WhereClause 
    ' Create a where clause for the primary key of this table.
    ContentSectionsTable.Instance.InnerFilter = Nothing
    Dim wc As WhereClause = New WhereClause()
    ' Creates a where clause based on the primary key in the URL parameter
    Dim paramValue As String
      paramValue = Me.Page.Request.QueryString("ContentSections")
      ' A missing parameter is an error; "{URL}" in the message is replaced by the parameter name.
      If paramValue Is Nothing OrElse paramValue.Trim = "" Then
          Throw New Exception(Page.GetResourceValue("Err:UrlParamMissing", "CMSPro").Replace("{URL}", "ContentSections"))
      End If
      HttpContext.Current.Session("SelectedID") = paramValue
      ' The parameter can be an XML key, as made by ToXmlString, or a bare ID value; both end up
      ' comparing ContentSectionID.
      If KeyValue.IsXmlKey(paramValue) Then
          Dim pkValue As KeyValue = KeyValue.XmlToKey(paramValue)

          wc.iAND(ContentSectionsTable.ContentSectionID, BaseFilter.ComparisonOperator.EqualsTo, pkValue.GetColumnValue(ContentSectionsTable.ContentSectionID).ToString())
      Else
          wc.iAND(ContentSectionsTable.ContentSectionID, BaseFilter.ComparisonOperator.EqualsTo, paramValue)
      End If
    Return wc
  End Function ' CreateWhereClause
  
  
    Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String) As WhereClause
        ' The returned clause has no conditions.
        ContentSectionsTable.Instance.InnerFilter = Nothing
        Dim wc As WhereClause = New WhereClause()

        Dim relativeVirtualPath As String = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"), String)

        Return wc
    End Function ' CreateWhereClause


    ''' <summary>
    ''' Returns True only when a new formatted string was added to resultList. A duplicate or a
    ''' non-matching item returns False. matchIndex is the case-insensitive index of prefixText, or -1
    ''' when absent.
    ''' </summary>
    Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean
        ' has match returns the start index of the match for reformatting based on the string when Starts With, All Words Starting With or
        ' Anywhere in the String should be used

        Dim matchIndex As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))

        Dim formattedString As String = ""
        Dim isMatchFound As Boolean = False
        Dim matchAdded As Boolean = False

        ' In word-start mode, the separator pattern is searched only when the prefix is not
        ' already at index 0.
        If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And Not matchIndex = 0 Then
            Dim RegExp As New Text.RegularExpressions.Regex(AutoTypeAheadWordSeparators & Text.RegularExpressions.Regex.Escape(prefixText), Text.RegularExpressions.RegexOptions.IgnoreCase)
            If RegExp.IsMatch(resultItem) Then
                matchIndex = RegExp.Match(resultItem).Index
                isMatchFound = True
            End If

            ' Check if there are any matches where a whole word is typed in, only find matches where last word contains
            ' the search string
            If resultItem(matchIndex).ToString() <> " " Then
                Dim RegExp2 As New Text.RegularExpressions.Regex("\S*" & AutoTypeAheadWordSeparators & Text.RegularExpressions.Regex.Escape(prefixText), Text.RegularExpressions.RegexOptions.IgnoreCase)
                If RegExp2.IsMatch(resultItem) Then
                    matchIndex = RegExp2.Match(resultItem).Index
                    isMatchFound = True
                End If
            End If
        End If

        ' The item is used when it starts with the prefix, when a word-start match was found, or
        ' in anywhere-in-string mode.
        If matchIndex = 0 Or isMatchFound = True Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
            If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
                Dim regMatchWholeWord As New Text.RegularExpressions.Regex("\S*" & Text.RegularExpressions.Regex.Escape(prefixText), Text.RegularExpressions.RegexOptions.IgnoreCase)
                If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso regMatchWholeWord.IsMatch(resultItem) Then
                    matchIndex = regMatchWholeWord.Match(resultItem).Index
                    isMatchFound = True
                End If
                ' Example: columnLength 20, a 50-character item and a match at 10 give 40 > 20.
                ' The result is "..." plus 14 characters from index 10 plus "...", which is 20 in
                ' all.
                If Len(resultItem) - matchIndex <= columnLength Then
                    If matchIndex = 0 Then
                        formattedString = resultItem
                    Else
                        formattedString = "..." + resultItem.Substring(matchIndex, Len(resultItem) - matchIndex)
                    End If
                ElseIf matchIndex = 0 Then
                    ' A match at the start keeps the first columnLength - 3 characters so that,
                    ' with "...", the text fits columnLength.
                    formattedString = resultItem.Substring(matchIndex, columnLength - 3) + "..."
                Else
                    formattedString = "..." + resultItem.Substring(matchIndex, columnLength - 6) + "..."
                End If
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
                ' "/" gives a Double that is rounded to even when stored as Integer: 25 gives 12
                ' and 27 gives 14.
                Dim middleLength As Integer = columnLength / 2
                If Len(resultItem) <= columnLength Then
                    formattedString = resultItem
                ElseIf (matchIndex + Len(prefixText)) = columnLength Then
                    formattedString = resultItem.Substring(0, columnLength) + "..."
                ElseIf Len(resultItem) - matchIndex < middleLength Then
                    formattedString = "..." + resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                ElseIf matchIndex <= middleLength Then
                    formattedString = resultItem.Substring(0, columnLength) + "..."
                Else
                    ' The window starts middleLength characters before the match. Example:
                    ' columnLength 20, matchIndex 30, length 60 gives "..." plus characters 20 to 39
                    ' plus "...", with the match 10 characters into the window.
                    formattedString = "..." + resultItem.Substring(matchIndex - middleLength, columnLength) + "..."
                End If
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
                ' This moves matchIndex to the first whitespace after the matched text, i.e. the end
                ' of the matched word, or to the end of the string.
                Dim regMatchEndOfWord As New Text.RegularExpressions.Regex("\s", Text.RegularExpressions.RegexOptions.IgnoreCase)
                If regMatchEndOfWord.IsMatch(resultItem, matchIndex + Len(prefixText)) Then
                    matchIndex = regMatchEndOfWord.Match(resultItem, matchIndex + Len(prefixText)).Index
                Else
                    matchIndex = resultItem.Length
                End If
                If matchIndex > Len(resultItem) Then
                    matchIndex = Len(resultItem)
                End If
                ' if the whole word is less than the max column length then don't truncate string 
                If matchIndex <= columnLength Then
                    If matchIndex = Len(resultItem) Then
                        formattedString = resultItem.Substring(0, matchIndex)
                    Else
                        formattedString = resultItem.Substring(0, matchIndex) + "..."
                    End If
                ElseIf matchIndex = Len(resultItem) Then

                    formattedString = "..." + resultItem.Substring(matchIndex - (columnLength - 3), columnLength - 3)
                Else
                    ' The text ends at the end of the matched word. Example: columnLength 20 and a
                    ' word ending at 40 give "..." plus characters 26 to 39 plus "...".
                    formattedString = "..." + resultItem.Substring(matchIndex - (columnLength - 6), columnLength - 6) + "..."
                End If
            End If

            ' Trim Multiline cells to display scrollbars correctly
            Dim matchPos = formattedString.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)

            ' Text is cut at the first line break after the match, keeping a trailing "..." if the
            ' string was already shortened at the end.
            Dim multilinePosExp As New Text.RegularExpressions.Regex("(" & vbCrLf & "|" & vbLf & ")", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim stopTrimExp = -1
            ' if there is a newline in the string, do not render items after the new line
            If multilinePosExp.IsMatch(formattedString, matchPos) Then
                stopTrimExp = multilinePosExp.Match(formattedString, matchPos).Index
            End If
            If stopTrimExp > -1 Then
                If formattedString.EndsWith("...") Then
                    formattedString = formattedString.Substring(0, stopTrimExp) + "..."
                Else
                    formattedString = formattedString.Substring(0, stopTrimExp)
                End If
            End If


            ' RightToLeft from matchPos finds the last line break before the match. Text up to and
            ' including it (1 or 2 characters) is dropped.
            Dim multilinePosExpStart As New Text.RegularExpressions.Regex("(" & vbCrLf & "|" & vbLf & ")", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.RightToLeft)
            Dim stopTrimExpStart = -1
            ' if there is a newline in the string before the start of the string, do not render items before the new line
            If multilinePosExpStart.IsMatch(formattedString, matchPos) Then
                stopTrimExpStart = multilinePosExpStart.Match(formattedString, matchPos).Index
            End If
            If stopTrimExpStart > -1 Then
                If formattedString.StartsWith("...") Then
                    formattedString = "..." + formattedString.Substring(stopTrimExpStart + multilinePosExpStart.Match(formattedString, matchPos).Length)
                Else
                    formattedString = formattedString.Substring(stopTrimExpStart + multilinePosExpStart.Match(formattedString, matchPos).Length)
                End If
            End If
            
            ' only add the formatted match if it is not already in the list
            If Not formattedString Is Nothing Then
                ' Equal strings are added once, so items that shorten to the same text give a
                ' single suggestion.
                If Not resultList.Contains(formattedString) Then
                    resultList.Add(formattedString)
                    matchAdded = True
                End If
            End If
        End If

        Return matchAdded
    End Function ' FormatSuggestions


  Public Overridable Sub Validate() 

  End Sub ' Validate

  Public Overridable Sub Delete() 

    ' A new record has no key, so there is nothing to delete.
    If Me.IsNewRecord Then
      Return
    End If

    ' Get the Primary Key of the record.
    Dim pk As BaseClasses.Data.KeyValue = BaseClasses.Data.KeyValue.XmlToKey(Me.RecordUniqueId)

    ' Delete the record from the database.
    ContentSectionsTable.DeleteRecord(pk)

  End Sub ' Delete
  
  ''' <summary>
  ''' This runs after every event. It reloads only when no error occurred and a refresh, save or
  ''' reset asks for it. Errors become a script alert instead of being thrown, and the transaction
  ''' is always ended.
  ''' </summary>
  Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
    ' Use this event to make final modifications to the UI before it is rendered.
    ' Note that this method executes after ANY event, even those generated by this control.
    Try
      BaseClasses.Utils.DbUtils.StartTransaction
      If Not (Me.Page.ErrorOnPage) AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
        ' Re-load the data and update the controls.
        Me.LoadData()
        Me.DataBind()      
      End If

    Catch ex As Exception
      BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
    Finally
      BaseClasses.Utils.DbUtils.EndTransaction
    End Try
  End Sub

  ''' <summary>
  ''' Blank stored values are ignored, so the defaults (IsNewRecord True) stay in place.
  ''' </summary>
  Protected  Overrides Sub LoadViewState(ByVal savedState As Object)

    MyBase.LoadViewState(savedState)
    Dim isNewRecordValue As String = CType(Me.ViewState("IsNewRecord"), String)
    If (Not isNewRecordValue Is Nothing) AndAlso (isNewRecordValue.Trim <> "") Then
        Me.IsNewRecord = Boolean.Parse(isNewRecordValue)
    End If
    Dim myCheckSum As String = CType(Me.ViewState("CheckSum"), String)
    If (Not myCheckSum Is Nothing) AndAlso (myCheckSum.Trim <> "") Then
        Me.CheckSum = myCheckSum
    End If
    
  End Sub
  
  ''' <summary>
  ''' Values are written before the base call so they are included in the saved state.
  ''' </summary>
  Protected Overrides Function SaveViewState() As Object
      Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString
      Me.ViewState("CheckSum") = Me.CheckSum

      Return MyBase.SaveViewState()
  End Function
  
  
  ''' <summary>
  ''' ModifyRedirectUrl fills "{PK}" from the record. Response.Redirect stays outside Try, so the
  ''' thread abort it raises to end the response is not caught as an error. It also runs only after
  ''' the transaction has ended.
  ''' </summary>
  public Overridable Sub ContentSectionsDialogEditButton_Click(sender as Object, args as ImageClickEventArgs) 
    ' The redirect url is set on the Properties of the button.
    Dim url As String = "../ContentSections/EditContentSectionsPage.aspx?ContentSections={PK}"
    Dim bSuccess As Boolean = True
    Dim formatString As String = Nothing
      
    Try
      BaseClasses.Utils.DbUtils.StartTransaction
      url = ModifyRedirectUrl(url, "", false)
      url = Page.ModifyRedirectUrl(url, "", false)

      Page.CommitTransaction(sender)

    Catch ex As Exception
      Page.RollBackTransaction(sender)
      bSuccess = false
      Page.ErrorOnPage = True

      ' Report the error message to the end user
      BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
    Finally
      BaseClasses.Utils.DbUtils.EndTransaction
    End Try
    If bSuccess then
      Page.ShouldSaveControlsToSession = True
      Me.Page.Response.Redirect(url)
    Else If formatString IsNot Nothing AndAlso Not bSuccess Then
      Page.ShouldSaveControlsToSession = True
      Page.CloseWindow(True)
    End If

  End Sub

  
  ''' <summary>
  ''' Same flow as the edit button; the token is filled from the record's foreign key to users.
  ''' </summary>
  public Overridable Sub ContentOwner_Click(sender as Object, args as EventArgs) 
    ' The redirect url is set on the Properties of the button.
    Dim url As String = "../users/ShowUsersPage.aspx?Users={ContentSectionsRecordControl:FK:FK_ContentSections_users}"
    Dim bSuccess As Boolean = True
    Dim formatString As String = Nothing
      
    Try
      BaseClasses.Utils.DbUtils.StartTransaction
      url = ModifyRedirectUrl(url, "", false)
      url = Page.ModifyRedirectUrl(url, "", false)

      Page.CommitTransaction(sender)

    Catch ex As Exception
      Page.RollBackTransaction(sender)
      bSuccess = false
      Page.ErrorOnPage = True

      ' Report the error message to the end user
      BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
    Finally
      BaseClasses.Utils.DbUtils.EndTransaction
    End Try
    If bSuccess then
      Page.ShouldSaveControlsToSession = True
      Me.Page.Response.Redirect(url)
    Else If formatString IsNot Nothing AndAlso Not bSuccess Then
      Page.ShouldSaveControlsToSession = True
      Page.CloseWindow(True)
    End If

  End Sub

  
  ''' <summary>
  ''' Same flow as the edit button; the token is filled from the record's foreign key to projects.
  ''' </summary>
  public Overridable Sub ProjectID_Click(sender as Object, args as EventArgs) 
    ' The redirect url is set on the Properties of the button.
    Dim url As String = "../Projects/ShowProjectsPage.aspx?Projects={ContentSectionsRecordControl:FK:FK_ContentSections_Projects}"
    Dim bSuccess As Boolean = True
    Dim formatString As String = Nothing
      
    Try
      BaseClasses.Utils.DbUtils.StartTransaction
      url = ModifyRedirectUrl(url, "", false)
      url = Page.ModifyRedirectUrl(url, "", false)

      Page.CommitTransaction(sender)

    Catch ex As Exception
      Page.RollBackTransaction(sender)
      bSuccess = false
      Page.ErrorOnPage = True

      ' Report the error message to the end user
      BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
    Finally
      BaseClasses.Utils.DbUtils.EndTransaction
    End Try
    If bSuccess then
      Page.ShouldSaveControlsToSession = True
      Me.Page.Response.Redirect(url)
    Else If formatString IsNot Nothing AndAlso Not bSuccess Then
      Page.ShouldSaveControlsToSession = True
      Page.CloseWindow(True)
    End If

  End Sub

  
  ' ----------------- Properties ----------------
  
  Private _IsNewRecord As Boolean = True
  
  Public Overridable Property IsNewRecord() As Boolean
    Get
      Return Me._IsNewRecord
    End Get
    Set(ByVal value As Boolean)
      Me._IsNewRecord = value
    End Set
  End Property
   
  Private _DataChanged As Boolean = False
  
  Public Overridable Property DataChanged() As Boolean
    Get
      Return Me._DataChanged
    End Get
    Set(ByVal value As Boolean)
      Me._DataChanged = value
    End Set
  End Property
  
  Private _ResetData As Boolean = False
  
  Public Overridable Property ResetData() As Boolean
    Get
      Return Me._ResetData
    End Get
    Set(ByVal value As Boolean)
      Me._ResetData = value
    End Set
  End Property
  
  ''' <summary>
  ''' Kept in view state under a class-specific key so it survives postbacks, unlike DataSource.
  ''' </summary>
  Public Property RecordUniqueId() As String
    Get
      Return CType(Me.ViewState("BaseContentSectionsRecordControl_Rec"), String)
    End Get
    Set(ByVal value As String)
      Me.ViewState("BaseContentSectionsRecordControl_Rec") = value
    End Set
  End Property
  
  ''' <summary>
  ''' Not persisted; it is Nothing at the start of each request until LoadData or GetRecord supplies
  ''' it.
  ''' </summary>
  Private _DataSource As ContentSectionsRecord 
  
  Public Property DataSource() As ContentSectionsRecord
  
    Get
      Return Me._DataSource
    End Get
    
    Set(ByVal value As ContentSectionsRecord)
      Me._DataSource = value
    End Set
  
  End Property
  
  Private _checkSum As String
  
  ' The CheckSum value is used to determine if someone else
  ' has updated the record since the user last loaded the data for the record.
  Public Overridable Property CheckSum() As String
    Get
      Return Me._checkSum
    End Get
    Set(ByVal value As String)
      Me._checkSum = value
    End Set
  End Property
  
  Private _TotalPages As Integer
  Public Property TotalPages() As Integer
    Get
       Return Me._TotalPages
    End Get
    Set(ByVal value As Integer)
        Me._TotalPages = value
    End Set
  End Property
  
  Private _PageIndex As Integer
  Public Property PageIndex() As Integer
    Get
       Return Me._PageIndex
    End Get
    Set(ByVal value As Integer)
        Me._PageIndex = value
    End Set
  End Property
  
  Private _DisplayLastPage As Boolean
  Public Property DisplayLastPage() As Boolean
    Get
       Return Me._DisplayLastPage
    End Get
    Set(ByVal value As Boolean)
        Me._DisplayLastPage = value
    End Set
  End Property
  
  
  ''' <summary>
  ''' Each access searches the control tree again; nothing is cached.
  ''' </summary>
  Public ReadOnly Property ContentOwner() As System.Web.UI.WebControls.LinkButton
    Get
      Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwner"), System.Web.UI.WebControls.LinkButton)
    End Get
  End Property

  Public ReadOnly Property ContentOwnerLabel() As System.Web.UI.WebControls.Literal
    Get
      Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwnerLabel"), System.Web.UI.WebControls.Literal)
    End Get
  End Property

  Public ReadOnly Property ContentSectionsDialogEditButton() As System.Web.UI.WebControls.ImageButton
    Get
      Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsDialogEditButton"), System.Web.UI.WebControls.ImageButton)
    End Get
  End Property

  Public ReadOnly Property ContentSectionsTitle() As System.Web.UI.WebControls.Literal
    Get
      Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsTitle"), System.Web.UI.WebControls.Literal)
    End Get
  End Property

  Public ReadOnly Property ProjectID() As System.Web.UI.WebControls.LinkButton
    Get
      Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectID"), System.Web.UI.WebControls.LinkButton)
    End Get
  End Property

  Public ReadOnly Property ProjectIDLabel() As System.Web.UI.WebControls.Literal
    Get
      Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDLabel"), System.Web.UI.WebControls.Literal)
    End Get
  End Property

  Public ReadOnly Property SectionName() As System.Web.UI.WebControls.Literal
    Get
      Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "SectionName"), System.Web.UI.WebControls.Literal)
    End Get
  End Property

  Public ReadOnly Property SectionNameLabel() As System.Web.UI.WebControls.Literal
    Get
      Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "SectionNameLabel"), System.Web.UI.WebControls.Literal)
    End Get
  End Property

  ''' <summary>
  ''' A failure to get the record is ignored unless the URL holds a "{" token that needs record
  ''' values.
  ''' </summary>
  Public Overrides Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
    Dim recCV As ContentSectionsRecord = Nothing
    Try
        recCV = Me.GetRecord

    Catch
      ' do nothing
    End Try
    

    If recCV Is Nothing AndAlso url.IndexOf("{") >= 0 Then
      ' Localization.
      Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
    End If

    Return ModifyRedirectUrl(url, arg, recCV, bEncrypt)
  End Function

  ''' <summary>
  ''' A loaded DataSource is used first, then a fetch by RecordUniqueId. With neither, this throws.
  ''' </summary>
  Public Function GetRecord() As ContentSectionsRecord
    If Me.DataSource IsNot Nothing Then
      Return Me.DataSource
    ElseIf Me.RecordUniqueId IsNot Nothing Then
      return ContentSectionsTable.GetRecord(Me.RecordUniqueId, True)
    End If
    ' Localization.
    Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
  End Function

  
  ''' <summary>
  ''' Shadows Page to return the application page type used for Authorize and resources.
  ''' </summary>
  Public Shadows ReadOnly Property Page() As BaseApplicationPage
    Get
      Return CType(MyBase.Page, BaseApplicationPage)
    End Get
  End Property  


End Class

End Namespace
