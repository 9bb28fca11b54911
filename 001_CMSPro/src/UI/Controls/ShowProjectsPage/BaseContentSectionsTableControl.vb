' Shows the content sections of the project that a ProjectsRecordControl on the same page
' displays, as a repeater table with paging, column sorting, unsaved new rows and deferred
' deletes. Control_Init wires the pager and sort links and restores sort, page size and page index
' from session. The click handlers only change that state and set DataChanged. PreRender then runs
' LoadData and DataBind inside a DbUtils transaction when the page is refreshed or DataChanged or
' ResetData is set. LoadData builds the parent filter, counts the rows, clamps PageIndex, fetches
' one page and prepends new records. Sort, paging and DeletedRecordIds survive postbacks through
' ViewState and session, and SaveData applies the queued deletes.
Option Strict Off
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports CMSPro.Business

Namespace UI.Controls.ShowProjectsPage

#Region "Section 1: Do not modify this section."

''' <summary>
''' Table control for ContentSectionsRecord rows. Paging, sort and deletion state live in private
''' fields. The child controls are found again by id on every access rather than cached.
''' </summary>
Public Class BaseContentSectionsTableControl
        Inherits BaseApplicationTableControl

        ''' <summary>
        ''' Session values are read here and then removed by ClearControlsFromSession, so they apply
        ''' to one load only. On a postback that carries view state, LoadViewState runs after Init
        ''' and replaces these values with the ones saved in ViewState.
        ''' </summary>
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
                ' Setup the filter and search events.
                
                AddHandler Me.ContentSectionsPagination.FirstPage.Click, AddressOf ContentSectionsPagination_FirstPage_Click
                AddHandler Me.ContentSectionsPagination.LastPage.Click, AddressOf ContentSectionsPagination_LastPage_Click
                AddHandler Me.ContentSectionsPagination.NextPage.Click, AddressOf ContentSectionsPagination_NextPage_Click
                AddHandler Me.ContentSectionsPagination.PageSizeButton.Click, AddressOf ContentSectionsPagination_PageSizeButton_Click
                AddHandler Me.ContentSectionsPagination.PreviousPage.Click, AddressOf ContentSectionsPagination_PreviousPage_Click
        
                AddHandler Me.ContentOwnerLabel1.Click, AddressOf ContentOwnerLabel1_Click
                AddHandler Me.SectionNameLabel1.Click, AddressOf SectionNameLabel1_Click
                

                ' Setup default sorting
                If Me.InSession(Me, "Order_By") Then
                    ' The XML was written by SaveControlsToSession from
                    ' CurrentSortOrder.ToXmlString.
                    Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(Me.GetFromSession(Me, "Order_By", Nothing))
                Else
                    ' Without a stored order, a fresh OrderBy is created so the sort click
                    ' handlers always have an object to call Find, Reset and Add on.
                    Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(True, True)

                End If

                ' Setup default pagination settings.
                
                Me.PageSize = CInt(Me.GetFromSession(Me, "Page_Size", "10"))
                ' The defaults are strings passed through CInt, so a first visit with nothing in
                ' session shows page index 0 with 10 rows per page.
                Me.PageIndex = CInt(Me.GetFromSession(Me, "Page_Index", "0"))
                ' Removing the keys right after reading them keeps a later visit from reusing
                ' stale paging and sort values.
                Me.ClearControlsFromSession()
        End Sub

        ''' <summary>
        ''' Runs on every load and stores the page's application-relative path under a session key.
        ''' The four-argument CreateWhereClause reads that same key back.
        ''' </summary>
        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
                
        SaveControlsToSession_Ajax()

        End Sub
#Region "Helper Properties"
        
        ''' <summary>
        ''' No validation happens here. A value of 0 or less makes the TotalRecords setter leave
        ''' TotalPages unchanged.
        ''' </summary>
        Public Property PageSize() As Integer
            Get
                Return Me._PageSize
            End Get
            Set(ByVal value As Integer)
                Me._PageSize = value
            End Set
        End Property
        Private _PageSize As Integer
        
        Public Property PageIndex() As Integer
            Get
                Return Me._PageIndex
            End Get
            Set(ByVal value As Integer)
                Me._PageIndex = value
            End Set
        End Property
        Private _PageIndex As Integer
        
        ''' <summary>
        ''' Setting this also derives TotalPages with floating division and Math.Ceiling. For
        ''' example, 23 records at PageSize 10 gives Ceiling(2.3) = 3 pages, and 0 records gives 0
        ''' pages. TotalPages is only updated while PageSize is positive.
        ''' </summary>
        Public Property TotalRecords() As Integer
            Get
                Return Me._TotalRecords
            End Get
            Set(ByVal value As Integer)
                If Me.PageSize > 0 Then
                    Me.TotalPages = CInt(Math.Ceiling(value / Me.PageSize))
                End If
                Me._TotalRecords = value
            End Set
        End Property
        Private _TotalRecords As Integer
        
        Public Property TotalPages() As Integer
            Get
                Return Me._TotalPages
            End Get
            Set(ByVal value As Integer)
                Me._TotalPages = value
            End Set
        End Property
        Private _TotalPages As Integer
        
        ''' <summary>
        ''' Set by the LastPage button. LoadData honours it by setting PageIndex to TotalPages - 1
        ''' once the record count is known.
        ''' </summary>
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
        ''' Set by the pager and sort handlers and by SaveData. Control_PreRender reloads and
        ''' rebinds when it is True.
        ''' </summary>
        Public Property DataChanged() As Boolean
            Get
                Return Me._DataChanged
            End Get
            Set(ByVal value As Boolean)
                Me._DataChanged = value
            End Set
        End Property
        Private _DataChanged As Boolean = False
        
        ''' <summary>
        ''' Makes Control_PreRender reload. It also makes AddNewRecords skip collecting unsaved new
        ''' rows from the repeater, so they are dropped after a save or an immediate delete.
        ''' </summary>
        Public Property ResetData() As Boolean
            Get
                Return Me._ResetData
            End Get
            Set(ByVal value As Boolean)
                Me._ResetData = value
            End Set
        End Property
        Private _ResetData As Boolean = False
        
        ''' <summary>
        ''' The number of blank records to prepend on the next load. When it is positive, LoadData
        ''' rebuilds the existing rows from the posted UI instead of querying a page. AddNewRecords
        ''' resets it to 0.
        ''' </summary>
        Public Property AddNewRecord() As Integer
            Get
                Return Me._AddNewRecord
            End Get
            Set(ByVal value As Integer)
                Me._AddNewRecord = value
            End Set
        End Property
        Private _AddNewRecord As Integer = 0
        
        ''' <summary>
        ''' The same object is returned by CreateOrderBy, so the sort handlers' changes to it take
        ''' effect in the next query directly.
        ''' </summary>
        Public Property CurrentSortOrder() As BaseClasses.Data.OrderBy
            Get
                Return Me._CurrentSortOrder
            End Get
            Set(ByVal value As BaseClasses.Data.OrderBy)
                Me._CurrentSortOrder = value
            End Set
        End Property
        Private _CurrentSortOrder As BaseClasses.Data.OrderBy = Nothing
        
        ''' <summary>
        ''' DataBind pairs this array with repeater items by position, so element i must be the
        ''' record for item i.
        ''' </summary>
        Public Property DataSource() As CMSPro.Business.ContentSectionsRecord()
            Get
                Return Me._DataSource
            End Get
            Set(ByVal value() As CMSPro.Business.ContentSectionsRecord)
                Me._DataSource = value
            End Set
        End Property
        Private _DataSource() As CMSPro.Business.ContentSectionsRecord = Nothing
#End Region

#Region "Helper Functions"
        
        ''' <summary>
        ''' Pipeline: where clause, sort, record count, page index clamp, then the fetch, followed
        ''' by AddNewRecords. Each branch leaves DataSource as a non-Nothing array before
        ''' AddNewRecords runs, because that method copies it into an ArrayList.
        ''' </summary>
        Public Overridable Sub LoadData()
            ' Read data from database. Returns an array of records that can be assigned
            ' to the DataSource table control property.
            Try

                Dim wc As BaseClasses.Data.WhereClause = Me.CreateWhereClause()
                
                ' RunQuery is False when the parent project has no ProjectID. The table is then
                ' given an empty array without counting or querying.
                If wc IsNot Nothing AndAlso Not wc.RunQuery Then
                    ' Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    ' An empty ArrayList converted to a typed array gives a zero-length
                    ' ContentSectionsRecord array rather than Nothing, so DataBind still runs and
                    ' binds an empty repeater.
                    Me.DataSource = DirectCast(alist.ToArray(GetType(CMSPro.Business.ContentSectionsRecord)), CMSPro.Business.ContentSectionsRecord())
                    ' Add records to the list if needed.
                    Me.AddNewRecords()
                    ' Returns before the count, so TotalRecords and TotalPages are not recomputed
                    ' on this path.
                    Return
                
                End If

                ' Call OrderBy to determine the order by clause
                Dim orderBy As BaseClasses.Data.OrderBy = CreateOrderBy()

                ' Get the pagesize from the pagesize control.
                Me.GetPageSize()

                ' Get the total number of records to be returned from the DB
                
                Me.TotalRecords = CMSPro.Business.BaseContentSectionsTable.GetRecordCount(wc)

                ' Make sure the PageIndex or DisplayLastPage property is valid
                If Me.TotalPages <= 0 OrElse Me.PageIndex < 0 Then
                    ' A negative index, or a result with no pages, falls back to the first page.
                    Me.PageIndex = 0
                ElseIf Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages Then
                    ' Example: TotalPages 3 with PageIndex 5 (for instance after repeated Next
                    ' clicks) or with DisplayLastPage set gives PageIndex 2.
                    Me.PageIndex = Me.TotalPages - 1
                End If
                ' Get the records from the DB
                If Me.TotalRecords <= 0 Then
                    ' No records matching query. Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    ' No matching rows gives an empty array, so the repeater renders no items.
                    Me.DataSource = DirectCast(alist.ToArray(GetType(CMSPro.Business.ContentSectionsRecord)), CMSPro.Business.ContentSectionsRecord())
                    
                ElseIf Me.AddNewRecord > 0 Then
                    ' Load data for records preserving the previously entered data in the new rows
                    Dim postdata As New ArrayList
                    ' When blank rows are being added, the existing rows are rebuilt from what is
                    ' on screen rather than re-queried. Each saved row reloads its record through
                    ' GetRecord, and GetUIData then overlays the posted values, so unsaved edits
                    ' survive the rebind. New rows are skipped here because AddNewRecords
                    ' re-creates them from their text boxes.
                    For Each rc As ContentSectionsTableControlRow In Me.GetRecordControls()
                        If Not rc.IsNewRecord Then
                            rc.DataSource = rc.GetRecord()
                            rc.GetUIData()
                            postdata.Add(rc.DataSource)
                        End If
                    Next
                    ' The ArrayList is converted to a typed array so the DataSource property
                    ' accepts it.
                    Dim arr As Array = DirectCast(postdata.ToArray(GetType(CMSPro.Business.ContentSectionsRecord)), CMSPro.Business.ContentSectionsRecord())
                    Me.DataSource = DirectCast(arr, CMSPro.Business.ContentSectionsRecord())
                
                Else
                    ' NORMAL PATH. Get the data from the database
                    
                    Me.DataSource = CMSPro.Business.BaseContentSectionsTable.GetRecords(wc, orderBy, Me.PageIndex, Me.PageSize)
                    
                End If

                ' Add any records required by the AddNewRecord argument of a From("Add")
                ' transfer.
                Me.AddNewRecords()

            Catch ex As Exception
                ' Report the error message to the end user
                Throw ex
            End Try
        End Sub

        
        ''' <summary>
        ''' Order matters. The base bind runs first, then the foreign-key prefetch over the whole
        ''' array, then the pager labels, and only then the repeater. Each row binds after the
        ''' repeater has created its items.
        ''' </summary>
        Public Overrides Sub DataBind()
            ' The DataBind method binds the user interface controls to Data.
            MyBase.DataBind()

            ' Make sure that the DataSource is initialized.
            If Me.DataSource Is Nothing Then
                ' With no DataSource the repeater and pager are left as they were.
                Return
            End If

            ' Call PreFetchForeignKeyValues using the dataset from the database that contains
            ' all the needed Foreign Key values.
            Me.PreFetchForeignKeyValues()

            ' Setup the pagination controls.
            Me.BindPaginationControls()

        ' The repeater is looked up by id on each call; it must exist inside this control.
        Dim _ContentSectionsTableControlRepeater As Repeater = DirectCast(Me.FindControl("ContentSectionsTableControlRepeater"), Repeater) 

   
      
            _ContentSectionsTableControlRepeater.DataSource = Me.DataSource
            ' Binding the repeater creates one RepeaterItem per record, which the loop below walks
            ' in the same order.
            _ContentSectionsTableControlRepeater.DataBind()
      

            Dim index As Integer = 0
            For Each repItem As RepeaterItem In _ContentSectionsTableControlRepeater.Items
                ' Loop through all rows in the table, set its DataSource and call DataBind().
                Dim ContentSectionsTableControl As ContentSectionsTableControlRow = DirectCast(repItem.FindControl("ContentSectionsTableControlRow"), ContentSectionsTableControlRow)
                ' index tracks the repeater item position, so item 0 receives DataSource(0), item
                ' 1 receives DataSource(1), and so on.
                ContentSectionsTableControl.DataSource = Me.DataSource(index)
        
                ContentSectionsTableControl.DataBind()
    
                ' Rows queued for deferred deletion stay hidden after every rebind until SaveData
                ' deletes them.
                ContentSectionsTableControl.Visible = Not Me.InDeletedRecordIds(ContentSectionsTableControl)
                index += 1
            Next
        End Sub

        
        ''' <summary>
        ''' Passes the ContentOwner column and the whole DataSource array to the page's
        ''' PregetDfkaRecords in a single call, before any row binds.
        ''' </summary>
        Public Sub PreFetchForeignKeyValues()
            If Me.DataSource Is Nothing Then
                Return
            End If

            Me.Page.PregetDfkaRecords(CMSPro.Business.BaseContentSectionsTable.ContentOwner, Me.DataSource)
            
        End Sub

        
        ''' <summary>
        ''' The buttons are enabled from PageIndex and TotalPages. Example: PageIndex 0 with
        ''' TotalPages 1 disables all four buttons. PageIndex 1 with TotalPages 3 enables all four.
        ''' </summary>
        Protected Overridable Sub BindPaginationControls()
            ' Setup the pagination controls.

            ' Bind the buttons for ContentSectionsTableControl pagination.
            
            Me.ContentSectionsPagination.FirstPage.Enabled = Not (Me.PageIndex = 0)
            Me.ContentSectionsPagination.LastPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            ' With TotalPages 0 and PageIndex 0, the test 0 = -1 is False and would enable
            ' LastPage, so it is disabled explicitly.
            If Me.TotalPages = 0 Then
                Me.ContentSectionsPagination.LastPage.Enabled = False
            End If
        
            Me.ContentSectionsPagination.NextPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
            ' Same zero-page case as LastPage, applied to NextPage.
            If Me.TotalPages = 0 Then
                Me.ContentSectionsPagination.NextPage.Enabled = False
            End If
        
            Me.ContentSectionsPagination.PreviousPage.Enabled = Not (Me.PageIndex = 0)

            ' Bind the pagination labels.
            
            If Me.TotalPages > 0 Then
                ' The label is 1-based, so PageIndex 2 shows "3". PageSizeButton subtracts 1 when
                ' it reads the label back.
                Me.ContentSectionsPagination.CurrentPage.Text = (Me.PageIndex + 1).ToString()
            Else
                ' An empty table shows page "0" rather than "1".
                Me.ContentSectionsPagination.CurrentPage.Text = "0"
            End If
            Me.ContentSectionsPagination.PageSize.Text = Me.PageSize.ToString()
        
            ' The record count is written both to the table's own label and to the pager's label.
            Me.ContentSectionsTotalItems.Text = Me.TotalRecords.ToString()
            Me.ContentSectionsPagination.TotalItems.Text = Me.TotalRecords.ToString()
            Me.ContentSectionsPagination.TotalPages.Text = Me.TotalPages.ToString()
        End Sub

        
        ''' <summary>
        ''' A row in DeletedRecordIds is deleted, a visible row is saved, and a hidden row that is
        ''' not queued is skipped. Both flags are then set so PreRender reloads from the database
        ''' and AddNewRecords does not resurrect unsaved rows.
        ''' </summary>
        Public Overridable Sub SaveData()
            ' Save the data in the user interface controls back to the database.
            
            For Each recCtl As ContentSectionsTableControlRow In Me.GetRecordControls()
                ' The deletion check comes first, because deferred-deleted rows are also invisible
                ' and would otherwise be skipped.
                If Me.InDeletedRecordIds(recCtl) Then
                    recCtl.Delete()
                ElseIf recCtl.Visible Then
                    recCtl.SaveData()
                End If
            Next
            Me.DataChanged = True
            Me.ResetData = True
        End Sub

        
        ''' <summary>
        ''' Returns the live CurrentSortOrder instance rather than a copy, so the sort link handlers
        ''' change the order used by LoadData.
        ''' </summary>
        Public Overridable Function CreateOrderBy() As BaseClasses.Data.OrderBy
            ' There are two possibilities for Sorting - Default or via Sort Expressions
            ' When the user clicks on a column to sort it will override the default Order By


            Return Me.CurrentSortOrder

        End Function

        
        ''' <summary>
        ''' Filters content sections by the ProjectID of the record shown in the page's
        ''' ProjectsRecordControl. It clears InnerFilter on the shared ContentSectionsTable instance
        ''' first. A missing parent record raises a localized error, and an unspecified ProjectID
        ''' returns a clause with RunQuery False.
        ''' </summary>
        Public Overridable Function CreateWhereClause() As BaseClasses.Data.WhereClause
    CMSPro.Business.ContentSectionsTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()
      
                ' Restrict the records to those of the parent project.

                Dim ctlParent As ProjectsRecordControl = DirectCast(Me.Page.FindControlRecursively("ProjectsRecordControl"), ProjectsRecordControl)
                ' A control with id ProjectsRecordControl must exist somewhere on the page.
                ' FindControlRecursively searches the whole page for it.
                Dim recParent As CMSPro.Business.ProjectsRecord = ctlParent.GetRecord()

                If recParent Is Nothing Then
                    ' The message text comes from the page resource key Err:ParentNotInitialized.
                    ' PreRender turns the exception into a JavaScript alert.
                    Throw New System.Exception(Page.GetResourceValue("Err:ParentNotInitialized", "CMSPro"))
                ElseIf recParent.ProjectIDSpecified Then
                  ' The ProjectID is compared as a string with an equality condition.
                  wc.iAND(CMSPro.Business.BaseContentSectionsTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo, recParent.ProjectID.ToString)
                Else
                 ' An unsaved parent has no ProjectID yet. Setting RunQuery to False makes
                 ' LoadData show an empty table instead of querying.
                 wc.RunQuery = False
 Return wc
                End If

            Return wc
        End Function
    
        ''' <summary>
        ''' Builds the project filter from the session value SelectedID rather than from a control
        ''' on the page. Without a SelectedID, the returned clause has no condition.
        ''' </summary>
        Public Overridable Function CreateWhereClause(ByVal searchText As String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch As String, ByVal AutoTypeAheadWordSeparators As String) As BaseClasses.Data.WhereClause
  CMSPro.Business.ContentSectionsTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()
    Dim appRelPath As String
    appRelPath = CType(HttpContext.Current.Session("AppRelatvieVirtualPath"), String)
    Dim selectedParentID As String
    selectedParentID = CType(HttpContext.Current.Session("SelectedID"), String)
    If Not IsNothing(selectedParentID) Then
    Dim selectedParentKV As KeyValue
    ' SelectedID may hold either a KeyValue XML key or a plain ID.
    If KeyValue.IsXmlKey(selectedParentID) Then
        selectedParentKV = KeyValue.XmlToKey(selectedParentID)
        ' From an XML key, the Projects ProjectID column value is taken and compared to the
        ' section's ProjectID.
        wc.iAND(CMSPro.Business.BaseContentSectionsTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo, selectedParentKV.GetColumnValue(CMSPro.Business.BaseProjectsTable.ProjectID).ToString())
    Else
        ' A plain value is used as the ProjectID directly.
        wc.iAND(CMSPro.Business.BaseContentSectionsTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo, selectedParentID)
    End If
    End If
            Return wc
        End Function

#End Region

#Region "Methods handling format suggestions"
    
    
    
	''' <summary>
	''' Decides whether resultItem qualifies for prefixText under the autoTypeAheadSearch mode. It
	''' then cuts the item to about columnLength characters around the match according to
	''' AutoTypeAheadDisplayFoundText, marking cut ends with "...", and trims the text at line
	''' breaks around the match. The result is added to resultList unless already present, and the
	''' function returns whether it was added.
	''' </summary>
	Public Overridable Function FormatSuggestions(prefixText As String, resultItem As String, columnLength As Integer,  AutoTypeAheadDisplayFoundText As String,  autoTypeAheadSearch As String,  AutoTypeAheadWordSeparators As String, resultList AS ArrayList) As Boolean

        ' A case-insensitive position of the prefix, or -1 if absent. Example: prefix "sec" in
        ' "Main Section" gives 5.
        Dim found_at As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
        Dim found As Boolean = False
        Dim displayStr As String = ""
        Dim newRowAdded As Boolean = False
        Dim startsWith As Boolean = False
        Dim wCount As Integer 'word count variable
   
      
        ' In word-start mode, an item that does not begin with the prefix is searched again for
        ' the prefix following a separator. The separators are used as regex pattern text;
        ' prefixText is matched literally.
        If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And found_at <> 0 Then
            ' The separator pattern is placed in front of the escaped prefix, so the match index
            ' lands on the separator. Example: with separator pattern "\s", "Main Section" matches
            ' " Section" at index 4.
            Dim wordStartRegEx As Regex = new Regex(AutoTypeAheadWordSeparators + Regex.Escape(prefixText),  RegexOptions.IgnoreCase)
            If wordStartRegEx.IsMatch(resultItem)  Then
                found_at = wordStartRegEx.Match(resultItem).Index
                startsWith = True
            End If

            ' When the position is not a space, the match is widened leftward by \S* so that it
            ' starts at the beginning of the non-space run in front of the separator.
            If Not resultItem.Chars(found_at).ToString = " "  Then
                Dim wsRegEx As Regex = new Regex("\S*" + AutoTypeAheadWordSeparators + Regex.Escape(prefixText),  RegexOptions.IgnoreCase)
                If wsRegEx.IsMatch(resultItem)  Then
                    found_at = wsRegEx.Match(resultItem).Index
                    startsWith = True
                End If
            End If
        End If


        ' Three cases pass: the prefix starts the item, a word-start match was found, or the mode
        ' is anywhereinstring.
        If found_at = 0 Or startsWith Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
            'the text needs to be processed from here only if it was not processed before
            'or it was found / matched.

            If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
                ' In anywhereinstring mode, the position moves back to the start of the word
                ' containing the prefix. Example: "sec" in "Main Subsection" moves from 8 to 5.
                Dim beforeRegEx As Regex = new Regex("\S*"+Regex.Escape(prefixText),  RegexOptions.IgnoreCase)
                If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") AndAlso beforeRegEx.IsMatch(resultItem)  Then
                    found_at = beforeRegEx.Match(resultItem).Index
                    startsWith = True
                End If

                ' Example with columnLength 20 and a 30-character item: found_at 0 shows 17
                ' characters plus "...", and found_at 5 shows "..." plus 14 characters plus "...".
                ' Both results are 20 characters long.
                If Len(resultItem) - found_at <= columnLength Then
                    If found_at = 0 Then
                        displayStr =  resultItem 
                    Else
                        displayStr = "..." & resultItem.Substring(found_at, Len(resultItem) - found_at)
                    End If
                ElseIf found_at = 0 Then
                    displayStr = resultItem.Substring(found_at, columnLength -3) & "..."
                Else
                    displayStr = "..." & resultItem.Substring(found_at, columnLength - 6) & "..."
                End If

            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
                ' Assigning a Double to an Integer rounds half to even. A columnLength of 15 gives
                ' 8, while 13 gives 6.
                Dim dispMatchLen As Integer = columnLength / 2
                ' The cases are: the item fits, the match ends exactly at columnLength, the match
                ' lies within dispMatchLen of the end, or it lies within dispMatchLen of the
                ' start. Otherwise a window starts dispMatchLen before the match. Example:
                ' columnLength 20, a 50-character item, found_at 30 and a 3-character prefix give
                ' "..." plus Substring(20, 20) plus "...".
                If Len(resultItem) <= columnLength Then
                    displayStr = resultItem
                ElseIf found_at + Len(prefixText) = columnLength Then
                    displayStr = resultItem.Substring(0, columnLength) & "..."
                ElseIf Len(resultItem) - found_at < dispMatchLen Then
                    displayStr = "..." & resultItem.Substring(Len(resultItem) - columnLength)
                ElseIf found_at <= dispMatchLen Then
                    displayStr = resultItem.Substring(0, columnLength) & "..."
                Else
                    displayStr = "..." & resultItem.Substring(found_at - dispMatchLen, columnLength) & "..."
                End If

            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
                ' Moves found_at to the first whitespace after the matched text, or to the end of
                ' the item. The shown text ends there.
                Dim afterRegEx As Regex = new Regex("\s",  RegexOptions.IgnoreCase)
                ' Example: "sec" at 5 in "Main Section Two" searches from index 8 and finds the
                ' space at 12.
                If afterRegEx.IsMatch(resultItem, found_at + Len(prefixText)) Then
                    found_at = afterRegEx.Match(resultItem, found_at + Len(prefixText)).Index
                Else
                    found_at = resultItem.Length
                End If

                If found_at > Len(resultItem) Then
                    found_at = Len(resultItem)
                End If

                ' Example: found_at 12 with columnLength 20 in the 16-character "Main Section Two"
                ' shows "Main Section...". A position beyond columnLength shows the columnLength -
                ' 3 or - 6 characters that end there.
                If found_at <= columnLength Then
                    If found_at = Len(resultItem) Then
                        displayStr = resultItem.Substring(0, found_at)
                    Else
                        displayStr = resultItem.Substring(0, found_at) & "..."
                    End If
                ElseIf found_at = Len(resultItem) Then
                    displayStr = "..." & resultItem.Substring(found_at - (columnLength - 3), columnLength - 3)
                Else
                    displayStr = "..." & resultItem.Substring(found_at - (columnLength - 6), columnLength - 6) & "..."
                End If
            End If
            ' The prefix position inside the shortened text is the pivot for the newline trimming
            ' below.
            Dim substringFoundAt As Integer = displayStr.IndexOf(prefixText , System.StringComparison.InvariantCultureIgnoreCase)

            Dim re_NewLineStartWith As Regex = new Regex("(\r\n|\n)",  RegexOptions.IgnoreCase)
            Dim startingNewLineAt As Integer = -1
            ' The first line break at or after the prefix ends the text. A trailing "..." is put
            ' back if the text had one.
            If re_NewLineStartWith.IsMatch(displayStr, substringFoundAt) Then
                startingNewLineAt = re_NewLineStartWith.Match(displayStr, substringFoundAt).Index
            End If
            If startingNewLineAt > -1 Then
                If displayStr.EndsWith("...") Then
                    displayStr = displayStr.Substring(0, startingNewLineAt) & "..."
                Else
                    displayStr = displayStr.Substring(0, startingNewLineAt)
                End If
            End If

            ' Searching RightToLeft from the prefix position finds the last line break before the
            ' match. The text up to and including it is dropped, and Match.Length covers both
            ' "\r\n" (2) and "\n" (1).
            Dim re_NewLineEndsWith As Regex = new Regex("(\r\n|\n)",  RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
            Dim endingNewLineAt As Integer = -1
            If re_NewLineEndsWith.IsMatch(displayStr, substringFoundAt) Then
                endingNewLineAt = re_NewLineEndsWith.Match(displayStr, substringFoundAt).Index
            End If
            If endingNewLineAt > -1 Then
                If displayStr.StartsWith("...") Then
                    displayStr = "..." & displayStr.Substring(endingNewLineAt + re_NewLineEndsWith.Match(displayStr, substringFoundAt).Length)
                Else
                    displayStr = displayStr.Substring(endingNewLineAt + re_NewLineEndsWith.Match(displayStr, substringFoundAt).Length)
                End If
            End If
    
            ' resultList is shared across calls for the same search, so identical display strings
            ' from different records appear once.
            If displayStr IsNot Nothing AndAlso Not resultList.Contains(displayStr) Then
                resultList.Add(displayStr)
                newRowAdded = true
            End If
        End If

        Return newRowAdded
        
    End Function

#End Region

#Region "Retrieval and page size methods. (uncommon)"
    
        Protected Overridable Sub GetPageSize()
            ' Retrieve the page size from the PageSize Combo.
            If Me.ContentSectionsPagination.PageSize.Text.Trim <> "" Then
                Try
                  
                            
                Catch ex As Exception
                End Try
          
            End If
        End Sub
    
#End Region

#Region "Create/Add New Records"
        
        ''' <summary>
        ''' Unless ResetData is set, visible rows that are still new are turned back into records
        ''' from their ContentOwner and SectionName text, so typed values survive a reload.
        ''' AddNewRecord blank records are then put in front. Example: 10 loaded records, one
        ''' unsaved row and AddNewRecord 2 give 13 records: two blanks, then the unsaved row, then
        ''' the 10.
        ''' </summary>
        Protected Overridable Sub AddNewRecords()
            Dim newRecordList As ArrayList = New ArrayList()

            ' Loop though all the record controls and if the record control
            ' does not have a unique record id set, then create a record
            ' and add to the list.
            If Not Me.ResetData Then
            
      Dim _ContentSectionsTableControlRepeater As Repeater = DirectCast(Me.FindControl("ContentSectionsTableControlRepeater"), Repeater) 

   
      
                For Each repItem As RepeaterItem In _ContentSectionsTableControlRepeater.Items
      
                    
                    Dim _ContentSectionsTableControl As ContentSectionsTableControlRow = DirectCast(repItem.FindControl("ContentSectionsTableControlRow"), ContentSectionsTableControlRow) 

                    
                    ' Loop though all the record controls and if the record control
                    ' does not have a unique record id set, then create a record
                    ' and add to the list.
                    If _ContentSectionsTableControl.Visible AndAlso _ContentSectionsTableControl.IsNewRecord() Then
    
                        Dim rec As CMSPro.Business.ContentSectionsRecord = New CMSPro.Business.ContentSectionsRecord()

            ' Empty text is not parsed, so the record keeps its default for that column.
            If _ContentSectionsTableControl.ContentOwner.Text <> "" Then

                rec.Parse(_ContentSectionsTableControl.ContentOwner.Text, CMSPro.Business.BaseContentSectionsTable.ContentOwner)

            End If
            If _ContentSectionsTableControl.SectionName.Text <> "" Then

                rec.Parse(_ContentSectionsTableControl.SectionName.Text, CMSPro.Business.BaseContentSectionsTable.SectionName)

            End If
                        newRecordList.Add(rec)
                    End If
                Next
            End If

            ' Add any new empty records based on the NewRecord property.
            ' We create an empty record, that will get the default values
            Dim newRecordCounter As Integer = 0
            ' Inserting at index 0 puts the blank records ahead of the rows collected from the
            ' repeater.
            For newRecordCounter = 1 To Me.AddNewRecord
                newRecordList.Insert(0, New CMSPro.Business.ContentSectionsRecord())
            Next
            ' Resetting the counter makes the blank rows appear only on the load that requested
            ' them.
            Me.AddNewRecord = 0

            ' Finally, add any new records to the DataSource.
            If newRecordList.Count > 0 Then
                ' Relies on DataSource being set; LoadData assigns it on every path before calling
                ' here.
                Dim finalList As ArrayList = New ArrayList(Me.DataSource)
                finalList.InsertRange(0, newRecordList)

                Me.DataSource = CType(finalList.ToArray(GetType(CMSPro.Business.ContentSectionsRecord)), CMSPro.Business.ContentSectionsRecord())
            End If
        End Sub
    
#End Region

#Region "Delete Records"
        ' The following properties and methods handle the deletion of one or more
        ' records being displayed in this table.

        ' Keeps track of the record ids to be deleted.
        ' The actual deletion occurs when the data is saved.
        
        Public Sub AddToDeletedRecordIds(ByVal rec As ContentSectionsTableControlRow)
            ' A new row has no database record to delete, so it is not tracked.
            If rec.IsNewRecord() Then
                Return
            End If

            ' The ids are kept as one string of the form "[a],[b]". A comma is added only when the
            ' string already holds an id.
            If Not Me.DeletedRecordIds Is Nothing AndAlso Me.DeletedRecordIds.Trim <> "" Then
                Me.DeletedRecordIds &= ","
            End If

            Me.DeletedRecordIds &= "[" & rec.RecordUniqueId & "]"
        End Sub

        ''' <summary>
        ''' Uses a substring search on the bracketed id. The brackets keep id 1 from matching inside
        ''' "[12]".
        ''' </summary>
        Private Function InDeletedRecordIds(ByVal rec As ContentSectionsTableControlRow) As Boolean
            If Me.DeletedRecordIds Is Nothing OrElse Me.DeletedRecordIds.Trim = "" Then
                Return False
            End If

            Return Me.DeletedRecordIds.IndexOf("[" & rec.RecordUniqueId & "]") >= 0
        End Function
        
        ''' <summary>
        ''' Holds the ids queued for deletion until SaveData. It is kept across postbacks in
        ''' ViewState and written to session with the other state.
        ''' </summary>
        Public Property DeletedRecordIds() As String
            Get
                Return Me._DeletedRecordIds
            End Get
            Set(ByVal value As String)
                Me._DeletedRecordIds = value
            End Set
        End Property
        Private _DeletedRecordIds As String
#End Region

#Region "Events"

        ''' <summary>
        ''' All reloading happens here, after the click handlers have changed the state, so a single
        ''' load reflects every change in the request. Errors become a JavaScript alert, and
        ''' EndTransaction runs in Finally on every path.
        ''' </summary>
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            ' The PreRender event is raised just before data is bound to the contained web
            ' server controls in this panel. Here we set the pagination labels and fetch/prerender
            ' the field datachoicelist data to improve performance.

            Try
                DbUtils.StartTransaction
        
                ' When a handler has set ErrorOnPage, the reload is skipped even though
                ' DataChanged may already be True.
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' Re-load the data
                    Me.LoadData()
                    Me.DataBind()
                End If

            Catch ex As Exception
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)

            Finally
                DbUtils.EndTransaction
            End Try

        End Sub

        ' Generate the event handling functions for pagination events.
        
        
        ' event handler for ImageButton
        Public Overridable Sub ContentSectionsPagination_FirstPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)

            Try
                ' Handlers only change state; the reload happens in Control_PreRender.
                PageIndex = 0
                DataChanged = True

      Catch ex As Exception
        Me.Page.ErrorOnPage = True

        ' Report the error message to the end user
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
    End Try

        End Sub

        ' event handler for ImageButton
        Public Overridable Sub ContentSectionsPagination_LastPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)

            Try
                ' Only a flag is set. The index itself is computed in LoadData once TotalPages is
                ' known for the current data.
                DisplayLastPage = True
                DataChanged = True

      Catch ex As Exception
        Me.Page.ErrorOnPage = True

        ' Report the error message to the end user
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
    End Try

        End Sub

        ' event handler for ImageButton
        Public Overridable Sub ContentSectionsPagination_NextPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)

            Try
                ' No upper bound is checked here. LoadData moves any PageIndex at or beyond
                ' TotalPages back to the last page.
                PageIndex += 1
                DataChanged = True

      Catch ex As Exception
        Me.Page.ErrorOnPage = True

        ' Report the error message to the end user
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
    End Try

        End Sub

        ' event handler for ImageButton
        Public Overridable Sub ContentSectionsPagination_PageSizeButton_Click(ByVal sender As Object, ByVal args As EventArgs)

            Try

                ' The page number label is 1-based, so "2" becomes index 1. A non-numeric entry
                ' throws a FormatException, which is reported as an alert and sets ErrorOnPage, so
                ' PreRender skips the reload.
                DataChanged = True
                PageSize = Integer.Parse(Me.ContentSectionsPagination.PageSize.Text)
                PageIndex = Integer.Parse(Me.ContentSectionsPagination.CurrentPage.Text) - 1

      Catch ex As Exception
        Me.Page.ErrorOnPage = True

        ' Report the error message to the end user
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
    End Try

        End Sub

        ' event handler for ImageButton
        Public Overridable Sub ContentSectionsPagination_PreviousPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)

            Try
                ' On the first page nothing changes and no reload is requested.
                If PageIndex > 0 Then
                    PageIndex -= 1
                    DataChanged = True
                End If

      Catch ex As Exception
        Me.Page.ErrorOnPage = True

        ' Report the error message to the end user
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
    End Try

        End Sub

        ' Generate the event handling functions for sorting events.
        
        
        Public Overridable Sub ContentOwnerLabel1_Click(ByVal sender As Object, ByVal args As System.EventArgs)
            ' If the column is already in the sort order, Reverse is called on its item. Otherwise
            ' the whole order is replaced by this column ascending. The first click sorts
            ' ContentOwner ascending, and later clicks call Reverse.
            Dim ascending As BaseClasses.Data.OrderByItem = Me.CurrentSortOrder.Find(CMSPro.Business.BaseContentSectionsTable.ContentOwner)
            If Not ascending Is Nothing Then
                ascending.Reverse()
            Else
                Me.CurrentSortOrder.Reset()
                Me.CurrentSortOrder.Add(CMSPro.Business.BaseContentSectionsTable.ContentOwner, BaseClasses.Data.OrderByItem.OrderDir.Asc)
            End If
            Me.DataChanged = True

        End Sub
        
        
        Public Overridable Sub SectionNameLabel1_Click(ByVal sender As Object, ByVal args As System.EventArgs)
            ' Same toggle as ContentOwnerLabel1_Click, applied to SectionName.
            Dim ascending As BaseClasses.Data.OrderByItem = Me.CurrentSortOrder.Find(CMSPro.Business.BaseContentSectionsTable.SectionName)
            If Not ascending Is Nothing Then
                ascending.Reverse()
            Else
                Me.CurrentSortOrder.Reset()
                Me.CurrentSortOrder.Add(CMSPro.Business.BaseContentSectionsTable.SectionName, BaseClasses.Data.OrderByItem.OrderDir.Asc)
            End If
            Me.DataChanged = True

        End Sub

#End Region

        
        ''' <summary>
        ''' Writes sort XML, page index, page size and deleted ids to session. Control_Init reads
        ''' Order_By, Page_Size and Page_Index back under the same keys.
        ''' </summary>
        Protected Overrides Sub SaveControlsToSession()
            MyBase.SaveControlsToSession()

            ' Save filter controls to values to session.
            
            If Not Me.CurrentSortOrder Is Nothing Then
                Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
            End If
                  
            Me.SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
            Me.SaveToSession(Me, "Page_Size", Me.PageSize.ToString())
        
            Me.SaveToSession(Me, "DeletedRecordIds", Me.DeletedRecordIds)
                
        End Sub

    
       Protected Sub SaveControlsToSession_Ajax()
           ' The four-argument CreateWhereClause reads this session key.
           HttpContext.Current.Session("AppRelatvieVirtualPath") =  Me.Page.AppRelativeVirtualPath 'The virtual path of the page which contains this table control
       End Sub
       
        ''' <summary>
        ''' Removes every key that SaveControlsToSession writes. Control_Init calls this right after
        ''' reading them.
        ''' </summary>
        Protected Overrides Sub ClearControlsFromSession()
            MyBase.ClearControlsFromSession()

            ' Clear filter controls values from the session.
            
            Me.RemoveFromSession(Me, "Order_By")
            Me.RemoveFromSession(Me, "Page_Index")
            Me.RemoveFromSession(Me, "Page_Size")
        
            Me.RemoveFromSession(Me, "DeletedRecordIds")
            
        End Sub

        ''' <summary>
        ''' The sort is stored under a different ViewState key from the session key Order_By. A
        ''' missing or blank value resets to a fresh default order. Page index and size are replaced
        ''' only when present. SaveViewState stores them as Integers, which CType turns into strings
        ''' and CInt turns back.
        ''' </summary>
        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)

            Dim orderByStr As String = CType(ViewState("ContentSectionsTableControl_OrderBy"), String)

            If orderByStr IsNot Nothing AndAlso orderByStr.Trim <> "" Then
                Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(orderByStr)
            Else
                Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(true, True)
            End If
          
            Dim pageIndexStr As String = CType(ViewState("Page_Index"), String)
            If pageIndexStr IsNot Nothing Then
                Me.PageIndex = CInt(pageIndexStr)
            End If
            
            Dim pageSizeStr As String = CType(ViewState("Page_Size"), String)
            If pageSizeStr IsNot Nothing Then
                Me.PageSize = CInt(pageSizeStr)
            End If
            
            Me.DeletedRecordIds = CStr(ViewState("DeletedRecordIds"))
            
        End Sub

        ''' <summary>
        ''' The values are written before MyBase.SaveViewState so they are included in the state
        ''' that the base class saves.
        ''' </summary>
        Protected Overrides Function SaveViewState() As Object
            
                    If Me.CurrentSortOrder IsNot Nothing Then
                        Me.ViewState("ContentSectionsTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
                    End If
                
                    Me.ViewState("Page_Index") = Me.PageIndex
                
                    Me.ViewState("Page_Size") = Me.PageSize
                
            Me.ViewState("DeletedRecordIds") = Me.DeletedRecordIds
            
            Return MyBase.SaveViewState()
        End Function

    
#Region "Helper Properties"
        
        ''' <summary>
        ''' The control is found by id anywhere under this table on each access, and the result is
        ''' cast to LinkButton.
        ''' </summary>
        Public ReadOnly Property ContentOwnerLabel1() As System.Web.UI.WebControls.LinkButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwnerLabel1"), System.Web.UI.WebControls.LinkButton)  
            End Get
        End Property

        
        ''' <summary>
        ''' Typed as IPagination, so Control_Init and BindPaginationControls reach the pager's
        ''' buttons and labels through that interface.
        ''' </summary>
        Public ReadOnly Property ContentSectionsPagination() As IPagination
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsPagination"), IPagination)  
            End Get
        End Property

        
        Public ReadOnly Property ContentSectionsTitle() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsTitle"), System.Web.UI.WebControls.Literal)  
            End Get
        End Property

        
        Public ReadOnly Property ContentSectionsTotalItems() As System.Web.UI.WebControls.Label
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsTotalItems"), System.Web.UI.WebControls.Label)  
            End Get
        End Property

        
        Public ReadOnly Property SectionNameLabel1() As System.Web.UI.WebControls.LinkButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "SectionNameLabel1"), System.Web.UI.WebControls.LinkButton)  
            End Get
        End Property

#End Region

#Region "Helper Functions"

        ''' <summary>
        ''' Only URLs with parameters for this control are changed. A URL containing "{" needs a
        ''' selected row and raises the localized Err:NoRecSelected error without one. Otherwise the
        ''' selected row's record, or Nothing, is passed to the four-argument overload.
        ''' </summary>
        Public Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
            Dim needToProcess As Boolean = AreAnyUrlParametersForMe(url, arg)
            If needToProcess Then
                Dim rec As CMSPro.Business.ContentSectionsRecord
                Dim recCtl As ContentSectionsTableControlRow = Me.GetSelectedRecordControl()
                If recCtl Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                    ' Localization.
                    Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
                End If
                rec = Nothing
                If recCtl IsNot Nothing Then
                    rec = recCtl.GetRecord()
                End If
                Return Me.ModifyRedirectUrl(url, arg, rec, bEncrypt)
            End If
            Return url
        End Function

        Public Function GetSelectedRecordControl() As ContentSectionsTableControlRow
            Return Nothing
        End Function

        Public Function GetSelectedRecordControls() As ContentSectionsTableControlRow()
            Dim selectedList As ArrayList = New ArrayList()
            Return CType(selectedList.ToArray(GetType(ContentSectionsTableControlRow)), ContentSectionsTableControlRow())
        End Function

        ''' <summary>
        ''' An empty selection raises Err:NoRecSelected. With deferDeletion, saved rows are queued
        ''' in DeletedRecordIds and every selected row is hidden, so the delete happens in SaveData.
        ''' Otherwise each row is deleted at once and a fresh reload is forced.
        ''' </summary>
        Public Overridable Sub DeleteSelectedRecords(ByVal deferDeletion As Boolean)
            Dim recList() As ContentSectionsTableControlRow = Me.GetSelectedRecordControls()
            If recList.Length = 0 Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If

            For Each recCtl As ContentSectionsTableControlRow In recList
                If deferDeletion Then
                    If Not recCtl.IsNewRecord Then
                        Me.AddToDeletedRecordIds(recCtl)
                    End If
                    recCtl.Visible = False
                Else
                    recCtl.Delete()
                    ' Setting the DataChanged to True results in the page being refreshed with
                    ' the most recent data from the database.
                    Me.DataChanged = True
                    Me.ResetData = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns every row control in repeater order, including hidden ones. SaveData and
        ''' LoadData check visibility and deletion themselves.
        ''' </summary>
        Public Function GetRecordControls() As ContentSectionsTableControlRow()
            Dim recList As ArrayList = New ArrayList()
            Dim rep As Repeater = DirectCast(Me.FindControl("ContentSectionsTableControlRepeater"), Repeater)

            For Each repItem As RepeaterItem In rep.Items
                Dim recControl As ContentSectionsTableControlRow = DirectCast(repItem.FindControl("ContentSectionsTableControlRow"), ContentSectionsTableControlRow)
                recList.Add(recControl)
            Next

            Return CType(recList.ToArray(GetType(ContentSectionsTableControlRow)), ContentSectionsTableControlRow())
        End Function

        ''' <summary>
        ''' Exposes the page as BaseApplicationPage so members such as ErrorOnPage, GetResourceValue
        ''' and PregetDfkaRecords can be called without casts.
        ''' </summary>
        Public Shadows ReadOnly Property Page() As BaseApplicationPage
            Get
                Return DirectCast(MyBase.Page, BaseApplicationPage)
            End Get
        End Property

#End Region

    End Class

#End Region

End Namespace
