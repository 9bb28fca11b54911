Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports CMSPro.Business

Namespace UI.Controls.ShowProjectsPage

''' <summary>
''' Shows one project. The record comes from the kept RecordUniqueId or from the "Projects" query
''' parameter. Name and URL are cut to 100 characters. Saves are checked against a stored checksum,
''' and the edit button redirects to the edit page.
''' </summary>
Public Class BaseProjectsRecordControl
        Inherits BaseApplicationRecordControl

#Region "Section 1: Public Properties and Methods for Record Control or User Control BaseProjectsRecordControl"


        ''' <summary>
        ''' Wired in Init so the handler is attached before postback click events are raised.
        ''' </summary>
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Init
            AddHandler ProjectsDialogEditButton.Click, AddressOf ProjectsDialogEditButton_Click
        End Sub

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load


        End Sub

        ''' <summary>
        ''' RecordUniqueId, kept in view state after the first bind, wins over the query string, so
        ''' postbacks reload the same record. A missing where clause, or one that should not run,
        ''' yields an empty new record instead of an error.
        ''' </summary>
        Public Overridable Sub LoadData()
            ' LoadData reads database data and assigns it to UI controls.
            If Not RecordUniqueId Is Nothing AndAlso RecordUniqueId.Trim <> "" Then
                DataSource = BaseProjectsTable.GetRecord(RecordUniqueId, True)
                Return
            End If

            Dim wc As WhereClause = CreateWhereClause()
            If wc Is Nothing OrElse Not wc.RunQuery Then
                DataSource = New ProjectsRecord()
                Return
            End If

            ' Read database record.
            Dim recList() As ProjectsRecord = BaseProjectsTable.GetRecords(wc, Nothing, 0, 2)

            ' If record not found in database then throw exception.
            If recList.Length = 0 Then
                ' A filter that matches no row is an error, not an empty form.
                Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
            End If

            ' Re-read by key so this path returns the same kind of record as the RecordUniqueId
            ' path.
            DataSource = BaseProjectsTable.GetRecord(recList(0).GetID.ToXmlString(), True)

        End Sub

        Public Overrides Sub DataBind()
            ' The base bind runs first. The early return below leaves controls as the base bind
            ' left them when there is no record.
            MyBase.DataBind()

            'Make sure that the DataSource is initialized.
            If DataSource Is Nothing Then
                Return
            End If

            If DataSource.GetCheckSumValue() IsNot Nothing Then
                ' The checksum is only captured when none is held. The value restored from view
                ' state on a postback is kept, so SaveData compares against the row as first
                ' shown, not as just re-read.
                If (CheckSum Is Nothing OrElse CheckSum.Trim = "") Then
                    CheckSum = DataSource.GetCheckSumValue.Value
                End If
            End If

            If (DataSource.ProjectNameSpecified) Then
                ' Length is measured after HtmlEncode, so "&" counts as five characters. A
                ' 150-character encoded name shows its first 100 characters plus "...". A name of
                ' exactly 100 characters is shown whole.
                Dim tmp As String = DataSource.Format(ProjectsTable.ProjectName)
                tmp = System.Web.HttpUtility.HtmlEncode(tmp)
                If Not tmp Is Nothing Then
                    Dim strLength As Integer = Len(tmp)
                    If strLength > 100 Then
                        strLength = 100
                    End If

                    If Len(tmp) > 100 Then
                        tmp = NetUtils.EncodeStringForHtmlDisplay(tmp.Substring(0, strLength))
                        tmp = tmp + "..."
                    End If

                End If

                ProjectName.Text = tmp
            
            Else

                ' With no stored name, the column's formatted default is shown.
                ProjectName.Text = ProjectsTable.ProjectName.Format(ProjectsTable.ProjectName.DefaultValue)
            
            End If

            If ProjectName.Text Is Nothing OrElse ProjectName.Text.Trim = "" Then
                ' A blank value becomes a non-breaking space so the literal never renders empty.
                ProjectName.Text = "&nbsp;" 
            End If

            If (DataSource.ProjectURLSpecified) Then
                ' Same 100-character cut as the name, also measured on the encoded text.
                Dim tmp As String = DataSource.Format(ProjectsTable.ProjectURL)
                tmp = System.Web.HttpUtility.HtmlEncode(tmp)
                If Not tmp Is Nothing Then
                    Dim displaySize As Integer = 100
                Dim strLength As Integer = Len(tmp)

                If strLength > 100 Then
                    strLength = 100
                End If
                Dim valueIsCut As Boolean = Len(tmp) > displaySize

                    ' At 100 or more encoded characters the cut text is wrapped in a link.
                    ' Hovering calls PageMethods.GetRecordFieldValue to show the full ProjectURL
                    ' in a popup, and clicking sets gPersist.
                    If Len(tmp) >= displaySize Then
                    ' Each backslash in the record ID becomes four, because the ID sits in a
                    ' quoted string nested inside another quoted script string inside an HTML
                    ' attribute.
                    tmp = "<a OnClick = 'gPersist=true;' OnMouseOut='detailRolloverPopupClose();'OnMouseOver='SaveMousePosition(event); delayRolloverPopup(""PageMethods.GetRecordFieldValue(\""CMSPro.Business.ProjectsTable, App_Code\"",\""" & Me.DataSource.GetID().ToString().Replace("\", "\\\\") & "\"", \""ProjectURL\"", \""" & "Project URL" & "\"", false, 200, 300, true, PopupDisplayWindowCallBackWith20);"", 500);'>" & NetUtils.EncodeStringForHtmlDisplay(tmp.Substring(0, strLength))
                    If valueIsCut Then tmp &= "...</a>" Else tmp &= "</a>"
                ElseIf strLength = 100 Then
                    tmp = NetUtils.EncodeStringForHtmlDisplay(tmp.Substring(0, strLength))
                    tmp = tmp + "..."
                End If

                End If

                ProjectURL.Text = tmp
            
            Else

                ProjectURL.Text = ProjectsTable.ProjectURL.Format(ProjectsTable.ProjectURL.DefaultValue)
            
            End If

            If ProjectURL.Text Is Nothing OrElse ProjectURL.Text.Trim = "" Then
                ProjectURL.Text = "&nbsp;" 
            End If

            ' Setup the state of IsNewRecord depending on whether the record has been created or not.
            IsNewRecord = True
            ' Only a record that exists in the database gets a RecordUniqueId. A new record keeps
            ' IsNewRecord True, which makes Delete do nothing.
            If DataSource.IsCreated Then
                IsNewRecord = False
                RecordUniqueId = Me.DataSource.GetID.ToXmlString()
            End If

        End Sub

        ''' <summary>
        ''' Reloads first so the held checksum is compared with the row as it is now. A mismatch
        ''' means another user saved since this page loaded, and the save is refused before any UI
        ''' data is read.
        ''' </summary>
        Public Overridable Sub SaveData()
            ' SaveData reads data from UI controls and saves to database.
            'Force a Read to potentially catch an concurrency exception before it occurs.  We do not 
            'perform anything with the Data here.
            LoadData()

            If Not DataSource.GetCheckSumValue() Is Nothing Then
                ' When no checksum is held, the concurrency check is skipped.
                If Not Me.CheckSum Is Nothing AndAlso Me.CheckSum <> DataSource.GetCheckSumValue.Value Then
                    Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
                End If
            End If

            Me.Validate()
            Me.GetUIData()
            ' Save only runs when a value changed, so an unchanged record costs no write.
            If DataSource.IsAnyValueChanged Then
                DataSource.Save()
            End If
            ' Setup DataChanged to cascade the data changed to the master page.
            DataChanged = True
            ' Setup ResetData so that the record can be re-loaded from the DB if needed.
            ResetData = True

            ' Setting CheckSum to "" to ensure it is not reused on a subsequent postback
            Me.CheckSum = ""
        End Sub

        Public Overridable Sub GetUIData()
            ' Read data from UI controls and update the DataSource.
            
        End Sub

        ' CreateWhereClause is used from LoadData() to
        ' create a where clause which is customized by the user.
        Public Overridable Function CreateWhereClause() As WhereClause

            ' ProjectsTable.Instance is class-level, so clearing InnerFilter affects every later
            ' query through that instance.
            ProjectsTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()

            Dim pkValue As String = Nothing
            ' The "Projects" parameter is required. A missing or blank value throws, with {URL}
            ' replaced by "Projects".
            pkValue = Page.Request.QueryString("Projects")
            If pkValue Is Nothing OrElse pkValue.Trim = "" Then
                Throw New Exception(Page.GetResourceValue("Err:UrlParamMissing", "CMSPro").Replace("{URL}", "Projects"))
            End If
			' Stored in the session before parsing, so it is set even when no row matches.
			HttpContext.Current.Session("SelectedID") = pkValue
			
            ' Accepts either an XML key or a bare ProjectID value. Both filter on ProjectID
            ' equality.
            If KeyValue.IsXmlKey(pkValue) Then
                Dim pkValueKey As KeyValue = KeyValue.XmlToKey(pkValue)
                wc.iAND(ProjectsTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo , pkValueKey.GetColumnValue(ProjectsTable.ProjectID).ToString())
            Else    'simple key
                wc.iAND(ProjectsTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo , pkValue)
            End If
            Return (wc)
        End Function

        ''' <summary>
        ''' The search arguments are not applied, so the returned clause has no conditions.
        ''' </summary>
        Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String) As WhereClause

            ProjectsTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()

            Dim fromSearchText As String = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"), String)
            Return (wc)
        End Function

        ''' <summary>
        ''' Adds at most one formatted suggestion to resultList and returns whether it did. Matching
        ''' ignores case through invariant lower-casing, and begin is -1 when prefixText does not
        ''' occur in resultItem.
        ''' </summary>
        Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, ByVal AutoTypeAheadDisplayFoundText As String, ByVal autoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String, ByVal resultList As ArrayList) As Boolean
            
            Dim begin As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
            Dim strItemToAdd As String = ""
            Dim wordMatchFound As Boolean = false
            Dim itemAdded As Boolean = False

            'If Auto Type Ahead search mode is "wordsstartingwithsearchstring", check if each 
            'word in resultItem starts with prefixText. If yes, then set "begin" to that position.
            If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And (Not begin = 0) Then
                'Check for first word in resultItem that matches the prefixText, when formatted with all possible
                'WordSeparators (e.g. ' ab, ( ab, (ab , $ab.
                Dim regexWordSeparatorMatchString As New Regex(AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                If regexWordSeparatorMatchString.IsMatch(resultItem) Then
                    'begin is index of first character of prefixText. The actual word match begins one character after
                    'for all WordSeparators except for space.
                    begin = regexWordSeparatorMatchString.Match(resultItem).Index
                    wordMatchFound = True
                End If

                'If prefixText is not preceeded by a space, check if prefixText begins any word preceeded by a 
                'WordSeparator "(ab", "'ab"      
                If Not resultItem.Chars(begin).ToString = " " Then
                    'Match first immediate word preceeded by a WordSeparator other than space - begins any word \S*
                    'Examples: (abcd, [abcd, .abcd, ...abcd
                    Dim regexFirstImmediateWord As New Regex("\S*" + AutoTypeAheadWordSeparators + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                    If regexFirstImmediateWord.IsMatch(resultItem) Then
                        'begin is the index of the preceeding \S* from the current match index.
                        begin = regexFirstImmediateWord.Match(resultItem).Index
                        wordMatchFound = True
                    End If
                End If
            End If

            'If fulfills one of the following conditions
            '1. prefixText is found at the begining of resultItem
            '2. Or prefixText is found at the begining of any word in the resultItem, then format resultItem 
            'into a suggestion item.
            If (begin = 0 Or wordMatchFound = True Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring")) Then

                If (StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring")) Then
                    'When display found text at the begining of each string, prefixText will appear at the start of suggestion item. 
                    'Check how many characters can be displayed after the prefixText.
                    'Example when resultItem = "Christopher Jones"
                    'Case 1: When prefixText = "c", suggestion item will be "Christopher Jones"
                    'Case 2: When prefixText = "opher", suggestion item will be "...opher Jones"
                    'Case 3: When prefixText = "ne", suggestion item will be "Christopher Jon..."
                    'We search for non-space chars preceeded by a space after prefixText. Or \S* chars preceeded by space
                    Dim regexEndWord As New Regex ("\S*" + Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                    If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso regexEndWord.IsMatch(resultItem)
                        begin = regexEndWord.Match(resultItem).Index
                        wordMatchFound = True
                    End If
                    ' Fits when the text from the match to the end is no longer than columnLength.
                    If Len(resultItem) - begin <= columnLength Then
                        If begin = 0 Then
                            'Do not add ... at the begining of the suggestion if prefixText at the start of resultItem.
                            strItemToAdd = resultItem
                        Else
                            'Display item till the end of resultItem.
                            strItemToAdd = "..." + resultItem.Substring(begin, Len(resultItem)-begin)
                        End If
                    Else
                        If begin = 0
                            'Truncate suggestion item if the remaining string in resultItem after prefixText is more than the width
                            'Do not add ... at the begining of the suggestion if prefixText at the start of resultItem.
                            strItemToAdd = resultItem.Substring(begin, columnLength-3) + "..."
                        Else
                            ' With columnLength 20, a 30-character item and begin 5, this gives
                            ' "..." plus 14 characters plus "...", 20 characters in all. When
                            ' begin is 0 the result is 17 characters plus "...".
                            strItemToAdd = "..." + resultItem.Substring(begin, columnLength-6) + "..."    
                        End If
                    End If              
                ElseIf (StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring")) Then
                    'When display found text in the middle of each string, prefixText will appear in the middle of suggestion item.
                    Dim middleOfColumn As Integer = CInt(columnLength/2)
                    If Len(resultItem) <= columnLength Then
                        'Display item when prefixText is not at the start of resultItem and resultItem fits within the specified width.
                        strItemToAdd = resultItem 
                    ElseIf begin + Len(prefixText) = columnLength Then
                        'If prefixText is at the end of resultItem, then display length = columnLength
                        strItemToAdd = resultItem.Substring(0 ,columnLength) + "..."
                    ElseIf Len(resultItem) - begin < middleOfColumn Then
                        strItemToAdd = "..." + resultItem.Substring(Len(resultItem) - columnLength ,columnLength)
                    ElseIf begin <= middleOfColumn
                        strItemToAdd = resultItem.Substring(0 ,columnLength) + "..."
                    Else
                        ' The window starts middleOfColumn characters before the match and is
                        ' columnLength long. With columnLength 20 and begin 30 it covers
                        ' characters 20 to 39.
                        strItemToAdd = "..." + resultItem.Substring(begin - middleOfColumn ,columnLength) + "..."
                    End If
                ElseIf (StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring")) Then
                     'When display found text at the end of each string, prefixText will appear at the end of suggestion item.
                    'Example when resultItem = "Christopher Jones"
                    'Case 1: When prefixText = "c", suggestion item will be "Christopher..."
                    'Case 2: When prefixText = "opher", suggestion item will be "...Jones"
                    'Case 3: When prefixText = "ne", suggestion item will be "...her Jones"
                     Dim regexFirstSpace As New Regex ("\s", RegexOptions.IgnoreCase)
                     ' Moves begin to the first whitespace after the matched text, or to the end of
                     ' the string. For "Christopher Jones" with prefix "c", begin becomes 11 and
                     ' the result is "Christopher...".
                     If regexFirstSpace.IsMatch(resultItem, begin + Len(prefixText))
                         begin = regexFirstSpace.Match(resultItem, begin + Len(prefixText)).Index
                     Else 
                         begin = resultItem.Length
                     End If
                     If begin > Len(resultItem)
                         begin = Len(resultItem)
                     End If  
                     If (begin <= columnLength) Then 
                         If begin = Len(resultItem)
                             'Display item till the end of resultItem.
                             strItemToAdd = resultItem.Substring(0 ,begin)
                         Else
                             strItemToAdd = resultItem.Substring(0 ,begin) + "..."
                         End If
                     Else 
                         If begin = Len(resultItem)
                             'Truncate suggestion item till the end if resltItem
                             strItemToAdd = "..." + resultItem.Substring(begin - (columnLength-3), columnLength-3)
                         Else
                             ' Shows the columnLength - 6 characters that end at begin, with "..."
                             ' on both sides, so the result is columnLength characters long.
                             strItemToAdd = "..." + resultItem.Substring(begin - (columnLength-6), columnLength-6) + "..."
                         End If
                     End If   
                End If  

                'Check for first occurrence of newline chars before prefixText. If so, remove all characters 
                'after these newline chars (including other after the prefixText).
                'Example: when resultItem - "A: \n PrefixText".
                Dim prefixTextBeginIndex As Integer = strItemToAdd.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)
                Dim regexNewLineBeforePrefixText As New Regex("(" & ChrW(13) & ChrW(10) & "|" & vbLf & ")", RegexOptions.IgnoreCase)
                Dim newLineBeforePrefixText As Integer = -1
                ' The forward search starts at the prefix, so the cut falls at the first line
                ' break at or after it. A trailing "..." is kept.
                If regexNewLineBeforePrefixText.IsMatch(strItemToAdd, prefixTextBeginIndex) Then
                    newLineBeforePrefixText = regexNewLineBeforePrefixText.Match(strItemToAdd, prefixTextBeginIndex).Index
                End If
                If (newLineBeforePrefixText > -1) Then
                    If (strItemToAdd.EndsWith("...")) Then
                        strItemToAdd = strItemToAdd.Substring(0, newLineBeforePrefixText) + "..."
                    Else
                        strItemToAdd = strItemToAdd.Substring(0, newLineBeforePrefixText)
                    End If
                End If

                'Check for first occurrence of newline chars after prefixText. If so, remove all characters 
                'after prefixText.
                Dim regexNewLineAfterPrefixText As New Regex("(" & ChrW(13) & ChrW(10) & "|" & vbLf & ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
                Dim newLineAfterPrefixText As Integer = -1
                ' RightToLeft from the prefix finds the last line break before it. Text up to and
                ' including that break is dropped, and a leading "..." is kept.
                If regexNewLineAfterPrefixText.IsMatch(strItemToAdd, prefixTextBeginIndex) Then
                    newLineAfterPrefixText = regexNewLineAfterPrefixText.Match(strItemToAdd, prefixTextBeginIndex).Index
                End If
                If (newLineAfterPrefixText > -1) Then
                    If (strItemToAdd.StartsWith("...")) Then
                        strItemToAdd = "..." + strItemToAdd.Substring(newLineAfterPrefixText + regexNewLineAfterPrefixText.Match(strItemToAdd, prefixTextBeginIndex).Length)
                    Else
                        strItemToAdd = strItemToAdd.Substring(newLineAfterPrefixText + regexNewLineAfterPrefixText.Match(strItemToAdd, prefixTextBeginIndex).Length)
                    End If
                End If

                ' An item already in the list is not added again, and the function then returns
                ' False.
                If (Not strItemToAdd Is Nothing AndAlso Not resultList.Contains(strItemToAdd)) Then
                    resultList.Add(strItemToAdd)
                    itemAdded = True
                End If
            End If

            Return (itemAdded)
    
        End Function 

        Public Overridable Sub Validate()
            ' Add custom validation in this function.
        End Sub

        ''' <summary>
        ''' Deletes by the key stored in RecordUniqueId, which DataBind sets only for created
        ''' records.
        ''' </summary>
        Public Overridable Sub Delete()
            If Me.IsNewRecord Then
                Return
            End If

            Dim keyValue As KeyValue = KeyValue.XmlToKey(RecordUniqueId)

            BaseProjectsTable.DeleteRecord(keyValue)
        End Sub

        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.PreRender
            ' PreRender event is raised just before page rendering.
            Try
                DbUtils.StartTransaction()
                ' After a refresh or a save, the record is reloaded and rebound so the page shows
                ' what the database now holds. This is skipped when an error is already on the
                ' page.
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' Re-load the page data
                    Me.LoadData()
                    Me.DataBind()
                End If

            Catch ex As Exception
                ' Errors become a script alert instead of failing the page. The transaction is
                ' ended either way.
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
            DbUtils.EndTransaction()
            End Try
        End Sub

    ''' <summary>
    ''' Restores the values SaveViewState wrote. Blank entries leave the defaults in place. Keeping
    ''' the checksum across postbacks is what lets SaveData detect another user's change.
    ''' </summary>
    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState)
        Dim newRecordText As String = CType(ViewState("IsNewRecord"), String)
        If newRecordText IsNot Nothing AndAlso newRecordText.Trim <> "" Then
            Me.IsNewRecord = Boolean.Parse(newRecordText)
        End If
        Dim myCheckSum As String = CType(ViewState("CheckSum"), String)
        If myCheckSum IsNot Nothing AndAlso myCheckSum.Trim <> "" Then
            CheckSum = myCheckSum
        End If
    End Sub

    Protected Overrides Function SaveViewState() As Object
        ' Stored as text. Boolean.Parse reads "True" or "False" back on the next postback.
        ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
        ViewState("CheckSum") = Me.CheckSum
        Return MyBase.SaveViewState()
    End Function

    Public Overridable Sub ProjectsDialogEditButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
          
      Dim url As String = "../Projects/EditProjectsPage.aspx?Projects={PK}"

      Dim shouldRedirect As Boolean = True
      Dim targetKey As String = Nothing

      Dim stringArg As String = Nothing
      Dim keyArg As String = Nothing
      Dim redirectArg As String = Nothing
      Try
        DbUtils.StartTransaction()

        
        ' The control replaces record tokens such as {PK} first, then the page applies its own.
        url = Me.ModifyRedirectUrl(url, "",false)
        url = Me.Page.ModifyRedirectUrl(url, "",false)
          
        Me.Page.CommitTransaction(sender)
      Catch ex As Exception
        ' On failure the transaction is rolled back, the page is flagged with an error, and no
        ' redirect happens.
        Me.Page.RollBackTransaction(sender)
        shouldRedirect = False
        Me.Page.ErrorOnPage = True

    
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        DbUtils.EndTransaction()
         
      End Try
      If shouldRedirect Then
        Me.Page.ShouldSaveControlsToSession = True
           
        ' Placed after the Try block: Response.Redirect ends the response by throwing
        ' ThreadAbortException, which the Catch would otherwise trap.
        Me.Page.Response.Redirect(url)

      ElseIf Not targetKey Is Nothing AndAlso Not shouldRedirect Then
        Me.Page.ShouldSaveControlsToSession = True
        Me.Page.CloseWindow(True)
      End If
    End Sub

#End Region

#Region "Section 2: Public process methods."
        
#End Region

#Region "Section 3: Public properties."
        
        ' To customize, override this property in ProjectsRecordControl.
        Public Overridable Property IsNewRecord() As Boolean
            Get
                Return Me._IsNewRecord
            End Get
            Set(ByVal value As Boolean)
                Me._IsNewRecord = value
            End Set
        End Property
        Private _IsNewRecord As Boolean = True

        ' To customize, override this property in ProjectsRecordControl.
        Public Overridable Property DataChanged() As Boolean
            Get
                Return Me._DataChanged
            End Get
            Set(ByVal value As Boolean)
                Me._DataChanged = value
            End Set
        End Property
        Private _DataChanged As Boolean = False

        ' To customize, override this property in ProjectsRecordControl.
        Public Overridable Property ResetData() As Boolean
            Get
                Return Me._ResetData
            End Get
            Set(ByVal value As Boolean)
                Me._ResetData = value
            End Set
        End Property
        Private _ResetData As Boolean = False


        Public Property RecordUniqueId() As String
            Get
                ' Kept in view state, so it survives postbacks while DataSource does not.
                Return CType(Me.ViewState("BaseProjectsRecordControl_Rec"), String)
            End Get
            Set(ByVal value As String)
                Me.ViewState("BaseProjectsRecordControl_Rec") = value
            End Set
        End Property

        Public Property DataSource() As ProjectsRecord
            Get
                ' A plain field that is rebuilt on each request by LoadData.
                Return Me._DataSource
            End Get
            Set(ByVal value As ProjectsRecord)
                Me._DataSource = value
            End Set
        End Property
        Private _DataSource As ProjectsRecord
        
        ' To customize, override this property in ProjectsRecordControl.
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
        
        Public ReadOnly Property ProjectName() As System.Web.UI.WebControls.Literal
            Get
                ' Each access searches the control tree again. Nothing is cached, and the markup
                ' IDs must match these names.
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectName"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        Public ReadOnly Property ProjectNameLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectNameLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        Public ReadOnly Property ProjectsDialogEditButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectsDialogEditButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
        Public ReadOnly Property ProjectsTitle() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectsTitle"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        Public ReadOnly Property ProjectURL() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectURL"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        Public ReadOnly Property ProjectURLLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectURLLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property



        
        ''' <summary>
        ''' Errors from GetRecord are swallowed. Only a URL containing "{" needs a record, so a URL
        ''' without tokens passes through even when no record is available.
        ''' </summary>
        Public Overrides Function ModifyRedirectUrl(url As String, arg As String, ByVal bEncrypt As Boolean) As String
          ' Replace the record-associated tokens in the URL
          Dim rec As ProjectsRecord = Nothing
          Try
            rec = Me.GetRecord()
          Catch ex As Exception
          End Try
          If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
          End If
          Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
        End Function

        ''' <summary>
        ''' The bound DataSource is used first, then a reload by RecordUniqueId. With neither
        ''' available, this throws.
        ''' </summary>
        Public Function GetRecord() As ProjectsRecord
            If Not Me.DataSource Is Nothing Then
                Return Me.DataSource
            End If
            If Not Me.RecordUniqueId Is Nothing Then
                Return BaseProjectsTable.GetRecord(Me.RecordUniqueId, True)
            End If
            ' Localization.
            
            Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
        End Function

        Public Shadows ReadOnly Property Page() As BaseApplicationPage
            Get
                ' The cast throws if the control is placed on a page that is not a
                ' BaseApplicationPage.
                Return CType(MyBase.Page, BaseApplicationPage)
            End Get
        End Property
        
#End Region

End Class

End Namespace
