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

Namespace UI.Controls.AddUsersPage

#Region "BaseUserRolesTableControl Class"

#Region "Section 1: Do not modify this section."
''' <summary>
''' The role rows of the user being added. While the user is new no query runs: the table shows
''' only the rows added with UserRolesAddButton. The page saves them after the user record, so each
''' row can take the new UserId0.
''' </summary>
Public Class BaseUserRolesTableControl
        Inherits CMSPro.UI.BaseApplicationTableControl

#Region "Event Handlers"

    Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

        ' Setup the add button event.
        
          AddHandler Me.UserRolesAddButton.Click, AddressOf UserRolesAddButton_Click
  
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
            ' TotalPages is worked out here, so PageSize must be set before TotalRecords. With
            ' PageSize 0 or less, TotalPages keeps its old value.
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

#Region "Standard Reference Code"
    
    Public Overrides Sub DataBind()
        ' The DataBind method binds the user interface controls to
        ' data values from the database record.
        
        MyBase.DataBind()

        ' Make sure that the DataSource is initialized.
        If Me.DataSource Is Nothing Then
            Return
        End If

        Me.PreFetchForeignKeyValues()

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

    Public Overridable Function CreateOrderBy() As OrderBy
        Return Me.CurrentSortOrder
    End Function

    
    ''' <summary>
    ''' The list is limited to the user in UsersRecordControl, which must exist on the page. If
    ''' that control has no record, an error is thrown. While that user is not saved yet (a blank
    ''' one or a copy), RunQuery is False, and LoadData shows only new rows without querying.
    ''' </summary>
    Public Overridable Function CreateWhereClause() As WhereClause
        ' This CreateWhereClause is used for loading the data.
        
CMSPro.Business.UserRolesTable.Instance.InnerFilter = Nothing
        Dim wc As WhereClause = New WhereClause()

	    Dim matchingRec0 As CMSPro.Business.UsersRecord
        Dim matchingRecCtrl0 As CMSPro.UI.Controls.AddUsersPage.UsersRecordControl = CType(Me.Page.FindControlRecursively("UsersRecordControl"), CMSPro.UI.Controls.AddUsersPage.UsersRecordControl)	    
        matchingRec0 = matchingRecCtrl0.GetRecord()
		if matchingRec0 Is Nothing then	
            Throw New Exception(Page.GetResourceValue("Err:ParentNotInitialized", "CMSPro"))
		End If
		If matchingRec0.IsCreated AndAlso matchingRec0.UserId0Specified Then
			wc.iAND(UserRolesTable.UserId0, BaseFilter.ComparisonOperator.EqualsTo, matchingRec0.UserId0.ToString())	
		Else
			wc.RunQuery = False
			Return wc
		End If
        
        Return wc
    End Function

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
            ' The new rows come first, ahead of the rows from the database.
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

#End Region
	
#Region "Postback Handlers"

    Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Try
            DbUtils.StartTransaction
            ' Reload only when nothing failed earlier in the request and a handler or save asked
            ' for it. LoadData must run before DataBind so the rows are built from the new
            ' DataSource.
            If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                LoadData
                DataBind()
            End If
        Catch ex As Exception
            ' Errors are shown as a script alert instead of being thrown, and EndTransaction still
            ' runs in Finally.
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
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

    Protected Overrides Sub ClearControlsFromSession()
        MyBase.ClearControlsFromSession()
        
        Me.RemoveFromSession(Me, "Order_By")
        Me.RemoveFromSession(Me, "Page_Index")
        Me.RemoveFromSession(Me, "Page_Size")

        Me.RemoveFromSession(Me, "DeletedRecordIds")
    End Sub

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState)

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
		
        ' Restores pending deletions, so rows hidden on earlier postbacks stay hidden.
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
          
    Public ReadOnly Property UserRolesAddButton() As WebControls.ImageButton
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesAddButton"), WebControls.ImageButton)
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
