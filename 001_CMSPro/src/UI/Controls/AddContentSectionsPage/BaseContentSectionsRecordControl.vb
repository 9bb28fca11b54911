' Edits one ContentSections record on an add page through a fixed cycle of calls. LoadData picks
' the record: first the id kept in view state, then the "ContentSections" query-string key, and
' otherwise a blank record. DataBind pushes that record into the ContentOwner drop-down, the
' ProjectID literal and the SectionName text box. SaveData reloads the record, rejects it if its
' checksum no longer matches the one captured at bind time, copies the UI values back with
' GetUIData, and saves. Control_PreRender then rebinds inside a transaction when SaveData has set
' the DataChanged or ResetData flags, and SaveViewState/LoadViewState carry IsNewRecord and
' CheckSum across postbacks.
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


#End Region

  
Namespace UI.Controls.AddContentSectionsPage

#Region "Section 1: Do not modify this section."

''' <summary>
''' Base code-behind for the ContentSections record control; the event handlers, data methods and
''' control lookups below all run against the single DataSource record.
''' </summary>
Public Class BaseContentSectionsRecordControl
        Inherits BaseApplicationRecordControl
#End Region

#Region "Section 2: These variables are used in the Functions and Subroutines of this class."

        ''' <summary>
        ''' Starts True and is set False by DataBind once the bound record exists in the database;
        ''' it survives postbacks only through the "IsNewRecord" view state entry.
        ''' </summary>
        Private _IsNewRecord As Boolean = True
        ''' <summary>
        ''' DataChanged and ResetData are not stored in view state, so they start False on every
        ''' request and only SaveData sets them for the current one.
        ''' </summary>
        Private _DataChanged As Boolean = False
        Private _ResetData As Boolean = False
        ''' <summary>
        ''' Holds the record for this request only; nothing persists it, so LoadData must run again
        ''' on each postback before it is used.
        ''' </summary>
        Private _DataSource As CMSPro.Business.ContentSectionsRecord
        ''' <summary>
        ''' Checksum of the record as first bound; it is carried in view state and compared by
        ''' SaveData to detect a save made by someone else in between.
        ''' </summary>
        Private _checkSum As String
        Private _TotalPages As Integer
        Private _PageIndex As Integer
        Private _DisplayLastPage As Boolean

#End Region

#Region "Section 3: Do not modify these subroutines/functions in this section."

        ''' <summary>
        ''' Runs at Init so the Click and SelectedIndexChanged handlers are attached before postback
        ''' events are raised for this control.
        ''' </summary>
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

            Dim collectionContentOwnerRedirectUrl As System.Web.UI.AttributeCollection = ContentOwnerAddRecordLink.Attributes ' Get the attributes of the 'add record' link button.
            ' Appends the drop-down's UniqueID as Target and "fullname" as DFKA to whatever
            ' RedirectUrl the markup gave. If the markup set no RedirectUrl, the result is just
            ' "?Target=...&DFKA=fullname", because VB's & treats Nothing as empty.
            collectionContentOwnerRedirectUrl("RedirectUrl") = collectionContentOwnerRedirectUrl("RedirectUrl") & "?Target=" & ContentOwner.UniqueID & "&DFKA=fullname" ' Set the RedirectUrl attribute based on the parent page of the drop down.
            ' The script opens the popup and returns false, which cancels the image button's own
            ' submit, so the server Click handler runs only when this script does not.
            ContentOwnerAddRecordLink.Attributes("onClick") = "window.open('" & ContentOwnerAddRecordLink.Attributes("RedirectUrl") & "','_blank', 'width=900, height=700, resizable, scrollbars, modal=yes'); return false;" ' Popup the new window.
            AddHandler ContentOwnerAddRecordLink.Click, AddressOf ContentOwnerAddRecordLink_Click

            Dim collectionProjectIDRedirectUrl As System.Web.UI.AttributeCollection = ProjectIDAddRecordLink.Attributes ' Get the attributes of the 'add record' link button.
            ' The same scheme for the project link, passing ProjectName as the display column.
            collectionProjectIDRedirectUrl("RedirectUrl") = collectionProjectIDRedirectUrl("RedirectUrl") & "?Target=" & ProjectID.UniqueID & "&DFKA=ProjectName" ' Set the RedirectUrl attribute based on the parent page of the drop down.
            ProjectIDAddRecordLink.Attributes("onClick") = "window.open('" & ProjectIDAddRecordLink.Attributes("RedirectUrl") & "','_blank', 'width=900, height=700, resizable, scrollbars, modal=yes'); return false;" ' Popup the new window.
            AddHandler ProjectIDAddRecordLink.Click, AddressOf ProjectIDAddRecordLink_Click

            ' The handler below re-selects the posted owner value, even when that value is not
            ' among the listed items.
            AddHandler ContentOwner.SelectedIndexChanged, AddressOf ContentOwner_SelectedIndexChanged

        End Sub

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        End Sub

        Public Overridable Property IsNewRecord() As Boolean
            Get
                Return CType(_IsNewRecord, Boolean)
            End Get
            Set(ByVal value As Boolean)
                _IsNewRecord = value
            End Set
        End Property

        Public Overridable Property DataChanged() As Boolean
            Get
                Return CType(_DataChanged, Boolean)
            End Get
            Set(ByVal value As Boolean)
                _DataChanged = value
            End Set
        End Property

        Public Overridable Property ResetData() As Boolean
            Get
                Return CType(_ResetData, Boolean)
            End Get
            Set(ByVal value As Boolean)
                _ResetData = value
            End Set
        End Property

        ''' <summary>
        ''' Kept directly in ViewState under a control-specific key. It holds the XML key string
        ''' that DataBind gets from GetID.ToXmlString; LoadData prefers it over the query string,
        ''' and Delete parses it back into a KeyValue.
        ''' </summary>
        Public Property RecordUniqueId() As String
            Get
                Return CType(ViewState("BaseContentSectionsRecordControl_Rec"), String)
            End Get
            Set(ByVal value As String)
                ViewState("BaseContentSectionsRecordControl_Rec") = value
            End Set
        End Property

        Public Property DataSource() As CMSPro.Business.ContentSectionsRecord
            Get
                Return _DataSource
            End Get
            Set(ByVal value As CMSPro.Business.ContentSectionsRecord)
                _DataSource = value
            End Set
        End Property

        ''' <summary>
        ''' Overridable, so subclasses may change how the concurrency checksum is stored; DataBind,
        ''' SaveData and the view state methods all go through this property.
        ''' </summary>
        Public Overridable Property CheckSum() As String
            Get
                Return _checkSum
            End Get
            Set(ByVal value As String)
                _checkSum = value
            End Set
        End Property

        Public Property TotalPages() As Integer
            Get
                Return _TotalPages
            End Get
            Set(ByVal value As Integer)
                _TotalPages = value
            End Set
        End Property

        Public Property PageIndex() As Integer
            Get
                Return _PageIndex
            End Get
            Set(ByVal value As Integer)
                _PageIndex = value
            End Set
        End Property

        Public Property DisplayLastPage() As Boolean
            Get
                Return _DisplayLastPage
            End Get
            Set(ByVal value As Boolean)
                _DisplayLastPage = value
            End Set
        End Property

#End Region

#Region "Section 4: You may modify the following subroutines/functions. However, it is recommended to leave the ones as they are."

        ''' <summary>
        ''' Resolution order: a non-blank RecordUniqueId wins, then the query-string where clause,
        ''' and when neither applies a new empty ContentSectionsRecord is used, so DataSource is
        ''' never left Nothing by this method.
        ''' </summary>
        Public Overridable Sub LoadData()
            ' The following code helps populate data in the current DataSource for this control.
            ' It runs the Select query and gets the record that matches the Primary Key column in the URL.
            ' If you are customizing the Select query, you MUST use a LEFT JOIN instead of an INNER JOIN with the other tables.
            ' You may want to verify that the query does not cause more than one record to be retrieved.

            If RecordUniqueId IsNot Nothing AndAlso RecordUniqueId.Trim <> "" Then
                ' The early return means that once a record id is in view state, later changes to
                ' the query string no longer affect which record is loaded.
                DataSource = CMSPro.Business.BaseContentSectionsTable.GetRecord(RecordUniqueId, True)
                Return
            End If

            Dim wc As WhereClause = CreateWhereClause()
            ' CreateWhereClause returns Nothing when the "ContentSections" parameter is missing or
            ' blank, which is the add-new case handled here.
            If wc Is Nothing OrElse wc.RunQuery = False Then
                DataSource = New CMSPro.Business.ContentSectionsRecord()
            Else
                ' Asks for page 0 with a page size of 2, so at most two matches come back; only
                ' the first is used, and an empty result raises the NoRecRetrieved error.
                Dim recList() As CMSPro.Business.ContentSectionsRecord = CMSPro.Business.BaseContentSectionsTable.GetRecords(wc, Nothing, 0, 2)

                If recList.Length = 0 Then
                    Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
                End If

                ' The first record goes through BaseRecord.Copy and is cast back to
                ' ContentSectionsRecord before becoming the DataSource.
                DataSource = CType(BaseRecord.Copy(recList(0), False), CMSPro.Business.ContentSectionsRecord)
            End If

        End Sub

        ''' <summary>
        ''' Must follow LoadData, because it reads DataSource and returns without binding anything
        ''' when DataSource is Nothing.
        ''' </summary>
        Public Overrides Sub DataBind()
            ' The following code helps bind the user interface to the current DataSource.
            ' It is called from the Page DataBind method.
            MyBase.DataBind()

            ' Make sure that the DataSource is initialized.
            If DataSource Is Nothing Then
                Return
            End If
        
            ' The checksum is captured only while CheckSum is blank. Later rebinds on the same
            ' page keep the first value, so SaveData compares against what the user originally
            ' saw.
            If DataSource.GetCheckSumValue IsNot Nothing Then
                If CheckSum Is Nothing OrElse CheckSum.Trim = "" Then
                    CheckSum = DataSource.GetCheckSumValue.Value
                End If
            End If
        
            ' For the ContentOwner control on the ContentSectionsPageControl page
            ' Setup the data binding for the control.
            If DataSource.ContentOwnerSpecified Then
                PopulateContentOwnerDropDownList(DataSource.ContentOwner.ToString, 100)
            ElseIf Not DataSource.IsCreated Then
                PopulateContentOwnerDropDownList(CMSPro.Business.BaseContentSectionsTable.ContentOwner.DefaultValue, 100)
            Else
                PopulateContentOwnerDropDownList(Nothing, 100)
            End If

            ' ProjectID always shows the session's DefaultProjectID, whatever the record holds,
            ' and GetUIData parses this text back into the record on save.
            ProjectID.Text = CStr(HttpContext.Current.Session("DefaultProjectID"))

            ' A stored name is shown through the record's column formatting; otherwise the column
            ' default is formatted the same way.
            If DataSource.SectionNameSpecified Then
                Dim formattedValue As String = DataSource.Format(CMSPro.Business.BaseContentSectionsTable.SectionName)
                SectionName.Text = formattedValue
            Else
                SectionName.Text = CMSPro.Business.BaseContentSectionsTable.SectionName.Format(CMSPro.Business.BaseContentSectionsTable.SectionName.DefaultValue)
            End If

            ' setting the IsNewRecord property
            IsNewRecord = Not DataSource.IsCreated

        
            ' Only a record that already exists gets a RecordUniqueId, so a new record keeps going
            ' through the query-string path in LoadData.
            If DataSource.IsCreated Then
                IsNewRecord = False

            
                ' setting the RecordUniqueId property
                RecordUniqueId = DataSource.GetID.ToXmlString()
          
            End If

        End Sub

        ''' <summary>
        ''' Order matters. LoadData refreshes DataSource and its checksum, the checksum test runs
        ''' next, then Validate, then GetUIData overwrites fields, and Save runs only when a value
        ''' actually changed.
        ''' </summary>
        Public Overridable Sub SaveData()
            ' This method copies the data from the UI controls to the current DataSource and
            ' then saves it / deletes it to / from the database.  

            ' If you are customizing the Select, Insert, Update, or Delete queries you MUST not
            ' call the LoadData() method and DataBind() methods in this method below. If you do this you will cause the Select query to
            ' run again to get the previous database values of the record since loadData() calls the Select query
            ' and databind() re-populates the values on the screen.
            Me.LoadData()

            If DataSource.GetCheckSumValue IsNot Nothing Then
                ' The test is skipped when CheckSum is Nothing. Example: CheckSum "A" was captured
                ' at bind, another user then saves and the record's checksum becomes "B", so this
                ' throws RecChangedByOtherUser and nothing is saved.
                If CheckSum IsNot Nothing AndAlso CheckSum <> CType(DataSource.GetCheckSumValue.Value, String) Then
                    Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
                End If
            End If

            Me.Validate()

            ' Set the values in the record with data from UI controls
            Me.GetUIData()

            If DataSource.IsAnyValueChanged Then
                DataSource.Save()
            End If

            'To update the page in the UI.
            DataChanged = True
            ' Both flags make Control_PreRender reload and rebind. Clearing CheckSum just below
            ' lets that rebind capture the checksum of the record as saved, so the next save
            ' compares against the new value.
            ResetData = True

            ' Leave this line as is. If changed, it may cause problems.
            CheckSum = ""

        End Sub

        ''' <summary>
        ''' Copies the three bound controls into DataSource through the record's Parse method;
        ''' SaveData calls it after LoadData, so DataSource is already set.
        ''' </summary>
        Public Overridable Sub GetUIData()
            ' The following code extracts the data from various UI controls
            ' setting it in the DataSource.

            Dim tableHasRecordNameColumn As Boolean = False

            Dim tableColumn As BaseColumn

            For Each tableColumn In CMSPro.Business.BaseContentSectionsRecord.TableUtils.TableDefinition.Columns

                ' If any column of the table definition has the ColumnTypes value cast from 19,
                ' DataSource is replaced below by a new empty record before parsing, so the parsed
                ' values go onto a fresh record rather than the loaded one.
                If tableColumn.ColumnType = CType(19, BaseColumn.ColumnTypes) Then
                    tableHasRecordNameColumn = True
                End If

            Next

            If tableHasRecordNameColumn Then
                DataSource = New CMSPro.Business.ContentSectionsRecord()
            End If

            ' For the ContentOwner control on the ContentSectionsPageControl page
            DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.ContentOwner), CMSPro.Business.BaseContentSectionsTable.ContentOwner)

        
            ' The literal's text is HTML-decoded before it is parsed into the ProjectID column.
            Me.DataSource.Parse(HttpUtility.HtmlDecode(Me.ProjectID.Text), CMSPro.Business.BaseContentSectionsTable.ProjectID)
        

            Me.DataSource.Parse(Me.SectionName.Text, CMSPro.Business.BaseContentSectionsTable.SectionName)
        
        End Sub

        ''' <summary>
        ''' Clears InnerFilter on the shared ContentSectionsTable instance first, so a filter left
        ''' by earlier code does not narrow this lookup.
        ''' </summary>
        Public Overridable Function CreateWhereClause() As WhereClause
            CMSPro.Business.ContentSectionsTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()
            ' CreateWhereClause() composes the WHERE clause from the record selected in the URL.

            Dim qs As String 
            
            ' Foreign Key related where clause.

                qs = Page.Request.QueryString("ContentSections")
                If qs Is Nothing OrElse qs.Trim = "" Then
                    Return Nothing 
                Else 
                    ' The raw parameter is also stored in Session("SelectedID") before it is
                    ' interpreted.
                    HttpContext.Current.Session("SelectedID") = qs
                    ' An XML key string has its ContentSectionID column extracted; any other value
                    ' is compared as given, so "?ContentSections=12" yields ContentSectionID =
                    ' "12".
                    If qs <> "" AndAlso BaseClasses.Data.KeyValue.IsXmlKey(qs) Then
                        Dim selectedID As BaseClasses.Data.KeyValue = BaseClasses.Data.KeyValue.XmlToKey(qs)
                        wc.iAND(CMSPro.Business.BaseContentSectionsTable.ContentSectionID, BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, selectedID.GetColumnValue(CMSPro.Business.BaseContentSectionsTable.ContentSectionID).ToString)
                    Else
                        wc.iAND(CMSPro.Business.BaseContentSectionsTable.ContentSectionID, BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, qs)
                    End If
                    Return wc
                End If
            
        End Function

        ''' <summary>
        ''' The search overload resets InnerFilter and returns a where clause with no conditions, so
        ''' a search through it does not narrow the results.
        ''' </summary>
        Public Overridable Function CreateWhereClause(searchText As [String], fromSearchControl As [String], AutoTypeAheadSearch As [String], AutoTypeAheadWordSeparators As [String]) As WhereClause
            CMSPro.Business.ContentSectionsTable.Instance.InnerFilter = Nothing
            Dim wc As New WhereClause()

            Dim ConfiguredSearchPrefix As String = CStr(HttpContext.Current.Session("AppRelatvieVirtualPath"))

            Return wc
        End Function

        ''' <summary>
        ''' Shortens one type-ahead result to about columnLength characters around the typed prefix
        ''' and adds it to resultList if it is not already there. It returns True only when an item
        ''' was added. In modes other than "wordsstartingwithsearchstring" and "anywhereinstring",
        ''' only results beginning with the prefix qualify.
        ''' </summary>
        Public Overridable Function FormatSuggestions(prefixText As String, resultItem As String, columnLength As Integer, AutoTypeAheadDisplayFoundText As [String], autoTypeAheadSearch As [String], AutoTypeAheadWordSeparators As [String], resultList As ArrayList) As Boolean
            ' A case-insensitive position of the prefix: 0 means the result starts with it, and -1
            ' means it is absent.
            Dim index As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
            Dim isAdded As Boolean
            Dim isFound As Boolean
            Dim itemToAdd As String = ""
            isFound = False
            isAdded = False

            ' In words-starting mode, a prefix that is not at position 0 counts only where it
            ' follows a separator taken from AutoTypeAheadWordSeparators, which is inserted into
            ' the pattern as a regex fragment rather than escaped.
            If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And Not (index = 0) Then
                Dim regex1 As New Regex(AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                If regex1.IsMatch(resultItem) Then
                    index = regex1.Match(resultItem).Index
                    isFound = True
                End If
                If resultItem(index).ToString() <> " " Then
                    ' The "\S*" widening moves index back to the first non-space character before
                    ' the separator, so the snippet begins at a whole token.
                    Dim regex2 As New Regex("\S*" & AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                    If regex2.IsMatch(resultItem) Then
                        index = regex2.Match(resultItem).Index
                        isFound = True
                    End If
                End If
            End If

            If index = 0 Or isFound Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
                ' Example with "Annual Budget Report" (20 chars), prefix "bud", columnLength 10
                ' and anywhere mode. regex3 finds index 7; 20 - 7 = 13 > 10, so the result is
                ' "..." + Substring(7, 4) + "...", which gives "...Budg...".
                If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
                    Dim regex3 As New Regex("\S*" & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
                    If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso regex3.IsMatch(resultItem) Then
                        index = regex3.Match(resultItem).Index
                        isFound = True
                    End If
                    ' The 3 or 6 characters taken off columnLength make room for one or two "..."
                    ' markers, so truncated items come out exactly columnLength long.
                    If Len(resultItem) - index <= columnLength Then
                        If index = 0 Then
                            itemToAdd = resultItem
                        Else
                            itemToAdd = "..." & resultItem.Substring(index, Len(resultItem) - index)
                        End If
                    ElseIf index = 0 Then
                        itemToAdd = resultItem.Substring(index, columnLength - 3) & "..."
                    Else
                        itemToAdd = "..." & resultItem.Substring(index, columnLength - 6) & "..."
                    End If
                ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
                    ' CInt rounds halves to even, so columnLength 15 gives a middleLength of 8,
                    ' while 10 gives 5.
                    Dim middleLength As Integer = CInt(columnLength / 2)
                    If Len(resultItem) <= columnLength Then
                        itemToAdd = resultItem
                    ElseIf index + Len(prefixText) = columnLength Then
                        itemToAdd = resultItem.Substring(0, columnLength) & "..."
                    ElseIf Len(resultItem) - index < middleLength Then
                        itemToAdd = "..." & resultItem.Substring(Len(resultItem) - columnLength)
                    ElseIf index <= middleLength Then
                        itemToAdd = resultItem.Substring(0, columnLength) & "..."
                    Else
                        ' Example: a 30-character result with the prefix at 15 and columnLength
                        ' 10. The window starts at 15 - 5 = 10, giving "..." + Substring(10, 10) +
                        ' "...".
                        itemToAdd = "..." & resultItem.Substring(index - middleLength, columnLength) & "..."
                    End If
                ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
                    Dim whiteSpaceRegex As New Regex("\s", RegexOptions.IgnoreCase)
                    ' Moves index to the first whitespace after the matched prefix, or to the end,
                    ' so the snippet ends on a word boundary. Example: "Quarterly Budget Review",
                    ' "bud", columnLength 12 gives index 16, and the result is "..." +
                    ' Substring(10, 6) + "...", which is "...Budget...".
                    If whiteSpaceRegex.IsMatch(resultItem, index + Len(prefixText)) Then
                        index = whiteSpaceRegex.Match(resultItem, index + Len(prefixText)).Index
                    Else
                        index = resultItem.Length
                    End If
                    If index > Len(resultItem) Then
                        index = Len(resultItem)
                    End If
                    If index <= columnLength Then
                        If index = Len(resultItem) Then
                            itemToAdd = resultItem.Substring(0, index)
                        Else
                            itemToAdd = resultItem.Substring(0, index) & "..."
                        End If
                    ElseIf index = Len(resultItem) Then
                        itemToAdd = "..." & resultItem.Substring(index - (columnLength - 3), columnLength - 3)
                    Else
                        itemToAdd = "..." & resultItem.Substring(index - (columnLength - 6), columnLength - 6) & "..."
                    End If
                End If

                ' From here the snippet is cut at the nearest line break after the prefix and the
                ' nearest one before it, so a multi-line value shows only the line holding the
                ' match, with any "..." markers kept.
                Dim prefixIndex As Integer = itemToAdd.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)
                Dim newLineRegex As New Regex("(" & vbCrLf & "|" & vbLf & ")", RegexOptions.IgnoreCase)
                Dim newLineIndexAfter As Integer = -1
                If newLineRegex.IsMatch(itemToAdd, prefixIndex) Then
                    newLineIndexAfter = newLineRegex.Match(itemToAdd, prefixIndex).Index
                End If
                If newLineIndexAfter > -1 Then
                    If itemToAdd.EndsWith("...") Then
                        itemToAdd = itemToAdd.Substring(0, newLineIndexAfter) & "..."
                    Else
                        itemToAdd = itemToAdd.Substring(0, newLineIndexAfter)
                    End If
                End If

                Dim newLineRegexReverse As New Regex("(" & vbCrLf & "|" & vbLf & ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
                Dim newLineIndexBefore As Integer = -1
                If newLineRegexReverse.IsMatch(itemToAdd, prefixIndex) Then
                    newLineIndexBefore = newLineRegexReverse.Match(itemToAdd, prefixIndex).Index
                End If
                If newLineIndexBefore > -1 Then
                    If itemToAdd.StartsWith("...") Then
                        ' The match length is added so that both the two-character CRLF and a lone
                        ' LF are removed from the start.
                        itemToAdd = "..." & itemToAdd.Substring(newLineIndexBefore + newLineRegexReverse.Match(itemToAdd, prefixIndex).Length)
                    Else
                        itemToAdd = itemToAdd.Substring(newLineIndexBefore + newLineRegexReverse.Match(itemToAdd, prefixIndex).Length)
                    End If
                End If

                ' Duplicates are dropped by exact string comparison, so two results that truncate
                ' to the same text appear once.
                If itemToAdd IsNot Nothing AndAlso Not resultList.Contains(itemToAdd) Then
                    resultList.Add(itemToAdd)
                    isAdded = True
                End If
            End If

            Return isAdded
        End Function

        ''' <summary>
        ''' Hook called by SaveData after the concurrency check and before GetUIData; an exception
        ''' thrown here stops the save.
        ''' </summary>
        Public Overridable Sub Validate()
            ' Write your own validation logic here.
        End Sub

        ''' <summary>
        ''' A record that was never saved has nothing to delete; otherwise the key comes from the
        ''' XML string that DataBind stored in RecordUniqueId.
        ''' </summary>
        Public Overridable Sub Delete()

            If IsNewRecord Then
                Return
            End If

            Dim key As KeyValue = KeyValue.XmlToKey(RecordUniqueId)

            CMSPro.Business.BaseContentSectionsTable.DeleteRecord(key)

        End Sub

        ''' <summary>
        ''' Rebinds only when there is no error on the page and the page reports a refresh, or
        ''' SaveData set DataChanged or ResetData.
        ''' </summary>
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            ' This event occurs just before the control is rendered. You can write
            ' code here which needs to be executed just before rendering the control.
            Try
                ' The transaction starts before the early-return test, and the Finally block ends
                ' it on every path, including that return.
                DbUtils.StartTransaction()
                If Page.ErrorOnPage OrElse (Not Page.IsPageRefresh AndAlso Not DataChanged AndAlso Not ResetData) Then
                    Return
                End If

                LoadData()
                DataBind()

            Catch ex As Exception
                ' Load or bind failures are shown to the user as a script alert rather than
                ' propagating and failing the page.
                MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction()
            End Try

        End Sub

        ''' <summary>
        ''' Only non-blank stored values are restored, so a CheckSum saved as "" after SaveData
        ''' comes back as Nothing, and the next DataBind captures a fresh one.
        ''' </summary>
        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)

            Dim isNewRecordValue As String = CType(ViewState("IsNewRecord"), String)
            If isNewRecordValue IsNot Nothing AndAlso isNewRecordValue.Trim <> "" Then
                IsNewRecord = Boolean.Parse(isNewRecordValue)
            End If

            Dim checkSumValue As String = CType(ViewState("CheckSum"), String)
            If checkSumValue IsNot Nothing AndAlso checkSumValue.Trim <> "" Then
                CheckSum = checkSumValue
            End If

        End Sub

        ''' <summary>
        ''' Writes into ViewState before the base call so that these entries are part of the state
        ''' the base serializes.
        ''' </summary>
        Protected Overrides Function SaveViewState() As Object

            ViewState("IsNewRecord") = IsNewRecord.ToString
            ViewState("CheckSum") = CheckSum

            Return MyBase.SaveViewState
        End Function

#End Region


#Region "Methods to populate the user interface"

        ' The following methods are used to populate the foreign key drop down lists and other lists on the page.

        Public Overridable Function CreateWhereClause_ContentOwnerDropDownList() As WhereClause
            ' Create a where clause for the filter ContentOwnerDropDownList of the ContentOwner table.
            ' This function is called by the PopulateContentOwnerDropDownList function

            Dim wc As WhereClause = New WhereClause()
      
            ' Add additional where clauses to filter items for the dropdown's list of values.
            ' Example: wc.iAND("{column name}", BaseFilter.ComparisonOperator.EqualsTo, "{value}")

            Return wc
        End Function

        ''' <summary>
        ''' Fills the owner list from Users ordered by fullname, up to maxItems. A user without a
        ''' UserId0 gets a Nothing text and value.
        ''' </summary>
        Protected Overridable Sub PopulateContentOwnerDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)
            ' Setup the WHERE clause and perform other checks to show only selected items in the drop down etc.

            Dim wc As WhereClause = CreateWhereClause_ContentOwnerDropDownList()
            Dim orderBy As OrderBy = New OrderBy(False, True)
            orderBy.Add(CMSPro.Business.BaseUsersTable.fullname, OrderByItem.OrderDir.Asc)

            ' Remove all the existing items in the drop down and repopulate it.
            ContentOwner.Items.Clear()

            Dim itemValues As CMSPro.Business.UsersRecord() = CMSPro.Business.BaseUsersTable.GetRecords(wc, orderBy, 0, maxItems)
            Dim itemValue As CMSPro.Business.UsersRecord

            For Each itemValue In itemValues

                Dim fkValue As String = Nothing
                Dim fkDisplayText As String = Nothing

                ' If foreign key is not null then get the Foreign Key Display Value.
                If itemValue.UserId0Specified Then
                    fkValue = itemValue.UserId0.ToString()

                    fkDisplayText = itemValue.Format(CMSPro.Business.BaseUsersTable.fullname)
                End If
                Dim item As New ListItem(fkDisplayText, fkValue)
                ContentOwner.Items.Add(item) 

            Next

            ' A selectedValue that matches neither raw nor formatted is inserted at the top and
            ' selected. Example: owner "42" outside the first 100 users becomes an item with text
            ' Format("42") and value "42".
            If selectedValue Is Nothing OrElse selectedValue.Trim = "" OrElse MiscUtils.SetSelectedValue(ContentOwner, selectedValue) Then
                ' The specified value is already selected or none is given.
            Else
                If MiscUtils.SetSelectedValue(ContentOwner, CMSPro.Business.BaseContentSectionsTable.ContentOwner.Format(selectedValue)) Then
                Else
                    Dim selItemText As String = CMSPro.Business.BaseContentSectionsTable.ContentOwner.Format(selectedValue)
                    Dim selItem As New ListItem(selItemText, selectedValue)
                    selItem.Selected = True
                    ContentOwner.Items.Insert(0, selItem)
                End If
            End If

            ' Inserted last, so "Please Select" sits above any item added for an unlisted selected
            ' value.
            ContentOwner.Items.Insert(0, new ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--")) 

        End Sub

        ''' <summary>
        ''' Server-side path for the add-user link. Tokens in the URL are replaced first by this
        ''' control's ModifyRedirectUrl and then by the page's, inside a transaction.
        ''' </summary>
        Public Overridable Sub ContentOwnerAddRecordLink_Click(sender As Object, args As ImageClickEventArgs) 
            
            ' Modify the Redirect URL by replacing all the tokens with the appropriate values.
            ' The ModifyRedirectURL function is in the code-behind class of this web user control.
            Dim url As String = "../users/AddUsersPage.aspx"
            Dim outArgs As String 
            Dim navigateUrl As String 
            Dim confirmMsg As String 
            Dim shouldRedirect As Boolean = True
            Dim target As String = Nothing

                Try
                    DbUtils.StartTransaction()
                    url = ModifyRedirectUrl(url, "",False )
                    url = Page.ModifyRedirectUrl(url, "",False)
                    Page.CommitTransaction(sender)
                Catch ex As Exception 
                    ' On failure the redirect is cancelled, the page is flagged with ErrorOnPage
                    ' (which makes PreRender skip rebinding), and the error is shown as an alert.
                    Page.RollBackTransaction(sender)
                    shouldRedirect = False
                    Page.ErrorOnPage = True

                    MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
                Finally
                    DbUtils.EndTransaction()
                End Try ' for the transaction.

            If shouldRedirect Then
                ' The redirect comes after the Try block, so the response ending it causes does
                ' not reach the Catch or roll back the committed transaction.
                Page.ShouldSaveControlsToSession = True
                Page.Response.Redirect(url)
            ElseIf target IsNot Nothing Then
                Page.ShouldSaveControlsToSession = True
                Page.CloseWindow(True)
            End If

        End Sub

        ''' <summary>
        ''' Same flow as the content owner link, but it targets the add-projects page.
        ''' </summary>
        Public Overridable Sub ProjectIDAddRecordLink_Click(sender As Object, args As ImageClickEventArgs) 
            
            ' Modify the Redirect URL by replacing all the tokens with the appropriate values.
            ' The ModifyRedirectURL function is in the code-behind class of this web user control.
            Dim url As String = "../Projects/AddProjectsPage.aspx"
            Dim outArgs As String 
            Dim navigateUrl As String 
            Dim confirmMsg As String 
            Dim shouldRedirect As Boolean = True
            Dim target As String = Nothing

                Try
                    DbUtils.StartTransaction()
                    url = ModifyRedirectUrl(url, "",False )
                    url = Page.ModifyRedirectUrl(url, "",False)
                    Page.CommitTransaction(sender)
                Catch ex As Exception 
                    Page.RollBackTransaction(sender)
                    shouldRedirect = False
                    Page.ErrorOnPage = True

                    MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
                Finally
                    DbUtils.EndTransaction()
                End Try ' for the transaction.

            If shouldRedirect Then
                Page.ShouldSaveControlsToSession = True
                Page.Response.Redirect(url)
            ElseIf target IsNot Nothing Then
                Page.ShouldSaveControlsToSession = True
                Page.CloseWindow(True)
            End If

        End Sub

#End Region

#Region "Handle events raised by various UI controls of the associated .aspx page and other events"

        ' The following methods handles the events raised by the user interface controls.

        Protected Overridable Sub ContentOwner_SelectedIndexChanged(Sender As Object, args As EventArgs)
            ' Handles the SelectedIndexChanged event of the ContentOwner control.
            
            Dim tvalue As String = MiscUtils.GetValueSelectedPageRequest(ContentOwner)
            ' Mirrors the selection fallback in PopulateContentOwnerDropDownList: the raw value
            ' first, then the formatted value, and otherwise a selected item inserted at the top.
            If tvalue IsNot Nothing AndAlso tvalue.Trim <> "" Then 
                If MiscUtils.SetSelectedValue(ContentOwner, tvalue) Then
                Else
                    If MiscUtils.SetSelectedValue(ContentOwner, CMSPro.Business.BaseContentSectionsTable.ContentOwner.Format(tvalue)) Then
                    Else
                        Dim selItemText As String = CMSPro.Business.BaseContentSectionsTable.ContentOwner.Format(tvalue)
                        Dim selItem As New ListItem(selItemText, tvalue)
                        selItem.Selected = True
                        ContentOwner.Items.Insert(0, selItem)
                    End If
                End If
            End If
        
        End Sub

#End Region

#Region "Helper Properties"


        ''' <summary>
        ''' Each read searches the control tree again, and CType on Nothing returns Nothing when no
        ''' control with that ID exists.
        ''' </summary>
        Public ReadOnly Property ContentOwner() As System.Web.UI.WebControls.DropDownList
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwner"), System.Web.UI.WebControls.DropDownList)
            End Get
        End Property

        Public ReadOnly Property ContentOwnerAddRecordLink() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwnerAddRecordLink"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property

        Public ReadOnly Property ContentOwnerLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwnerLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        Public ReadOnly Property ContentSectionsTitle() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsTitle"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        ''' <summary>
        ''' A Literal, not an input, so the user cannot edit ProjectID; its text is set by DataBind
        ''' from the session.
        ''' </summary>
        Public ReadOnly Property ProjectID() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectID"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        Public ReadOnly Property ProjectIDAddRecordLink() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDAddRecordLink"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property

        Public ReadOnly Property ProjectIDLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        Public ReadOnly Property SectionName() As System.Web.UI.WebControls.TextBox
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "SectionName"), System.Web.UI.WebControls.TextBox)
            End Get
        End Property

        Public ReadOnly Property SectionNameLabel() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "SectionNameLabel"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        ''' <summary>
        ''' Replaces record tokens with values from the current record. Only URLs containing "{"
        ''' require one, and a missing record raises RecDataSrcNotInitialized.
        ''' </summary>
        Public Overrides Function ModifyRedirectUrl(url As String, arg As String,bEncrypt As Boolean) As String
            ' Replace the record-specific tokens in the QueryString parameters.
            Dim rec As CMSPro.Business.ContentSectionsRecord = Nothing

            Try
                rec = GetRecord()
            Catch ex As Exception
                ' No current record.
            End Try

            If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
            End If

            Return ModifyRedirectUrl(url, arg,rec ,bEncrypt)

        End Function

        ''' <summary>
        ''' Never returns Nothing: without a DataSource it gives a new blank record, so token
        ''' replacement then uses empty values.
        ''' </summary>
        Public Function GetRecord() As CMSPro.Business.ContentSectionsRecord
            If Me.DataSource IsNot Nothing Then
                Return Me.DataSource
            End If

            Return New CMSPro.Business.ContentSectionsRecord()

        End Function

        ''' <summary>
        ''' Hides the base Page with a BaseApplicationPage cast, so hosting this control on any
        ''' other page type makes every access throw InvalidCastException.
        ''' </summary>
        Public Shadows ReadOnly Property Page() As BaseApplicationPage
            Get
                Return CType(MyBase.Page, BaseApplicationPage)
            End Get
        End Property


#End Region

    End Class

End Namespace
