#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Configuration
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Utils
Imports CMSPro.Business

Imports CMSPro.UI

#End Region

  
Namespace UI.Controls.ShowUsersTablePage

#Region "Section 1: Do not modify this section."

Public Class BaseUsersTableControl
        Inherits CMSPro.UI.BaseApplicationTableControl

        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
  
                ' Setup the filter and search events.
        
          AddHandler Me.UsersPagination.FirstPage.Click, AddressOf UsersPagination_FirstPage_Click
          AddHandler Me.UsersPagination.LastPage.Click, AddressOf UsersPagination_LastPage_Click
          AddHandler Me.UsersPagination.NextPage.Click, AddressOf UsersPagination_NextPage_Click
          AddHandler Me.UsersPagination.PageSizeButton.Click, AddressOf UsersPagination_PageSizeButton_Click
          AddHandler Me.UsersPagination.PreviousPage.Click, AddressOf UsersPagination_PreviousPage_Click
          AddHandler Me.emailLabel1.Click, AddressOf emailLabel1_Click
          AddHandler Me.fullnameLabel.Click, AddressOf fullnameLabel_Click
          AddHandler Me.usernameLabel1.Click, AddressOf usernameLabel1_Click
          AddHandler Me.UsersDeleteButton.Click, AddressOf UsersDeleteButton_Click
          AddHandler Me.UsersNewButton.Click, AddressOf UsersNewButton_Click
          AddHandler Me.UsersSearchButton.Button.Click, AddressOf UsersSearchButton_Click
         ' Setup default sorting

        If Not Me.Page.IsPostBack AndAlso InSession(Me.UsersSearchArea)
            Me.UsersSearchArea.Text = CType(GetFromSession(Me.UsersSearchArea), String)
        End If
      
        
        If InSession(Me, "Order_By") Then
          ' The sort order is kept in session as XML. Without a saved one, a new OrderBy is
          ' created with both flags True.
          Me.CurrentSortOrder = OrderBy.FromXmlString(CType(GetFromSession(Me, "Order_By", Nothing), String))
        Else
          Me.CurrentSortOrder = New OrderBy(true, true)
           
        End If
        
        
      
            ' The defaults are 20 rows on page 0. The session stores these as strings, so CInt
            ' parses them.
            Me.PageSize = CInt(Me.GetFromSession(Me, "Page_Size", "20"))
            Me.PageIndex = CInt(Me.GetFromSession(Me, "Page_Index", "0"))
            ' Session values are consumed once: they are read above and then removed. Reading them
            ' after this line would only return the defaults.
            Me.ClearControlsFromSession()
        End Sub
        
        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        
            
          ' This runs on every load. The session key "AppRelatvieVirtualPath", spelled exactly
          ' that way, is the one the type-ahead CreateWhereClause reads.
          Me.SaveControlsToSession_Ajax()
          ' Show confirmation message on Click
          Me.UsersDeleteButton.Attributes.Add("onClick", "return (confirm('" & (CType(Me.Page,BaseApplicationPage)).GetResourceValue("DeleteConfirm", "CMSPro") & "'));")
          
        End Sub

        

        Public Overridable Sub LoadData()
          
            ' Read data from database. Returns an array of records that can be assigned
            ' to the DataSource table control property.
            Try
            ' The WHERE clause will be empty when displaying all records in table.
            Dim wc As WhereClause = CreateWhereClause()
            ' A clause that says not to run the query produces an empty list without counting or
            ' fetching anything. New rows are still added.
            If wc IsNot Nothing AndAlso Not wc.RunQuery Then
              ' Initialize an empty array of records
              Dim alist As New ArrayList(0)
              Me.DataSource = DirectCast(alist.ToArray(GetType(CMSPro.Business.UsersRecord)), CMSPro.Business.UsersRecord())
            
                   ' Add records to the list if needed.
              Me.AddNewRecords()
              Return
            End If

            ' Get the sort order.
            Dim orderByClause As OrderBy = CreateOrderBy()
            
            ' Get the pagesize from the pagesize control.
            Me.GetPageSize()

            
            ' Get the total number of records to be displayed.
            Me.TotalRecords = UsersTable.GetRecordCount(wc)

            ' Make sure PageIndex should not be greater than DataSourcePageCount
            If Me.TotalPages <= 0 OrElse Me.PageIndex < 0 Then
              Me.PageIndex = 0
            ElseIf Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages Then
              Me.PageIndex = Me.TotalPages - 1
            End If

            ' If no records, set to blank out.
            If Me.TotalRecords <= 0 Then
              ' Initialize an empty array of records
              Dim alist As New ArrayList(0)
              Me.DataSource = DirectCast(alist.ToArray(GetType(CMSPro.Business.UsersRecord)), CMSPro.Business.UsersRecord())
            ElseIf Me.AddNewRecord > 0 Then
              ' Get the currently submitted data
              Dim currentList As New ArrayList()
              For Each rc As UsersTableControlRow In Me.GetRecordControls()
                  If Not rc.IsNewRecord Then
                    rc.DataSource = rc.GetRecord()
                    rc.GetUIData()
                    currentList.Add(rc.DataSource)
                  End If
              Next
              
              ' Convert to an array
              Me.DataSource = DirectCast(currentList.ToArray(GetType(CMSPro.Business.UsersRecord)), CMSPro.Business.UsersRecord())

            Else
              ' Get the records from the database
              Me.DataSource = UsersTable.GetRecords(wc, orderByClause, Me.PageIndex, Me.PageSize)
            End If
            
            
            ' Add records to the list if needed.
            Me.AddNewRecords()

            
            Catch ex As Exception
              Throw ex
            End Try
        End Sub

        Public Overrides Sub DataBind()
            
          ' The DataBind method binds the user interface controls to the values from the
          ' database record.  It performs two tasks:
          '
          '    1.  It calls the DataBind method of the individual table rows
          '        which causes the records to be bound to the user interface.
          '    2.  It sets the state of the pagination control and other
          '        user interface elements based on the values returned
          '        from the database.
          
          ' Let any base class perform its binding operation.
          MyBase.DataBind
          
          ' Make sure that the DataSource is initialized.
          If Me.DataSource Is Nothing Then
            ' With no data source, the pagination controls are left unbound as well.
            Return
          End If

          
        Me.BindPaginationControls
         
          ' Bind the repeater with the list of records to expand the UI.
          Dim rptTable As System.Web.UI.WebControls.Repeater = DirectCast(Me.FindControl("UsersTableControlRepeater"), System.Web.UI.WebControls.Repeater)
          rptTable.DataSource = Me.DataSource
          rptTable.DataBind()

          ' For each record, call the DataBind on the table row which causes the 
          ' DataBind to be called on the individual user interface controls
          Dim index As Integer = 0
          For Each rItem As RepeaterItem In rptTable.Items
            Dim recControl As UsersTableControlRow = DirectCast(rItem.FindControl("UsersTableControlRow"), UsersTableControlRow)
            ' Call the DataBind method which causes the row to display an existing record.
            recControl.DataSource = Me.DataSource(index)
            recControl.DataBind()
            
            ' Rows queued for deferred deletion are bound but hidden until SaveData deletes them.
            recControl.Visible = Not Me.InDeletedRecordIds(recControl)
            index += 1
          Next
        End Sub
        
        Protected Overridable Sub BindPaginationControls()

          ' Setup the pagination controls.
          
          ' Bind the buttons for UsersTableControl pagination.
          
        Me.UsersPagination.FirstPage.Enabled = Not (Me.PageIndex = 0)
        Me.UsersPagination.LastPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
        ' When there are no pages, TotalPages - 1 is -1, so the equality test above never matches
        ' and Last would stay enabled. It has to be disabled explicitly.
        If Me.TotalPages = 0 Then
          Me.UsersPagination.LastPage.Enabled = False
        End If
        
        Me.UsersPagination.NextPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
        ' Same zero-page case as Last Page: the index never equals -1, so Next must be disabled
        ' explicitly.
        If Me.TotalPages = 0 Then
          Me.UsersPagination.NextPage.Enabled = False
        End If
        
        Me.UsersPagination.PreviousPage.Enabled = Not (Me.PageIndex = 0)

        ' Bind the pagination labels.
        
        If Me.TotalPages > 0 Then
          ' PageIndex is zero-based, but the label is one-based: index 2 shows "3". The Page Size
          ' button subtracts 1 when it reads this value back.
          Me.UsersPagination.CurrentPage.Text = (Me.PageIndex + 1).ToString()
        Else
          Me.UsersPagination.CurrentPage.Text = "0"
        End If
        Me.UsersPagination.PageSize.Text = Me.PageSize.ToString()

        Me.UsersTotalItems.Text = Me.TotalRecords.ToString()
        Me.UsersPagination.TotalItems.Text = Me.TotalRecords.ToString()
        Me.UsersPagination.TotalPages.Text = Me.TotalPages.ToString()
        
          
        End Sub

        Public Overridable Sub SaveData()
   
          ' Save the data from each row in the table
          For Each recCtl As UsersTableControlRow In Me.GetRecordControls()
  
            ' Queued deletions are removed from the database. Hidden rows that are not queued are
            ' neither saved nor deleted.
            If Me.InDeletedRecordIds(recCtl) Then
              ' Delete any pending deletes.
              recCtl.Delete()
            ElseIf recCtl.Visible Then
              recCtl.SaveData()
            End If
          Next
          
        ' Both flags force PreRender to reload from the database and stop AddNewRecords from
        ' reviving unsaved new rows.
        Me.DataChanged = True
        Me.ResetData = True
        End Sub

  
           
        Public Overridable Function CreateOrderBy() As OrderBy
        
            Return Me.CurrentSortOrder
          
        End Function
        
        Public Overridable Function CreateWhereClause() As WhereClause
        ' The inner filter is cleared first so a filter from an earlier query on the shared table
        ' instance does not narrow this one.
        UsersTable.Instance.InnerFilter = Nothing
        Dim wc As WhereClause = New WhereClause()
          
        
        If MiscUtils.IsValueSelected(Me.UsersSearchArea)
          ' Suggestions are shown with "..." markers at the cut ends. They are stripped here so
          ' that a picked suggestion searches on its real text, for example "...smith" becomes
          ' "smith". The stripped text is written back into the text box.
          If UsersSearchArea.Text.StartsWith("...")
              UsersSearchArea.Text = UsersSearchArea.Text.Substring(3, UsersSearchArea.Text.Length - 3)
          End If
          If UsersSearchArea.Text.EndsWith("...")
              UsersSearchArea.Text = UsersSearchArea.Text.Substring(0, UsersSearchArea.Text.Length - 3)
          End If
          ' Checked again because stripping can leave nothing to search for. For example, "......"
          ' becomes "..." and then "".
          If MiscUtils.IsValueSelected(Me.UsersSearchArea)
              Dim UsersSearchAreaWC As WhereClause = New WhereClause()
              UsersSearchAreaWC.iOR(UsersTable.fullname, BaseFilter.ComparisonOperator.Contains, MiscUtils.GetSelectedValue(Me.UsersSearchArea, CType(Me.GetFromSession(Me.UsersSearchArea), String)), True , False)
              UsersSearchAreaWC.iOR(UsersTable.UserName0, BaseFilter.ComparisonOperator.Contains, MiscUtils.GetSelectedValue(Me.UsersSearchArea, CType(Me.GetFromSession(Me.UsersSearchArea), String)), True , False)
            ' The name matches are ORed together and then ANDed into the outer clause. A record
            ' matches if either its full name or its user name contains the text.
            wc.iAND(UsersSearchAreaWC)
          End If
        End If
        
            Return wc
          
        End Function

        Public Overridable Function CreateWhereClause(ByVal searchText as String, ByVal fromSearchControl As String, ByVal AutoTypeAheadSearch as String, ByVal AutoTypeAheadWordSeparators as String) As WhereClause
          UsersTable.Instance.InnerFilter = Nothing
          Dim wc As WhereClause = New WhereClause()
          
          Dim relativePath as String = CStr(System.Web.HttpContext.Current.Session("AppRelatvieVirtualPath"))
          
          
        If MiscUtils.IsValueSelected(searchText) And fromSearchControl = "UsersSearchArea"
            Dim UsersSearchArea_formatedsearchText as String = searchText
            If searchText.StartsWith("...")
                UsersSearchArea_formatedsearchText = searchText.Substring(3, CInt(searchText.Length - 3))
            End If

            If UsersSearchArea_formatedsearchText.EndsWith("...")
                UsersSearchArea_formatedsearchText = UsersSearchArea_formatedsearchText.Substring(0, CInt(UsersSearchArea_formatedsearchText.Length - 3))
            End If
            UsersSearchArea_formatedsearchText = UsersSearchArea_formatedsearchText.Trim()
            If MiscUtils.IsValueSelected(UsersSearchArea_formatedsearchText)
                Dim UsersSearchAreaWC As WhereClause = New WhereClause()

        ' Word-start mode matches a column that begins with the text, or one that contains the
        ' text directly after AutoTypeAheadWordSeparators. Any other mode value falls back to a
        ' plain contains match.
        If StringUtils.InvariantLCase(AutoTypeAheadSearch) = StringUtils.InvariantLCase("WordsStartingWithSearchString") Then
                UsersSearchAreaWC.iOR(UsersTable.fullname, BaseFilter.ComparisonOperator.Starts_With,UsersSearchArea_formatedsearchText , True, False)
                UsersSearchAreaWC.iOR(UsersTable.fullname, BaseFilter.ComparisonOperator.Contains,AutoTypeAheadWordSeparators & UsersSearchArea_formatedsearchText , True, False)
                UsersSearchAreaWC.iOR(UsersTable.UserName0, BaseFilter.ComparisonOperator.Starts_With,UsersSearchArea_formatedsearchText , True, False)
                UsersSearchAreaWC.iOR(UsersTable.UserName0, BaseFilter.ComparisonOperator.Contains,AutoTypeAheadWordSeparators & UsersSearchArea_formatedsearchText , True, False)
        Else
                UsersSearchAreaWC.iOR(UsersTable.fullname, BaseFilter.ComparisonOperator.Contains,UsersSearchArea_formatedsearchText , True, False)
                UsersSearchAreaWC.iOR(UsersTable.UserName0, BaseFilter.ComparisonOperator.Contains,UsersSearchArea_formatedsearchText , True, False)
        End If
                wc.iAND(UsersSearchAreaWC)
            End If
        End If
          
            Return wc
          
        End Function
        Public Overridable Function GetAutoCompletionList_UsersSearchArea(ByVal prefixText As String, ByVal count As Integer) As String()
          'This function implements the logic for providing a list of suggestions for the control. You can override this function to change your list.
          Dim resultList As ArrayList = New ArrayList()
          
          Dim SearchColumnList As ArrayList = New ArrayList()
          Dim index As Integer = 0
          
          Dim wc As WhereClause = Me.CreateWhereClause(prefixText, "UsersSearchArea" , "WordsStartingWithSearchString", "[^a-zA-Z0-9]")
          
          ' Suggestions are read in pages of 100 records, at most 5 pages, so no more than 500
          ' records are scanned. Scanning stops early once count suggestions are collected.
          While resultList.Count < count AndAlso index < 5
            Dim recordList As UsersRecord() = UsersTable.GetRecords(wc, Nothing, index, 100)
            'recordList gives a record from the table
            Dim rec As UsersRecord = Nothing
            Dim resultItem As String = ""

            For Each rec In recordList
              If resultList.Count >= count Then
                Exit For
              End If
              Dim isAdded As Boolean
              resultItem = rec.Format(UsersTable.fullname)
              ' The full name is tried first. Only if it yields no new suggestion is the user name
              ' tried. Each record therefore adds at most one entry, unless the full name text was
              ' already in the list.
              If StringUtils.InvariantUCase(resultItem).Contains(StringUtils.InvariantUCase(prefixText)) Then
                isAdded = FormatSuggestions(prefixText, resultItem, 50, "AtBeginningOfMatchedString", "WordsStartingWithSearchString",  "[^a-zA-Z0-9]",resultList)
                If isAdded Then
                  Continue For
                End if
              End If
              
              resultItem = rec.Format(UsersTable.UserName0)
              If StringUtils.InvariantUCase(resultItem).Contains(StringUtils.InvariantUCase(prefixText)) Then
                isAdded = FormatSuggestions(prefixText, resultItem, 50, "AtBeginningOfMatchedString", "WordsStartingWithSearchString",  "[^a-zA-Z0-9]",resultList)
                  If isAdded
                  End if
              End If
        
              Next
              ' If less than the required number of records are fetched. No need to query the database again.
              If recordList.Length < 100 Then
                Exit While
              End if
              index += 1
            End While
          
          resultList.Sort()
          
          ' When the list is empty this declares New String(-1), which is a zero-length array, so
          ' an empty result is returned rather than Nothing.
          Dim strList As String() = New String(resultList.Count - 1) {}
          Array.Copy(resultList.ToArray(), strList, resultList.Count)

          Return strList
        End Function
        Public Overridable Function FormatSuggestions(ByVal prefixText As String, ByVal resultItem As String, ByVal columnLength As Integer, AutoTypeAheadDisplayFoundText as String, ByVal autoTypeAheadSearch as String, ByVal AutoTypeAheadWordSeparators as String, ByVal resultList As ArrayList) As Boolean
          'Any formatting of the text has to be dealt with here.
          Dim index As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
          
          Dim isAdded As Boolean = False
          Dim displaytext As String = ""
          Dim isWordsMatching As Boolean = False
          ' In word-start mode, a match in the middle of a word is moved to the separator in front
          ' of a word that starts with the prefix. A match at position 0 already starts a word.
          If StringUtils.InvariantLCase(autoTypeAheadSearch) = StringUtils.InvariantLCase("WordsStartingWithSearchString") And index <> 0 Then
          ' If searching for 'Words starting with search string', moving the index to beginning of the word where search begins.
            
            Dim startsWithMatchRegEx As Regex = new Regex(AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
            If startsWithMatchRegEx.IsMatch(resultItem) Then
              index = startsWithMatchRegEx.Match(resultItem).Index
              isWordsMatching = true
            End If
            If resultItem(index).ToString() <> " " Then
            ' If search begins in last letters starts of one word and end in first letters of next word.
              Dim nonStartsWithMatchRegEx As Regex = new Regex("\S*" & AutoTypeAheadWordSeparators & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
              If nonStartsWithMatchRegEx.IsMatch(resultItem) Then
                index = nonStartsWithMatchRegEx.Match(resultItem).Index
                isWordsMatching = true
              End If
            End If
          End If
          
          If index = 0 Or isWordsMatching  Or StringUtils.InvariantLCase(autoTypeAheadSearch) = StringUtils.InvariantLCase("AnywhereInString") Then
            If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText) = StringUtils.InvariantLCase("AtBeginningOfMatchedString") Then
              Dim sarchFirstWordRegEx As Regex = New Regex("\S*" & Regex.Escape(prefixText), RegexOptions.IgnoreCase)
              If StringUtils.InvariantLCase(autoTypeAheadSearch) = StringUtils.InvariantLCase("AnywhereInString") AndAlso sarchFirstWordRegEx.IsMatch(resultItem) Then
                index = sarchFirstWordRegEx.Match(resultItem).Index
                isWordsMatching = true
              End If
    
              ' The result is cut to columnLength characters, counting the "..." markers. With 50
              ' and an 80-character text: at index 0, 47 characters plus "..."; at index 10, "..."
              ' plus 44 characters plus "...".
              If Len(resultItem) - index <= columnLength Then
                If index = 0 Then
                  displaytext = resultItem
                Else
                  displaytext = "..." & resultItem.Substring(index, Len(resultItem) - index)
                End If
              Else
                If index = 0 Then
                  displaytext = resultItem.Substring(index, columnLength - 3) & "..."
                Else
                  displaytext = "..." & resultItem.Substring(index, columnLength - 6) & "..."
                End If
              End If
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText) = StringUtils.InvariantLCase("InMiddleOfMatchedString") Then
              Dim strPartitionSize As Integer = CInt(columnLength / 2)
              If Len(resultItem) <= columnLength Then
                displaytext = resultItem
              ElseIf (index + Len(prefixText) = columnLength) Then
                displaytext = resultItem.Substring(0, columnLength) & "..."
              ElseIf (Len(resultItem) - index < strPartitionSize) Then
                displaytext = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
              ElseIf (index <= strPartitionSize) Then
                displaytext = resultItem.Substring(0, columnLength) & "..."
              Else
                displaytext = "..." & resultItem.Substring(index - strPartitionSize, columnLength) & "..."
              End If
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText) = StringUtils.InvariantLCase("AtEndOfMatchedString") Then
              Dim matchCompleteWordRegEx As Regex = New Regex("\s", RegexOptions.IgnoreCase)
              If matchCompleteWordRegEx.IsMatch(resultItem, index + Len(prefixText)) Then
                index = matchCompleteWordRegEx.Match(resultItem, index + Len(prefixText)).Index
              Else
                ' If searched text is the last text.
                index = resultItem.Length
              End If
              If index > Len(resultItem) Then
                index = Len(resultItem)
              End If
              
              If index <= columnLength Then
                If index = Len(resultItem) Then
                  displaytext = resultItem.Substring(0, index)
                Else
                  displaytext = resultItem.Substring(0, index) & "..."
                End If
              Else
                If index = Len(resultItem) Then
                  displaytext = "..." & resultItem.Substring(index - (columnLength - 3), columnLength - 3)
                Else
                  displaytext = "..." & resultItem.Substring(index - (columnLength - 6), columnLength - 6) & "..."
                End If
              End If
            End If
          
            ' Hide rest of the rows. Show only the data with in one row.
            Dim nextRowStartIndex1 As Integer = displaytext.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)
            ' Only the line that holds the match is kept. Text from the first line break after the
            ' match is dropped, and a trailing "..." is preserved.
            Dim regExpr1 As Regex = New Regex("(" & vbCrLf & "|" & vbLf & ")", RegexOptions.IgnoreCase)
            Dim nextRowStartIndex4 As Integer = -1
            If regExpr1.IsMatch(displaytext, nextRowStartIndex1) Then
              nextRowStartIndex4 = regExpr1.Match(displaytext, nextRowStartIndex1).Index
            End If
            If (nextRowStartIndex4 > -1) Then
              If displaytext.EndsWith("...") Then
                displaytext = displaytext.Substring(0, nextRowStartIndex4) & "..."
              Else
                displaytext = displaytext.Substring(0, nextRowStartIndex4)
              End If
            End If

            ' Hide white spaces in start of data to show relavent data in list 
            Dim regExpr As Regex = New Regex("(" & vbCrLf & "|" & vbLf & ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
            Dim nextRowStartIndex2 As Integer = -1
            If regExpr.IsMatch(displaytext, nextRowStartIndex1) Then
              nextRowStartIndex2 = regExpr.Match(displaytext, nextRowStartIndex1).Index
            End If
            If (nextRowStartIndex2 > -1) Then
              If displaytext.StartsWith("...") Then
                displaytext = "..." & displaytext.Substring(nextRowStartIndex2 + regExpr.Match(displaytext, nextRowStartIndex1).Length)
              Else
                displaytext = displaytext.Substring(nextRowStartIndex2 + regExpr.Match(displaytext, nextRowStartIndex1).Length)
              End If
            End If
          
            ' A duplicate display text is not added and returns False, so the caller then tries
            ' the user name for the same record.
            If Not displaytext Is Nothing AndAlso Not resultList.Contains(displaytext) Then
              resultList.Add(displaytext)
              isAdded = True
            End If
          End If
          Return isAdded
        End Function

        Protected Overridable Sub GetPageSize()
            
            ' Retrieve the pagesize from the pagesize control.
            
            If Me.UsersPagination.PageSize.Text.Trim <> "" Then
              Try
      
              Catch ex As Exception
                ' Ignore if value in textbox is invalid.
              End Try
            End If
          
        End Sub
        
        Protected Overridable Sub AddNewRecords()

          
          Dim newRecordList As ArrayList = New ArrayList()

          ' The DataChanged property is set to True when add, edit or delete actions occur. It is
          ' used on Postback operations to determine if the database should be re-queried.  In some
          ' cases, like when a new record has been entered, or the sort order has changed, the
          ' SQL query does not have to be performed again.  
          ' Note: Any 'Add' and 'Delete' operations should write their changes to ViewState, so
          ' that these changes are not lost on PostBack operations, which may not
          ' perform a database query

          ' Loop though all the record controls and if the record control
          ' does not have a unique record id set, then create a record
          ' and add to the list.

          ' This is necessary because the Add New Record button only sets 
          ' a flag to add a new record.  It does not actually save the record.
          ' Usually, a record is written to the database when a unique key is obtained.
          ' In this application architecture, this can occur when a primary key column
          ' is manually entered by the user on a form record or by selecting a foreign 
          ' key value for a new record entry.
          ' The unique key for a record may also be available if the underlying database
          ' generates a unique value when the row is created.
          ' In such cases, the AddNewRecord method should be overriden to store the 
          ' unique database key and then call the Save method on the 
          ' for the record.
          If Not Me.ResetData Then
              ' Skipped when ResetData is set, so after a save or delete the unsaved new rows are
              ' not carried into the reload.
              For Each recControl As UsersTableControlRow In Me.GetRecordControls()
                  If recControl.Visible AndAlso recControl.IsNewRecord
                    
                      Dim rec As CMSPro.Business.UsersRecord = new CMSPro.Business.UsersRecord()
                         
          
            If recControl.email.Text <> "" Then
              rec.Parse(recControl.email.Text, UsersTable.email)
            End If
                  
            If recControl.fullname.Text <> "" Then
              rec.Parse(recControl.fullname.Text, UsersTable.fullname)
            End If
                  
            If recControl.UserName1.Text <> "" Then
              rec.Parse(recControl.UserName1.Text, UsersTable.UserName0)
            End If
                 
                      newRecordList.Add(rec)
                  End If
              Next

          End If

          ' Add any new record to the list.
          Dim index As Integer = 0
          ' Each blank record requested by AddNewRecord is inserted at the front of the list,
          ' ahead of the rows rebuilt from the form.
          for index = 1 to Me.AddNewRecord
              newRecordList.Insert(0, new CMSPro.Business.UsersRecord())
          Next
          
          ' Cleared so the same blank rows are not added again on the next LoadData.
          Me.AddNewRecord = 0

          ' Finally, add any new records to the DataSource.
          If newRecordList.Count > 0 Then
            Dim finalList As ArrayList = new ArrayList(Me.DataSource)
            ' New and unsaved records are placed before the database records in the displayed
            ' list.
            finalList.InsertRange(0, newRecordList)
            
            Me.DataSource = DirectCast(finalList.ToArray(GetType(CMSPro.Business.UsersRecord)), CMSPro.Business.UsersRecord())
          End If

        End Sub

        Public Sub AddToDeletedRecordIds(ByVal rec As UsersTableControlRow)
          ' A new record has no stored id to delete, so it is not tracked.
          if rec.IsNewRecord
            Return
          End If

          If Not Me.DeletedRecordIds Is Nothing AndAlso Me.DeletedRecordIds.Trim <> "" Then
            ' Ids are stored as "[id1],[id2]". The brackets keep id "1" from matching inside
            ' "[12]" in InDeletedRecordIds.
            Me.DeletedRecordIds &= ","
          End If

          Me.DeletedRecordIds &= "[" & rec.RecordUniqueId & "]"
        End Sub

        Private Function InDeletedRecordIds(ByVal rec As UsersTableControlRow) As Boolean
          If Me.DeletedRecordIds Is nothing OrElse Me.DeletedRecordIds.Trim = "" Then
            Return False
          End If
          
          Return Me.DeletedRecordIds.IndexOf("[" & rec.RecordUniqueId & "]") >= 0
        End Function

        Public Property DeletedRecordIds() As String
          Get
            Return Me._DeletedRecordIds
          End Get
          Set
            Me._DeletedRecordIds = Value
          End Set
        End Property
        Private _DeletedRecordIds As String

        
        Public Overridable Function CreateWhereClause_UsersSearchArea() As WhereClause
          Dim wc As WhereClause = New WhereClause()

          ' Create a where clause for the filter UsersSearchArea.
          ' This function is called by the LoadData method to populate the 
          ' UsersSearchArea filter.  
      
          
          Return wc
        End Function

        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
          ' The PreRender event is raised just before the page is displayed. 
          ' The LoadData method is called here because changes made during Postback events 
          ' may affect the data displayed in the table control.  By delaying the LoadData until
          ' just before display, the processing overhead of multiple data loads is 
          ' eliminated.  
          Try
            ' Start a transaction for the database.
            DbUtils.StartTransaction

            ' Reloads only when something changed or the page was refreshed, and never after an
            ' error. An earlier handler's alert would otherwise be followed by a reload with bad
            ' state.
            If (Not Me.Page.ErrorOnPage) AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
   
               ' Re-load the data and re-bind it to the user interface controls.
               ' This typically occurs on a postback where an operation has
               ' changed the values displayed in the table.
               Me.LoadData
               Me.DataBind

            End If

    
          Catch ex As Exception
            ' Report the error message to the end user
           MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
          Finally
            DbUtils.EndTransaction
          End Try

          
        End Sub
        
        ' ViewState saving functions
        Protected Overrides Sub SaveControlsToSession()
          MyBase.SaveControlsToSession
        
        ' Save filter controls to values to session.
  
          Me.SaveToSession(Me.UsersSearchArea, Me.UsersSearchArea.Text)
          
          ' Save table control properties to the session.
          
            If Not Me.CurrentSortOrder Is Nothing Then
              ' These session keys must match the ones Control_Init reads and
              ' ClearControlsFromSession removes.
              Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
            End If
            Me.SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
            Me.SaveToSession(Me, "Page_Size", Me.PageSize.ToString())
          
            Me.SaveToSession(Me, "DeletedRecordIds", CType(Me.DeletedRecordIds, String))
          
        
        End Sub
         Protected Sub SaveControlsToSession_Ajax()
        
        ' Save filter controls to values to session.
  
          Me.SaveToSession("UsersSearchArea_Ajax", Me.UsersSearchArea.Text)
          HttpContext.Current.Session("AppRelatvieVirtualPath") = Me.Page.AppRelativeVirtualPath
        
        End Sub
        Protected Overrides Sub ClearControlsFromSession()
          MyBase.ClearControlsFromSession
        
        ' Clear filter controls values from the session.
  
          Me.RemoveFromSession(Me.UsersSearchArea)
          
          ' Clear table properties from the session.
          
          Me.RemoveFromSession(Me, "Order_By")
          Me.RemoveFromSession(Me, "Page_Index")
          Me.RemoveFromSession(Me, "Page_Size")
          
          Me.RemoveFromSession(Me, "DeletedRecordIds")
          
        End Sub

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
          MyBase.LoadViewState(savedState)
  
          ' ViewState uses the key "UsersTableControl_OrderBy", while the session uses "Order_By".
          ' Without a saved order, the same default as Control_Init applies.
          Dim orderByStr As String = CType(ViewState("UsersTableControl_OrderBy"), String)
          
          If orderByStr IsNot Nothing AndAlso orderByStr.Trim <> "" Then
            Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(orderByStr)
          Else
            Me.CurrentSortOrder = New OrderBy(True, True)
          End If
          
          
          ' PageIndex and PageSize are changed only when a value was saved, so the values
          ' Control_Init set stand otherwise.
          Dim pageIndexStr As String = CType(Me.ViewState("Page_Index"), String)
          if pageIndexStr IsNot Nothing
            Me.PageIndex = CInt(pageIndexStr)
          End If
        
          Dim pageSizeStr As String = CType(Me.ViewState("Page_Size"), String)
          if pageSizeStr IsNot Nothing
            Me.PageSize = CInt(pageSizeStr)
          End If
          
        
            Me.DeletedRecordIds = CType(Me.ViewState("DeletedRecordIds"), String)
        End Sub

        Protected Overrides Function SaveViewState() As Object
          
           ' Save pagination state.
          
          If Not (Me.CurrentSortOrder Is Nothing) Then
             ' State is written before MyBase.SaveViewState so that it is part of the returned
             ' state. Writes after that call would be lost.
             ViewState("UsersTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
          End If
          ViewState("Page_Index") = Me.PageIndex
          ViewState("Page_Size") = Me.PageSize
          
      
            ViewState("DeletedRecordIds") = Me.DeletedRecordIds
         
          Return MyBase.SaveViewState()
 
        End Function

        ' Generate the event handling functions for pagination events.
        
        ' event handler for ImageButton
        Public Overridable Sub UsersPagination_FirstPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
          
            Try
            
          ' Set to first page.
          Me.PageIndex = 0
          Me.DataChanged = True
          
            Catch ex As Exception
              ' Report the error message to the end user
              Me.Page.ErrorOnPage = True
              
    MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
              
            End Try
          
        End Sub
        
        
        ' event handler for ImageButton
        Public Overridable Sub UsersPagination_LastPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
          
            Try
            
          ' Set to last page.
          Me.DisplayLastPage = True
          Me.DataChanged = True
          
            Catch ex As Exception
              ' Report the error message to the end user
              Me.Page.ErrorOnPage = True
              
    MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
              
            End Try
          
        End Sub
        
        
        ' event handler for ImageButton
        Public Overridable Sub UsersPagination_NextPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
          
            Try
            
          ' Go to the next page in the set.
          Me.PageIndex += 1
          Me.DataChanged = True
          
            Catch ex As Exception
              ' Report the error message to the end user
              Me.Page.ErrorOnPage = True
              
    MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
              
            End Try
          
        End Sub
        
        
        ' event handler for Button with Layout
        Public Overridable Sub UsersPagination_PageSizeButton_Click(ByVal sender As Object, ByVal args As EventArgs)
          
            Try
            
          ' Setting DataChanged to True results in the page being refreshed with the
          ' current filter and sort criteria.
          Me.DataChanged = True
          Me.PageSize = Integer.Parse(Me.UsersPagination.PageSize.Text)
          Me.PageIndex = Integer.Parse(Me.UsersPagination.CurrentPage.Text) - 1
          
            Catch ex As Exception
              ' Report the error message to the end user
              Me.Page.ErrorOnPage = True
              
    MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
              
            End Try
          
        End Sub
        
        
        ' event handler for ImageButton
        Public Overridable Sub UsersPagination_PreviousPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
          
            Try
            
          ' Go to the previous page.
          If (Me.PageIndex > 0) Then
            Me.PageIndex -= 1
            Me.DataChanged = True
          End If
          
            Catch ex As Exception
              ' Report the error message to the end user
              Me.Page.ErrorOnPage = True
              
    MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
              
            End Try
          
        End Sub
        
        
        ' Generate event handlers for the sort button controls.
        
        ' event handler for LinkButton
      Public Overridable Sub emailLabel1_Click(ByVal sender As Object, ByVal args As EventArgs)
        ' Clicking the column already in the sort reverses its direction. Any other column
        ' replaces the whole sort with that column ascending.
        Dim definedOrder As OrderByItem = Me.CurrentSortOrder.Find(UsersTable.email)
        if Not definedOrder Is Nothing
            ' The sort order for this column is already defined. Therefore reverse the current sort direction.
            definedOrder.Reverse()
        Else
            ' The sort order for this column is not yet defined. Add the sort order with "ascending" direction.
            Me.CurrentSortOrder.Reset()
            Me.CurrentSortOrder.Add(UsersTable.email, OrderByItem.OrderDir.Asc)
        End If
        
        ' Set the data changed flag
        Me.DataChanged = True
        
      End Sub
      
      ' event handler for LinkButton
      Public Overridable Sub fullnameLabel_Click(ByVal sender As Object, ByVal args As EventArgs)
        Dim definedOrder As OrderByItem = Me.CurrentSortOrder.Find(UsersTable.fullname)
        if Not definedOrder Is Nothing
            ' The sort order for this column is already defined. Therefore reverse the current sort direction.
            definedOrder.Reverse()
        Else
            ' The sort order for this column is not yet defined. Add the sort order with "ascending" direction.
            Me.CurrentSortOrder.Reset()
            Me.CurrentSortOrder.Add(UsersTable.fullname, OrderByItem.OrderDir.Asc)
        End If
        
        ' Set the data changed flag
        Me.DataChanged = True
        
      End Sub
      
      ' event handler for LinkButton
      Public Overridable Sub usernameLabel1_Click(ByVal sender As Object, ByVal args As EventArgs)
        Dim definedOrder As OrderByItem = Me.CurrentSortOrder.Find(UsersTable.UserName0)
        if Not definedOrder Is Nothing
            ' The sort order for this column is already defined. Therefore reverse the current sort direction.
            definedOrder.Reverse()
        Else
            ' The sort order for this column is not yet defined. Add the sort order with "ascending" direction.
            Me.CurrentSortOrder.Reset()
            Me.CurrentSortOrder.Add(UsersTable.UserName0, OrderByItem.OrderDir.Asc)
        End If
        
        ' Set the data changed flag
        Me.DataChanged = True
        
      End Sub
      

        ' Generate the event handling functions for button events.
        
        ' event handler for ImageButton
        
        Public Overridable Sub UsersDeleteButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
          
          Try
            ' Enclose all database retrieval/update code within a Transaction boundary
            DbUtils.StartTransaction
            
            ' A browser refresh re-posts the last click, and this check keeps the deletion from
            ' running twice.
            If Not Me.Page.IsPageRefresh Then

          ' Deletion is immediate here, not deferred. If no row is selected it throws, the
          ' transaction is rolled back and an alert is shown.
          Me.DeleteSelectedRecords(False)
          
            End If
            Me.Page.CommitTransaction(sender)

          Catch ex As Exception
            ' Report the error message to the end user
            Me.Page.RollBackTransaction(sender)
            Me.Page.ErrorOnPage = True
            
    MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
          Finally
             DbUtils.EndTransaction
          End Try
        
        End Sub
        
        
        ' event handler for ImageButton
        
        Public Overridable Sub UsersNewButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
      
            Dim url As String = "../users/AddUsersPage.aspx"
          
            Dim bSuccess As Boolean = True
            Dim nextUrl As string = Nothing
          ' Any code written within the Try block can be rolled back by 
          ' the exception handling code in the Catch block.
         Dim matchAjaxTabRegularExpression_Page As String = Nothing
        Dim replaceAjaxTabFunction_Page As String = Nothing
        Dim ajaxTabFunctionText_Page As String = Nothing
          Try
          
            ' Open the Database connection and start the transaction.  This transaction
            ' will be closed in the Finally block.
            DbUtils.StartTransaction
            
          ' Presave logic.
          
          
            url = Me.ModifyRedirectUrl(url, "",  False )
            url = Me.Page.ModifyRedirectUrl(url, "",  False )
        
            
          ' Post-save logic.
          
            Me.Page.CommitTransaction(sender)
          Catch ex As Exception
            ' Roll back the transaction.
            Me.Page.RollBackTransaction(sender)
            bSuccess = False
            Me.Page.ErrorOnPage = True
            
            ' Report the error message to the end user
    MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
          Finally
            ' Close the database connection.
            DbUtils.EndTransaction
          End Try
          ' Code that is always executed.
          
        If bSuccess then
          ' Filter, sort and paging settings are saved so they can be restored when the user
          ' returns to this page.
          Me.Page.ShouldSaveControlsToSession = True
 
          Page.Response.Redirect(url)
        
        ElseIf Not nextUrl is Nothing AndAlso Not bSuccess Then
         
          Me.Page.ShouldSaveControlsToSession = True
          Me.Page.CloseWindow(True)
        
        End If
  
            
        End Sub
        
        
        ' event handler for ImageButton
        Public Overridable Sub UsersSearchButton_Click(ByVal sender As Object, ByVal args As EventArgs)
          
            Try
            
          ' Setting DataChanged to True results in the page being refreshed with the
          ' current filter and sort criteria.
          Me.DataChanged = True
          
            Catch ex As Exception
              ' Report the error message to the end user
              Me.Page.ErrorOnPage = True
              
    MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
              
            End Try
          
        End Sub
        
        
        ' Generate the event handling functions for others
          
          Public ReadOnly Property emailLabel1() As System.Web.UI.WebControls.LinkButton
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "emailLabel1"), System.Web.UI.WebControls.LinkButton)
          End Get
          End Property
        
          Public ReadOnly Property fullnameLabel() As System.Web.UI.WebControls.LinkButton
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "fullnameLabel"), System.Web.UI.WebControls.LinkButton)
          End Get
          End Property
        
          Public ReadOnly Property usernameLabel1() As System.Web.UI.WebControls.LinkButton
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "usernameLabel1"), System.Web.UI.WebControls.LinkButton)
          End Get
          End Property
        
          Public ReadOnly Property UsersDeleteButton() As System.Web.UI.WebControls.ImageButton
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersDeleteButton"), System.Web.UI.WebControls.ImageButton)
          End Get
        End Property
     
          Public ReadOnly Property UsersNewButton() As System.Web.UI.WebControls.ImageButton
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersNewButton"), System.Web.UI.WebControls.ImageButton)
          End Get
        End Property
     
          Public ReadOnly Property UsersPagination() As CMSPro.UI.IPagination
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersPagination"), CMSPro.UI.IPagination)
          End Get
        End Property
     
          Public ReadOnly Property UsersSearchArea() As System.Web.UI.WebControls.TextBox
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersSearchArea"), System.Web.UI.WebControls.TextBox)
          End Get
        End Property
     
          Public ReadOnly Property UsersSearchButton() As CMSPro.UI.IThemeButton
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersSearchButton"), CMSPro.UI.IThemeButton)
          End Get
        End Property
     
          Public ReadOnly Property UsersTitle() As System.Web.UI.WebControls.Literal
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersTitle"), System.Web.UI.WebControls.Literal)
          End Get
          End Property
        
          Public ReadOnly Property UsersToggleAll() As System.Web.UI.WebControls.CheckBox
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersToggleAll"), System.Web.UI.WebControls.CheckBox)
          End Get
          End Property
        
          Public ReadOnly Property UsersTotalItems() As System.Web.UI.WebControls.Label
          Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersTotalItems"), System.Web.UI.WebControls.Label)
          End Get
          End Property
        
        Public Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
            if Not AreAnyUrlParametersForMe(url, arg) Then
                Return (url)
            End If
            
            Dim recCtl As UsersTableControlRow = Me.GetSelectedRecordControl()
            
            ' A URL with "{" placeholders needs a selected row to fill them, so it fails without
            ' one. Only the first selected row is used.
            If recCtl Is Nothing AndAlso url.IndexOf("{") >= 0 Then
              ' Localization.
              Throw new Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If
            
            Dim rec As CMSPro.Business.UsersRecord = Nothing
            If recCtl IsNot Nothing Then
                rec = recCtl.GetRecord()
            End If
            Return ModifyRedirectUrl(url, arg, rec , bEncrypt )
        End Function

        Public Function GetSelectedRecordIndex() As Integer
            Dim counter As Integer = 0
            Dim recControl As UsersTableControlRow
            For Each recControl In Me.GetRecordControls()
                ' The result is the position among all rows, hidden ones included, or -1 when none
                ' is checked.
                If recControl.UsersRecordRowSelection.Checked Then
                    Return counter
                End If
                counter += 1
            Next
            Return  -1
        End Function

        Public Function GetSelectedRecordControl() As UsersTableControlRow
            Dim selectedList() As UsersTableControlRow = Me.GetSelectedRecordControls()
            If selectedList.Length = 0 Then
                    Return Nothing
            End If
            Return selectedList(0)
          
        End Function

        Public Function GetSelectedRecordControls() As UsersTableControlRow()

            Dim selectedList As ArrayList = New ArrayList(25)
            Dim recControl As UsersTableControlRow
            For Each recControl In Me.GetRecordControls()
                If recControl.UsersRecordRowSelection.Checked Then
                    selectedList.Add(recControl)
                End If
            Next
            Return DirectCast(selectedList.ToArray(GetType(UsersTableControlRow)), UsersTableControlRow())
        End Function

        Public Overridable Sub DeleteSelectedRecords(ByVal deferDeletion As Boolean)
            Dim recList() As UsersTableControlRow = Me.GetSelectedRecordControls()
            If recList.Length = 0 Then
              ' Localization.
              Throw new Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
            End If
            
            Dim recCtl As UsersTableControlRow
            For Each recCtl In recList
                if deferDeletion then
                    If Not recCtl.IsNewRecord Then
                
                        Me.AddToDeletedRecordIds(recCtl)
                    
                    End If
                    recCtl.Visible = False
                
                    recCtl.UsersRecordRowSelection.Checked = False
                
                Else
                
                    recCtl.Delete()
                
                    ' Setting the DataChanged to True results in the page being refreshed with
                    ' the most recent data from the database.  This happens in PreRender event
                    ' based on the current sort, search and filter criteria.
                    Me.DataChanged = True
                    Me.ResetData = True
                
                End If
            Next
        End Sub

        

        
        Public Function GetRecordControls() As UsersTableControlRow()
            Dim recList As ArrayList = New ArrayList()
            Dim El As Repeater = CType(Me.FindControl("UsersTableControlRepeater"), Repeater) 
                    
            ' Rows come back in repeater order, which is the order of DataSource after binding.
            For Each recCtl As RepeaterItem In El.Items
               Dim recControl As UsersTableControlRow = CType(recCtl.FindControl("UsersTableControlRow"), UsersTableControlRow)
               recList.Add(recControl)
            Next

            Return DirectCast(recList.ToArray(GetType(UsersTableControlRow)), UsersTableControlRow())
        End Function

        Public Property PageSize() As Integer
            Get
                Return Me._PageSize
            End Get
            Set
                Me._PageSize = Value
            End Set
        End Property
        Private _PageSize As Integer

        Public Property PageIndex() As Integer
            Get
                Return Me._PageIndex
            End Get
            Set
                Me._PageIndex = Value
            End Set
        End Property
        Private _PageIndex As Integer

        Public Property TotalRecords() As Integer
            Get
                Return Me._TotalRecords
            End Get
            Set
                ' TotalPages is derived here and nowhere else in this class, so PageSize must be
                ' set before TotalRecords is assigned. For example, 45 records at a page size of
                ' 20 gives Ceiling(2.25) = 3 pages. The division is floating point, so no records
                ' gives 0 pages. If PageSize is 0 or negative, TotalPages keeps whatever value it
                ' had before.
                If Me.PageSize > 0 Then
                  Me.TotalPages = CInt(Math.Ceiling(value / Me.PageSize))
                End If
                Me._TotalRecords = Value
            End Set
        End Property
        Private _TotalRecords As Integer

        Public Property TotalPages() As Integer
            Get
                Return Me._TotalPages
            End Get
            Set
                Me._TotalPages = Value
            End Set
        End Property
        Private _TotalPages As Integer

        Public Property DisplayLastPage() As Boolean
            Get
                Return Me._DisplayLastPage
            End Get
            Set
                Me._DisplayLastPage = Value
            End Set
        End Property
        Private _DisplayLastPage As Boolean

        Public Property DataChanged() As Boolean
          Get
            Return Me._DataChanged
          End Get
          Set
            Me._DataChanged = Value
          End Set
        End Property
        Private _DataChanged As Boolean = False

       Public Property ResetData() As Boolean
          Get
            Return Me._ResetData
          End Get
          Set
            Me._ResetData = Value
          End Set
        End Property
        Private _ResetData As Boolean = False

        Public Property AddNewRecord() As Integer
          Get
            Return Me._AddNewRecord
          End Get
          Set
            Me._AddNewRecord = Value
          End Set
        End Property
        Private _AddNewRecord As Integer = 0

        Public Property CurrentSortOrder() As OrderBy
          Get
            Return Me._CurrentSortOrder
          End Get
          Set
            Me._CurrentSortOrder = Value
          End Set
        End Property
        Private _CurrentSortOrder As OrderBy = Nothing

        Public Property DataSource() As CMSPro.Business.UsersRecord()
          Get
            Return Me._DataSource
          End Get
          Set
            Me._DataSource = value
          End Set
        End Property
        Private _DataSource() As CMSPro.Business.UsersRecord  = Nothing
        
#Region "Helper Properties"
        
        Public ReadOnly Shadows Property Page() As BaseApplicationPage
          Get
            ' Any other page type throws an InvalidCastException here.
            Return DirectCast(MyBase.Page, BaseApplicationPage)
          End Get
        End Property
#End Region

    End Class
    
#End Region
    
  
End Namespace
