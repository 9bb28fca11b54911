#Region "Imports statements"

Imports Microsoft.VisualBasic
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CMSPro.UI
Imports CMSPro.Business

#End Region

Namespace UI.Controls.EditUsersPage

#Region "BaseUserRolesTableControl Class"

#Region "Section 1: Do not modify this section."
Public Class BaseUserRolesTableControl
        Inherits CMSPro.UI.BaseApplicationTableControl

#Region "Event Handlers"

    Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

        ' Setup the filter and sort events.
        
          AddHandler Me.UserRolesPagination.FirstPage.Click, AddressOf UserRolesPagination_FirstPage_Click
          AddHandler Me.UserRolesPagination.LastPage.Click, AddressOf UserRolesPagination_LastPage_Click
          AddHandler Me.UserRolesPagination.NextPage.Click, AddressOf UserRolesPagination_NextPage_Click
          AddHandler Me.UserRolesPagination.PageSizeButton.Click, AddressOf UserRolesPagination_PageSizeButton_Click
          AddHandler Me.UserRolesPagination.PreviousPage.Click, AddressOf UserRolesPagination_PreviousPage_Click
          AddHandler Me.ProjectIDLabel1.Click, AddressOf ProjectIDLabel1_Click
          AddHandler Me.RoleIDLabel1.Click, AddressOf RoleIDLabel1_Click
          AddHandler Me.UserRolesAddButton.Click, AddressOf UserRolesAddButton_Click
  
        ' Load default values in pagination controls.

        If Me.InSession(Me, "Order_By") Then
            ' The sort saved by SaveControlsToSession is restored as XML. Without it, a default
            ' OrderBy is used.
            Me.CurrentSortOrder = OrderBy.FromXmlString(Me.GetFromSession(Me, "Order_By", Nothing))
        Else
            Me.CurrentSortOrder = New OrderBy(True, True)
        End If

        ' CInt throws if the stored text is not a number. The defaults are 10 rows per page and
        ' the first page.
        Me.PageSize = CInt(Me.GetFromSession(Me, "Page_Size", "10"))
        Me.PageIndex = CInt(Me.GetFromSession(Me, "Page_Index", "0"))

        ' Session values are used once and then removed. On a postback, LoadViewState runs after
        ' Init and overrides the sort and page values read here.
        Me.ClearControlsFromSession()
    End Sub

    Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The session key must keep this exact spelling, because the search overload of
        ' CreateWhereClause reads it back.
        Me.SaveControlsToSession_Ajax()
    End Sub

#End Region

#Region "Helper Properties"
    
    Public Property DeletedRecordIds() As String
        Get
            Return Me._DeletedRecordIds
        End Get
        Set(ByVal value As String)
            Me._DeletedRecordIds = value
        End Set
    End Property
    Private _DeletedRecordIds As String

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

    Public Property TotalRecords() As Integer
        Get
            Return Me._TotalRecords
        End Get
        Set(ByVal value As Integer)
            ' TotalPages is worked out here, so PageSize must be set before TotalRecords. Example:
            ' 23 records with PageSize 10 gives Ceiling(2.3) = 3 pages. With PageSize 0 or less,
            ' TotalPages keeps its old value.
            If Me.PageSize > 0 Then _
                Me.TotalPages = CInt(Math.Ceiling(value / Me.PageSize))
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

    Public Property DisplayLastPage() As Boolean
        Get
            Return Me._DisplayLastPage
        End Get
        Set(ByVal value As Boolean)
            Me._DisplayLastPage = value
        End Set
    End Property
    Private _DisplayLastPage As Boolean

    Public Property DataChanged() As Boolean
        Get
            Return Me._DataChanged
        End Get
        Set(ByVal value As Boolean)
            Me._DataChanged = value
        End Set
    End Property
    Private _DataChanged As Boolean = False

    Public Property ResetData() As Boolean
        Get
            Return Me._ResetData
        End Get
        Set(ByVal value As Boolean)
            Me._ResetData = value
        End Set
    End Property
    Private _ResetData As Boolean = False

    Public Property AddNewRecord() As Integer
        Get
            Return Me._AddNewRecord
        End Get
        Set(ByVal value As Integer)
            Me._AddNewRecord = value
        End Set
    End Property
    Private _AddNewRecord As Integer = 0

    Public Property CurrentSortOrder() As OrderBy
        Get
            Return Me._CurrentSortOrder
        End Get
        Set(ByVal value As OrderBy)
            Me._CurrentSortOrder = value
        End Set
    End Property
    Private _CurrentSortOrder As OrderBy = Nothing

    Public Property DataSource() As UserRolesRecord()
        Get
            Return Me._DataSource
        End Get
        Set(ByVal value As UserRolesRecord())
            Me._DataSource = value
        End Set
    End Property
    Private _DataSource() As UserRolesRecord = Nothing

#Region "Helper Functions"

	#Region "Migration"
	
	public overridable sub LoadData()
		Try
			Dim wc As WhereClause = Me.CreateWhereClause()
			If Not wc Is Nothing AndAlso Not wc.RunQuery Then
				' Initialize an empty array of records
				Dim alist As ArrayList = New ArrayList(0)
				Me.DataSource = DirectCast(alist.ToArray(GetType(CMSPro.Business.UserRolesRecord)), UserRolesRecord())
				
				' Add records to the list if needed.
				Me.AddNewRecords()
				Return
			End If
	
			Dim orderByClause As OrderBy = Me.CreateOrderBy()
	
			' Get the pagesize from the pagesize control.
			Me.GetPageSize()
			
			' TotalRecords must be set before the PageIndex clamp below, because setting it
			' recomputes TotalPages.
			Me.TotalRecords = CMSPro.Business.UserRolesTable.GetRecordCount(wc)

			' Calculate Total number of pages from total records and Pagesize
			If Me.TotalPages <= 0 OrElse Me.PageIndex < 0 Then
				Me.PageIndex = 0
			ElseIf Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages Then
				Me.PageIndex = Me.TotalPages - 1
			End If

			' For an Add New postback the rows are rebuilt from what is on screen, not re-queried.
			' This keeps edits not yet saved. GetUIData copies the posted values into each record.
			If Me.TotalRecords <= 0 Then
				' No records matching query. Initialize an empty array of records
				Dim alist As ArrayList = New ArrayList(0)
				Me.DataSource = DirectCast(alist.ToArray(GetType(CMSPro.Business.UserRolesRecord)), UserRolesRecord())
			ElseIf Me.AddNewRecord > 0 Then
				' Postback caused by "Add New" button
				' This case is handled differently. We get all displayed records and add an empty record to the end.
				
				Dim alist As ArrayList = new ArrayList()
				
				For each urtc As UserRolesTableControlRow in  Me.GetRecordControls()
					' New rows are left out here because AddNewRecords re-creates them from their
					' rows below.
					If Not urtc.IsNewRecord Then
						urtc.DataSource = urtc.GetRecord()
						urtc.GetUIData()
						alist.Add(urtc.DataSource)
					End If
				Next

				Me.DataSource = DirectCast(alist.ToArray(GetType(CMSPro.Business.UserRolesRecord)), UserRolesRecord())

			Else
				' Get the records from the database
				Me.DataSource = CMSPro.Business.UserRolesTable.GetRecords(wc, orderByClause, Me.PageIndex, Me.PageSize)
			End If

			' Add any new records the user has added
			Me.AddNewRecords()
			
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	#End Region

#End Region

#Region "Standard Reference Code"
    
    ' ShowData Part 2: Databind
    
    Public Overrides Sub DataBind()
        ' The DataBind method binds the user interface controls to
        ' data values from the database record.
        
        MyBase.DataBind()

        ' Make sure that the DataSource is initialized.
        If Me.DataSource Is Nothing Then
            ' With no DataSource, nothing is bound, and the pagination labels keep their earlier
            ' values.
            Return
        End If

        ' Setup the pagination controls.
        Me.PreFetchForeignKeyValues()

        BindPaginationControls()

        ' Bind the repeater with the list of records to expand the UI.
        Dim rep As Repeater = CType(Me.FindControl("UserRolesTableControlRepeater"), Repeater)
        rep.DataSource = Me.DataSource
        rep.DataBind()

        Dim recCtl As UserRolesTableControlRow
        
        ' Loop through all rows in the table, set its DataSource and call DataBind().
        Dim recIndex As Integer = 0
        Dim repItem As RepeaterItem
        For Each repItem In rep.Items
            ' This relies on repeater items matching DataSource entries one to one and in order.
            ' Rows marked for deletion are still bound, but they are hidden.
            recCtl = DirectCast(repItem.FindControl("UserRolesTableControlRow"), UserRolesTableControlRow)
            recCtl.DataSource = Me.DataSource(recIndex)
            recCtl.DataBind()
            recCtl.Visible = Not Me.InDeletedRecordIds(recCtl)
            recIndex += 1
        Next
    End Sub

    Public Sub PreFetchForeignKeyValues()
        If Me.DataSource Is Nothing Then Return
        
		Page.PregetDfkaRecords(UserRolesTable.ProjectID, Me.DataSource)
		Page.PregetDfkaRecords(UserRolesTable.RoleID, Me.DataSource)

    End Sub

    Protected Overridable Sub BindPaginationControls()
        ' Setup the pagination controls.

        ' Bind the buttons for UserRolesTableControl pagination.

        Me.UserRolesPagination.FirstPage.Enabled = Not (Me.PageIndex = 0)
        ' With no pages, TotalPages - 1 is -1, so the equality test would leave Last and Next
        ' enabled. The TotalPages = 0 checks turn them off.
        Me.UserRolesPagination.LastPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
        If Me.TotalPages = 0 Then
            Me.UserRolesPagination.LastPage.Enabled = False
        End If
        Me.UserRolesPagination.NextPage.Enabled = Not (Me.PageIndex = Me.TotalPages - 1)
        If Me.TotalPages = 0 Then
            Me.UserRolesPagination.NextPage.Enabled = False
        End If
        Me.UserRolesPagination.PreviousPage.Enabled = Not (Me.PageIndex = 0)

        ' Bind the pagination labels.
        
        If Me.TotalPages > 0 Then
            Me.UserRolesPagination.CurrentPage.Text = (Me.PageIndex + 1).ToString()
        Else
            ' The page number shown is 1-based, and "0" means there are no pages.
            Me.UserRolesPagination.CurrentPage.Text = "0"
        End If
        Me.UserRolesPagination.PageSize.Text = Me.PageSize.ToString()
        Me.UserRolesTotalItems.Text = Me.TotalRecords.ToString()
        Me.UserRolesPagination.TotalItems.Text = Me.TotalRecords.ToString()
        Me.UserRolesPagination.TotalPages.Text = Me.TotalPages.ToString()
    End Sub

    
    ' ShowData Part 3: Save

    Public Overridable Sub SaveData()
        ' The SaveData method saves the data from an edited row into the database.
        ' It also saves changes any other rows.
        
        Dim recCtl As UserRolesTableControlRow
        ' Rows listed in DeletedRecordIds are deleted. Other hidden rows are skipped. Setting
        ' ResetData makes PreRender reload from the database instead of keeping unsaved new rows.
        For Each recCtl In Me.GetRecordControls()
		
            If Me.InDeletedRecordIds(recCtl) Then
                recCtl.Delete()
            ElseIf recCtl.Visible Then
                recCtl.SaveData()
            End If
        Next
		Me.DataChanged = True
		Me.ResetData = True
    End Sub

    
    ' SortAndSearch: Sort and filter event handlers.

    Public Overridable Function CreateOrderBy() As OrderBy
        Return Me.CurrentSortOrder
    End Function

    
    ''' <summary>
    ''' The list is limited to the user shown in UsersRecordControl, which must exist on the page.
    ''' If that control has no record, an error is thrown. If its UserId0 is not set, RunQuery is
    ''' False, and LoadData shows only new rows without querying.
    ''' </summary>
    Public Overridable Function CreateWhereClause() As WhereClause
        ' This CreateWhereClause is used for loading the data.
        
CMSPro.Business.UserRolesTable.Instance.InnerFilter = Nothing
        Dim wc As WhereClause = New WhereClause()

	    Dim matchingRec0 As CMSPro.Business.UsersRecord
        Dim matchingRecCtrl0 As CMSPro.UI.Controls.EditUsersPage.UsersRecordControl = CType(Me.Page.FindControlRecursively("UsersRecordControl"), CMSPro.UI.Controls.EditUsersPage.UsersRecordControl)	    
        matchingRec0 = matchingRecCtrl0.GetRecord()
		if matchingRec0 Is Nothing then	
            Throw New Exception(Page.GetResourceValue("Err:ParentNotInitialized", "CMSPro"))
		End If
		If matchingRec0.UserId0Specified Then
			wc.iAND(UserRolesTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, matchingRec0.UserId0.ToString())	
		Else
			wc.RunQuery = False
			Return wc
		End If
        
        Return wc
    End Function

Public Overridable Function CreateWhereClause(searchText As String, fromSearchControl As String, AutoTypeAheadSearch As String, AutoTypeAheadWordSeparators As String) As WhereClause
        
CMSPro.Business.UserRolesTable.Instance.InnerFilter = Nothing
        Dim wc As WhereClause = New WhereClause()

        Dim appVirtPath As String  = CType(System.Web.HttpContext.Current.Session("AppRelatvieVirtualPath"), String)
        Dim selectedKey as String = CType(HttpContext.Current.Session("SelectedID"), String)
      
        ' Use the Key Value passed in from the parent page to get the PK column values for the WHERE Clause.
        If Not IsNothing(selectedKey) Then
            ' An XML key holds the full primary key, so the UserId0 column is taken from it. Any
            ' other value is used as the id itself. With no SelectedID, no user filter is added.
            If KeyValue.IsXmlKey(selectedKey) Then
                Dim matchingPKRec As KeyValue = KeyValue.XmlToKey(selectedKey)
                wc.iAND(UserRolesTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, matchingPKRec.GetColumnValue(UsersTable.UserId0).ToString())
            Else
                wc.iAND(UserRolesTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, selectedKey)
            End If
        End If

		Return wc
    End Function

    Public Overridable Function FormatSuggestions (prefixText As String, resultItem as String, columnLength As Integer, AutoTypeAheadDisplayFoundText As String, autoTypeAheadSearch As String, AutoTypeAheadWordSeparators As String, resultList As ArrayList) As Boolean 
        Dim index As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
        Dim resultString As String =""
        Dim isMatch As Boolean = False
        Dim result As Boolean = False
		Dim wordSeparatorsRegex As RegularExpressions.Regex
		Dim nonWordSeparatorsRegex As RegularExpressions.Regex
	
		' code to search for wordstartingwith of searchTerm in the resultItem list
		
		If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals ("wordsstartingwithsearchstring") And index <> 0 Then
			' The separators string is put into the pattern as it is, so its regex
			' metacharacters take effect; prefixText is escaped.
			wordSeparatorsRegex = new RegularExpressions.Regex(AutoTypeAheadWordSeparators + RegularExpressions.Regex.Escape(preFixText), RegularExpressions.RegexOptions.IgnoreCase)
			If wordSeparatorsRegex.IsMatch(resultItem) Then
				index = wordSeparatorsRegex.Match(resultItem).Index
				isMatch = True
			End If
			
			If Not resultItem(index).ToString.Equals (" ") Then
				nonWordSeparatorsRegex = New RegularExpressions.Regex("\S*" + autoTypeAheadWordSeparators + RegularExpressions.Regex.Escape(preFixText) , RegularExpressions.RegexOptions.IgnoreCase)
				If nonWordSeparatorsRegex.IsMatch(resultItem) Then
					index = nonWordSeparatorsRegex.Match(resultItem).Index
					isMatch = True
				End If	
			End If
		End If
			
		' An item is formatted only when the prefix is at its start, a word-start match was found,
		' or anywhere-in-string search is set. Otherwise the method returns False.
		If index = 0 Or isMatch Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals ("anywhereinstring") Then
            
            ' To check and display start of matching String in resultItem.
            If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
				Dim nonWordSeparatorsSearchStringRegex As RegularExpressions.Regex	
				nonWordSeparatorsSearchStringRegex = New RegularExpressions.Regex("\S*" + RegularExpressions.Regex.Escape(prefixText), RegularExpressions.RegexOptions.IgnoreCase)
				If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
					If nonWordSeparatorsSearchStringRegex.IsMatch(resultItem) Then	
						index = nonWordSeparatorsSearchStringRegex.Match(resultItem).Index							
						isMatch = True
					End If
				End If
		
                If Len(resultItem) - index <= columnLength Then
                    If index = 0 Then
                        resultString = resultItem
                    Else
                        resultString = "..." & resultItem.Substring(index, Len(resultItem)-index)
                    End If  
                Else
                    If index = 0 Then
                        ' The 3 characters taken off make room for the "..." so the whole string
                        ' fits in columnLength.
                        resultString = resultItem.Substring(index, columnLength - 3) & "..."
                    Else
                        ' Example: columnLength 20, index 10, a 50-char item. This yields "..."
                        ' plus 14 characters plus "...", 20 in all.
                        resultString = "..." & resultItem.Substring(index, columnLength - 6) & "..."
                    End If
                End If
            
                ' To Display InMiddleOfMatchedString in resultItem List
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
				
                Dim searchTextlength As Integer
                ' Half the column width, used to centre the match. Math.Round rounds halves to
                ' even, so a columnLength of 25 gives 12, not 13.
                searchTextlength = CType(Math.Round(columnLength / 2), Integer)
                
                If Len(resultItem) <= columnLength Then
                    resultString = resultItem
                
                ElseIf index + Len(prefixText) = columnLength Then
                    resultString = resultItem.Substring(0, columnLength) & "..."
                    
                ElseIf Len(resultItem) - index < searchTextLength Then 
                    resultString = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
                
                ElseIf index <= searchTextLength Then
                    resultString = resultItem.Substring(0, columnLength) + "..."
                
                Else    
                    ' Example: columnLength 20 (half 10), index 30, a 60-char item. This yields
                    ' "..." plus characters 20 to 39 plus "...".
                    resultString = "..." & resultItem.Substring(index - searchTextLength, columnLength) & "..."
                
                End If
            
                ' To Display AtEndOfMatchedString in resultItem List
            ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
                Dim spaceRegex As RegularExpressions.Regex
				spaceRegex = New RegularExpressions.Regex("\s", RegularExpressions.RegexOptions.IgnoreCase)
				' The shown text ends at the first whitespace after the matched text, or at the end
				' of the item, so the matched word is not cut.
				If spaceRegex.IsMatch(resultItem, index + Len(prefixText)) Then
					index = spaceRegex.Match(resultItem, index + Len(prefixText)).Index
				Else
					index = resultItem.Length()
				End If
				
                If index > Len(resultItem) Then index = Len(resultItem)
                
                If index <= columnLength Then
                    If index = Len(resultItem) Then
                        resultString = resultItem.Substring(0, index)
                    Else
                        resultString = resultItem.Substring(0, index) & "..."
                    End If
                
                Else
                    If index = Len(resultItem) Then
                        resultString = "..." & resultItem.Substring(index - (columnLength - 3), columnLength - 3)
                    Else
                        ' Example: index 30, columnLength 20, not at the end. This shows "..."
                        ' plus characters 16 to 29 plus "...", 20 in all.
                        resultString = "..." & resultItem.Substring(index - (columnLength - 6), columnLength - 6) & "..."
                    End If
                
                End If
            End If
            
            'Display ResultItem in Single Line 
            Dim idx As Integer = resultString.IndexOf(prefixText, System.StringComparison.InvariantCultureIgnoreCase)
            
            Dim newlineRegex1 As RegularExpressions.Regex
            newlineRegex1 = New RegularExpressions.Regex("(" & vbCrLf & "|" & vbLf & ")", RegularExpressions.RegexOptions.IgnoreCase)
            
            Dim newlineIndex1 As Integer = -1
			If newlineRegex1.IsMatch(resultString, idx) Then
				newlineIndex1 = newlineRegex1.Match(resultString, idx).Index
			End If
            
            If newlineIndex1 > (-1) Then
                If resultString.EndsWith("...") Then
                    resultString = resultString.Substring(0, newlineIndex1) & "..."
                Else
                    resultString = resultString.Substring(0, newlineIndex1)
                End If
            End If
            
            Dim newlineRegex2 As RegularExpressions.Regex
            newlineRegex2 = New RegularExpressions.Regex("(" & vbCrLf & "|" & vbLf & ")", RegularExpressions.RegexOptions.IgnoreCase Or RegularExpressions.RegexOptions.RightToLeft)
            
            Dim newlineIndex2 As Integer = -1
			If newlineRegex2.IsMatch(resultString, idx) Then
				newlineIndex2 = newlineRegex2.Match(resultString, idx).Index
			End If
            
            If newlineIndex2 > (-1) Then
                If resultString.StartsWith("...") Then
                    ' The whole newline match is skipped, so a CRLF pair is removed whole, not
                    ' just its LF.
                    resultString = "..." & resultString.Substring(newlineIndex2 + newlineRegex2.Match(resultString, idx).Length)
                Else
                    resultString = resultString.Substring(newlineIndex2 + newlineRegex2.Match(resultString, idx).Length)
                End If
            End If
            
            ' Duplicate display strings are not added, so the return value is True only when a new
            ' entry went into resultList.
            If Not resultString Is Nothing AndAlso Not resultList.Contains(resultString) Then
                resultList.Add(resultString)
                result = True
            End If
            
        End If
        
        Return result
    End Function

    Protected Overridable Sub GetPageSize()
        If Me.UserRolesPagination.PageSize.Text.Trim() <> "" _
        Then
            Try
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rows that are new and still visible are re-created from their selected ProjectID and RoleID.
    ''' This is skipped when ResetData is set after a save, so saved rows are not shown twice. Rows
    ''' hidden by a deferred delete are dropped.
    ''' </summary>
    Protected Overridable Sub AddNewRecords()


        Dim newRecordList As ArrayList = New ArrayList()

        ' Loop though all the record controls and if the record control
        ' does not have a unique record id set, then create a record
        ' and add to the list.
        If Not Me.ResetData Then
            Dim UserRolesTableControlRepeater As Repeater = CType(Me.FindControl("UserRolesTableControlRepeater"), Repeater)

            For Each repItem As RepeaterItem In UserRolesTableControlRepeater.Items

                ' Loop through all rows in the table, set its DataSource and call DataBind().
                Dim recControl As UserRolesTableControlRow = DirectCast(repItem.FindControl("UserRolesTableControlRow"), UserRolesTableControlRow)

                If recControl.Visible AndAlso recControl.IsNewRecord() Then

                    Dim rec As UserRolesRecord = New UserRolesRecord()


                    If MiscUtils.IsValueSelected(recControl.ProjectID) Then
                        rec.Parse(recControl.ProjectID.SelectedItem.Value, UserRolesTable.ProjectID)
                    End If
                    If MiscUtils.IsValueSelected(recControl.RoleID) Then
                        rec.Parse(recControl.RoleID.SelectedItem.Value, UserRolesTable.RoleID)
                    End If
                    newRecordList.Add(rec)
                End If
            Next
        End If

        ' Add any new record to the list.
        Dim index0 As Integer = 0
        ' AddNewRecord blank records go to the front. It is then reset to 0, so each Add click
        ' adds its rows only once.
        Dim recCount As Integer = Me.AddNewRecord
        For index0 = 1 To recCount
            newRecordList.Insert(0, New UserRolesRecord())
        Next
        Me.AddNewRecord = 0

        ' Finally, add any new records to the DataSource.
        If newRecordList.Count > 0 Then
            ' Every LoadData path assigns DataSource before calling this, and New ArrayList throws
            ' on Nothing. The new rows come first, ahead of the rows from the database.
            Dim finalList As ArrayList = New ArrayList(Me.DataSource)
            finalList.InsertRange(0, newRecordList)

            Me.DataSource = DirectCast(finalList.ToArray(GetType(UserRolesRecord)), UserRolesRecord())
        End If
    End Sub

    ''' <summary>
    ''' Ids are stored wrapped in brackets so that matching is exact: with "[3],[12]" stored, id 1
    ''' searches for "[1]" and is not found, although "1" alone would match inside "12".
    ''' </summary>
    Private Function InDeletedRecordIds(ByVal rec As UserRolesTableControlRow) As Boolean
        If Me.DeletedRecordIds Is Nothing OrElse Me.DeletedRecordIds.Trim = "" Then
            Return False
        End If

        Return Me.DeletedRecordIds.IndexOf("[" & rec.RecordUniqueId & "]") >= 0
    End Function

    ''' <summary>
    ''' New rows have no stored record to delete, so they are not listed. Hiding them is enough,
    ''' since AddNewRecords skips rows that are not visible.
    ''' </summary>
    Public Sub AddToDeletedRecordIds(ByVal rec As UserRolesTableControlRow)
        If rec.IsNewRecord() Then
            Return
        End If
    
        If Not Me.DeletedRecordIds Is Nothing AndAlso Me.DeletedRecordIds.Trim <> "" Then
            Me.DeletedRecordIds &= ","
        End If

        Me.DeletedRecordIds &= "[" & rec.RecordUniqueId & "]"
    End Sub


#Region "Button Family "

#End Region

#Region "Pagination "

#End Region

#End Region
	
#Region "Postback Handlers"

    ' UserRolesTable_Pagination Family
    
    Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Try
            DbUtils.StartTransaction
            ' Reload only when nothing failed earlier in the request and a handler or save asked
            ' for it. LoadData must run before DataBind so the rows are built from the new
            ' DataSource.
            If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                
                ' This re-loads the data to display the updated data based on the modifications made by the user.
        
                ' LoadData re-loads the data and re reads Datatable Rows. 
                ' Because of recreation of the Rows this may cause problem if your code directly handles child controls. e.g. In ButtonClick/Linkclick event handlers
                ' If you try to access the postdata values of the TextBox, Checkbox etc. You need to get the value from PostData and apply to the control manually
                ' as the values won't be poulated to the recreated rows automatically when you access directly.
                
                ' DataBind method also calls Pre_Render for all the contained child controls.
                ' So do not put any code that assumes that Page Life Cycle has progressed beyond any particular event.
                ' e.g. do not write the code that assumes that Save event has or has not occurred.
    
                LoadData
                DataBind()
            End If
        Catch ex As Exception
            ' Errors are shown as a script alert instead of being thrown, and EndTransaction still
            ' runs in Finally.
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            ' Report the error message to the end user
        Finally
            DbUtils.EndTransaction
        End Try
    End Sub

    Protected Overrides Sub SaveControlsToSession()
        MyBase.SaveControlsToSession()
        
        If Me.CurrentSortOrder IsNot Nothing Then
            Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
        End If
        Me.SaveToSession(Me, "Page_Index", PageIndex.ToString())
        Me.SaveToSession(Me, "Page_Size", PageSize.ToString())
        
        Me.SaveToSession(Me, "DeletedRecordIds", Me.DeletedRecordIds)
    End Sub

	'this function is added for calling during ajax call
	protected sub SaveControlsToSession_Ajax()
		System.Web.HttpContext.Current.Session("AppRelatvieVirtualPath") = me.Page.AppRelativeVirtualPath
	End Sub

    Protected Overrides Sub ClearControlsFromSession()
        MyBase.ClearControlsFromSession()
        
        Me.RemoveFromSession(Me, "Order_By")
        Me.RemoveFromSession(Me, "Page_Index")
        Me.RemoveFromSession(Me, "Page_Size")

        Me.RemoveFromSession(Me, "DeletedRecordIds")
    End Sub

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState)

        ' The view state key for the sort differs from the session key "Order_By". When it is
        ' missing, the default sort replaces any sort restored from session in Init.
        Dim orderByStr As String = CType(ViewState("UserRolesTableControl_OrderBy"), String)
        
        If orderByStr IsNot Nothing AndAlso orderByStr.Trim <> "" Then
            Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(orderByStr)
        Else
            Me.CurrentSortOrder = New OrderBy(true, true)
        End If

        ' Page_Index and Page_Size are stored as Integers and converted back here. When they are
        ' missing, the values from Init stay.
        Dim pageIndexStr As String = CType(ViewState("Page_Index"), String)        
        If pageIndexStr IsNot Nothing Then
            Me.PageIndex = CInt(pageIndexStr)
        End If

        Dim pageSizeStr As String = CType(ViewState("Page_Size"), String)        
        If pageSizeStr IsNot Nothing Then
            Me.PageSize = CInt(pageSizeStr)
		End If
		
        Me.DeletedRecordIds = CType(ViewState("DeletedRecordIds"), String)
    End Sub

    ''' <summary>
    ''' Values must be written to ViewState before MyBase.SaveViewState so they go into the returned
    ''' state.
    ''' </summary>
    Protected Overrides Function SaveViewState() As Object
        
        If Me.CurrentSortOrder IsNot Nothing Then
            ViewState("UserRolesTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
        End If
        ViewState("Page_Index") = PageIndex
        ViewState("Page_Size") = PageSize
        
        ViewState("DeletedRecordIds") = Me.DeletedRecordIds
        
        Return MyBase.SaveViewState()
    End Function

    Public Overridable Sub UserRolesPagination_FirstPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 

        Try 
            PageIndex = 0            
            DataChanged = True
        Catch ex As Exception
            Me.Page.ErrorOnPage= True
        
            ' Report the error message to the end user
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally 
            ' Since the Datachanged will force recreation of DBRows this prevents calling DataBind method here.
            ' DataBind method also calls Pre_Render for all the contained child controls.
            ' So do not put any code that assumes that Page Life Cycle has progressed beyond any particular event.
            ' e.g. do not call DataBind() here assuming that Save event has not occurred.
        End Try
    
    End Sub

    Public Overridable Sub UserRolesPagination_LastPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 

        Try 
            ' LoadData turns this flag into PageIndex = TotalPages - 1 once the count is known.
            DisplayLastPage = True         
            DataChanged = True
        Catch ex As Exception
            Me.Page.ErrorOnPage= True
        
            ' Report the error message to the end user
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally 
            ' Since the Datachanged will force recreation of DBRows this prevents calling DataBind method here.
            ' DataBind method also calls Pre_Render for all the contained child controls.
            ' So do not put any code that assumes that Page Life Cycle has progressed beyond any particular event.
            ' e.g. do not call DataBind() here assuming that Save event has not occurred.
        End Try
    
    End Sub

    Public Overridable Sub UserRolesPagination_NextPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 

        Try 
            ' There is no upper bound here, because LoadData clamps PageIndex to the last page.
            PageIndex += 1            
            DataChanged = True
        Catch ex As Exception
            Me.Page.ErrorOnPage= True
        
            ' Report the error message to the end user
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally 
            ' Since the Datachanged will force recreation of DBRows this prevents calling DataBind method here.
            ' DataBind method also calls Pre_Render for all the contained child controls.
            ' So do not put any code that assumes that Page Life Cycle has progressed beyond any particular event.
            ' e.g. do not call DataBind() here assuming that Save event has not occurred.
        End Try
    
    End Sub

    Public Overridable Sub UserRolesPagination_PageSizeButton_Click(ByVal sender As Object, ByVal args As EventArgs) 

        Try 
            DataChanged = True
            PageSize = Integer.Parse(UserRolesPagination.PageSize.Text)
            ' The page box is 1-based. An out-of-range result is clamped by LoadData. A parse
            ' error sets ErrorOnPage, and then PreRender skips the reload.
            PageIndex = Integer.Parse(UserRolesPagination.CurrentPage.Text) - 1
        Catch ex As Exception
            Me.Page.ErrorOnPage= True
        
            ' Report the error message to the end user
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally 
            ' Since the Datachanged will force recreation of DBRows this prevents calling DataBind method here.
            ' DataBind method also calls Pre_Render for all the contained child controls.
            ' So do not put any code that assumes that Page Life Cycle has progressed beyond any particular event.
            ' e.g. do not call DataBind() here assuming that Save event has not occurred.
        End Try
    
    End Sub

    Public Overridable Sub UserRolesPagination_PreviousPage_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 

        Try 
            ' DataChanged is set only when the page actually moves, so page 0 causes no reload.
            If PageIndex > 0 Then
                PageIndex -= 1            
                DataChanged = True
            End If
        Catch ex As Exception
            Me.Page.ErrorOnPage= True
        
            ' Report the error message to the end user
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally 
            ' Since the Datachanged will force recreation of DBRows this prevents calling DataBind method here.
            ' DataBind method also calls Pre_Render for all the contained child controls.
            ' So do not put any code that assumes that Page Life Cycle has progressed beyond any particular event.
            ' e.g. do not call DataBind() here assuming that Save event has not occurred.
        End Try
    
    End Sub

    Public Overridable Sub ProjectIDLabel1_Click(ByVal sender As Object, ByVal args As EventArgs) 
        ' Clicking a column already in the sort reverses its direction. Otherwise the whole sort
        ' is replaced by this column, ascending, so only one column sorts at a time.
        Dim ctrl As OrderByItem = Me.CurrentSortOrder.Find(UserRolesTable.ProjectID)
        If ctrl IsNot Nothing Then
            ctrl.Reverse()
        Else
            Me.CurrentSortOrder.Reset()
            Me.CurrentSortOrder.Add(UserRolesTable.ProjectID, OrderByItem.OrderDir.Asc)
        End If
 
         
        Me.DataChanged = True
    End Sub
    Public Overridable Sub RoleIDLabel1_Click(ByVal sender As Object, ByVal args As EventArgs) 
        Dim ctrl As OrderByItem = Me.CurrentSortOrder.Find(UserRolesTable.RoleID)
        If ctrl IsNot Nothing Then
            ctrl.Reverse()
        Else
            Me.CurrentSortOrder.Reset()
            Me.CurrentSortOrder.Add(UserRolesTable.RoleID, OrderByItem.OrderDir.Asc)
        End If
 
         
        Me.DataChanged = True
    End Sub

#Region "Button Family"
        Public Overridable Sub UserRolesAddButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs) 
            Try 
                
                DbUtils.StartTransaction

                ' One blank row is added. AddNewRecords inserts it during the reload in PreRender.
                AddNewRecord = 1 
                DataChanged = True 
                Me.Page.CommitTransaction(sender)
            Catch ex As Exception
                Me.Page.RollBackTransaction(sender)
                Me.Page.ErrorOnPage= True
            
                ' Report the error message to the end user
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally 
                DbUtils.EndTransaction
            End Try
            
        End Sub
    
#End Region

#End Region

#End Region

#Region "Properties"
    
    Public ReadOnly Property ProjectIDLabel1() As WebControls.LinkButton
        Get
            ' Each access searches the control tree again, because the result is not cached.
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDLabel1"), WebControls.LinkButton)
        End Get
    End Property
    Public ReadOnly Property RoleIDLabel1() As WebControls.LinkButton
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "RoleIDLabel1"), WebControls.LinkButton)
        End Get
    End Property
          
    Public ReadOnly Property UserRolesAddButton() As WebControls.ImageButton
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesAddButton"), WebControls.ImageButton)
        End Get
    End Property
    Public ReadOnly Property UserRolesPagination() As IPagination
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesPagination"), IPagination)
        End Get
    End Property
    Public ReadOnly Property UserRolesTitle() As WebControls.Literal
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesTitle"), WebControls.Literal)
        End Get
    End Property
    Public ReadOnly Property UserRolesTotalItems() As WebControls.Label
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesTotalItems"), WebControls.Label)
        End Get
    End Property
 
#Region "Shortcut Properties"

    ''' <summary>
    ''' DirectCast throws if the hosting page is not a BaseApplicationPage.
    ''' </summary>
    Public Shadows ReadOnly Property Page() As CMSPro.UI.BaseApplicationPage
        Get
            Return DirectCast(MyBase.Page, CMSPro.UI.BaseApplicationPage)
        End Get
    End Property
    
#End Region  
#End Region

#Region "Methods"
    
' Ensure that this function is only for 1-M relationships
    Public Overrides Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String 
		Dim needToProcess As Boolean = AreAnyUrlParametersForMe(url, arg)
		If (needToProcess) Then
			Dim recCtl As UserRolesTableControlRow = Me.GetSelectedRecordControl()
			If recCtl Is Nothing AndAlso url.IndexOf("{") >= 0 Then
				' Localization.
				
		Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
		
				
			End If
			Dim rec As UserRolesRecord = Nothing
			If recCtl IsNot Nothing Then
				rec = recCtl.GetRecord()
			End If
			return ModifyRedirectUrl(url, arg, rec, bEncrypt)
		End If
		Return url
    End Function

#End Region

#Region "Helper Functions"

    Public Function GetSelectedRecordControl() As UserRolesTableControlRow 
        Return Nothing
    End Function

    Public Function GetSelectedRecordControls() As UserRolesTableControlRow() 

        Dim selectedList As ArrayList = New ArrayList()
        
        Return DirectCast(selectedList.ToArray(GetType(UserRolesTableControlRow)), UserRolesTableControlRow())
    End Function

	Public Overridable Sub DeleteSelectedRecords(ByVal deferDeletion As Boolean)
		Dim recList() As UserRolesTableControlRow = Me.GetSelectedRecordControls()
		If recList.Length = 0 Then
			Throw New Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
		End If
		
		Dim recCtl As UserRolesTableControlRow
		For Each recCtl In recList
            If deferDeletion Then
                If Not recCtl.IsNewRecord Then
                    
                    Me.AddToDeletedRecordIds(recCtl)
                
                End If
                recCtl.Visible = False
            Else
            
                recCtl.Delete()
                
					' Tell the page to refresh the data recordset.
					Me.DataChanged = True
					Me.ResetData = True
                
            End If
            
        next
        
	End Sub

    ''' <summary>
    ''' Rows are returned in repeater order, and hidden rows are included.
    ''' </summary>
    Public Function GetRecordControls() As UserRolesTableControlRow() 
        Dim recList As ArrayList = New ArrayList()
        Dim UserRolesTableControlRepeater As Repeater = CType(Me.FindControl("UserRolesTableControlRepeater"), Repeater)
        Dim repItem As RepeaterItem
        For Each repItem In UserRolesTableControlRepeater.Items
            Dim recControl As UserRolesTableControlRow = DirectCast(repItem.FindControl("UserRolesTableControlRow"), UserRolesTableControlRow)
            recList.Add(recControl)
        Next
        Return DirectCast(recList.ToArray(GetType(UserRolesTableControlRow)), UserRolesTableControlRow())
    End Function

#End Region
   
End Class

#End Region

#End Region

End Namespace
