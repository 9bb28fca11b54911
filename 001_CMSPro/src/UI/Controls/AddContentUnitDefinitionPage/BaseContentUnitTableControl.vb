#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils

Imports CMSPro.Business
Imports CMSPro.UI

#End Region

  
Namespace UI.Controls.AddContentUnitDefinitionPage


#Region "Section 1: Do not modify this section."
    
''' <summary>
''' Holds the units of the content unit definition being added. While the definition is new no
''' query runs: the table shows only the blank rows added with the Add button. Pending deletions
''' are kept across postbacks through session and view state.
''' </summary>
Public Class BaseContentUnitTableControl
        Inherits BaseApplicationTableControl

        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    
            ' Setup the add button event.
            
          AddHandler Me.ContentUnitAddButton.Click, AddressOf ContentUnitAddButton_Click
              
            ' With no saved sort, the units are ordered by LineOrder ascending.
            If (Me.InSession(Me, "Order_By")) Then
                Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(Me.GetFromSession(Me, "Order_By", Nothing))
            Else
                Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(true, true)
                Me.CurrentSortOrder.Add(ContentUnitTable.LineOrder, OrderByItem.OrderDir.Asc)
            End If

            ' Default page size is 1000, so all units appear on one page.
            Me.PageSize = CInt(Me.GetFromSession(Me, "Page_Size", "1000"))  
            Me.PageIndex = CInt(Me.GetFromSession(Me, "Page_Index", "0"))
            
            ' Values are cleared right after reading, so a saved sort and page apply only to the
            ' first Init that follows.
            Me.ClearControlsFromSession()
        End Sub

    
        Public Overridable Sub LoadData()
            
            Try
                
                ' Create WHERE and ORDER BY 
                Dim wc As WhereClause = CreateWhereClause()
                
                ' RunQuery is False while the parent definition is new. Then no query runs,
                ' but blank rows can still be added.
                If wc IsNot Nothing AndAlso Not wc.RunQuery Then 
                    ' Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = DirectCast(alist.ToArray(GetType(ContentUnitRecord)), ContentUnitRecord())
                    ' Add records to the list if needed.
                    Me.AddNewRecords()
                    Return
                End If
                Dim sortOrder As OrderBy = CreateOrderBy()
                
                ' Get the total number of records to be displayed.
                Me.TotalRecords = ContentUnitTable.GetRecordCount(wc)
                
                ' Make sure PageIndex, i.e. the page number is within bounds.
                
                If (Me.TotalPages <= 0 OrElse Me.PageIndex < 0) Then
                    Me.PageIndex = 0
                ElseIf (Me.DisplayLastPage OrElse Me.PageIndex >= Me.TotalPages) Then
                    Me.PageIndex = Me.TotalPages - 1
                End If
                
                
                ' Retrieve the records and set the table DataSource.
                ' Only PageSize records are fetched starting at PageIndex (zero based).
                
                If (Me.TotalRecords <= 0) Then
                    ' No records matching query. Initialize an empty array of records
                    Dim alist As New ArrayList(0)
                    Me.DataSource = DirectCast(alist.ToArray(GetType(ContentUnitRecord)), ContentUnitRecord())
                    
                ElseIf (Me.AddNewRecord > 0) Then
                    ' Get the existing records from the form.
                    Dim postdata As New ArrayList
                    For Each rc as ContentUnitTableControlRow In Me.GetRecordControls()
                        If Not rc.IsNewRecord Then
                            ' The stored record is fetched first and then overwritten with the
                            ' posted UI values.
                            rc.DataSource = rc.GetRecord()
                            rc.GetUIData()
                            postdata.Add(rc.DataSource)
                        End If
                    Next 
                    Me.DataSource = DirectCast(postdata.ToArray(GetType(ContentUnitRecord)), ContentUnitRecord())
                    
                Else
                    ' Get the records from the database
                    Me.DataSource = ContentUnitTable.GetRecords(wc, sortOrder, Me.PageIndex, Me.PageSize)
                End If
             
                ' Add records to the list if needed.
                Me.AddNewRecords()
             
            Catch ex As Exception
                Throw ex
                
            End Try               

        End Sub
  

        Public Overrides Sub DataBind()
            ' The DataBind method binds the user interface controls to
            ' to the values from the record for each row in the table.
            ' To do this, it calls the DataBind for each of the rows.

            MyBase.DataBind
            
            'Check to see if the DataSource is Nothing.
            If DataSource Is Nothing Then
                Return
            End If
    
             
            ' Prefetch the values of all the foreign key rows that may be needed by the display formats
            ' to avoid individually fetching them. 
            PreFetchForeignKeyValues()
            
            ' Bind the repeater with the list of records to expand the UI.
            Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ContentUnitTableControlRepeater"), System.Web.UI.WebControls.Repeater)
            rep.DataSource = Me.DataSource
            rep.DataBind()
             
            Dim index As Integer = 0
            ' The repeater has one item per DataSource entry, so the running index pairs each row
            ' with its record.
            For Each repItem As System.Web.UI.WebControls.RepeaterItem In rep.Items
                ' Loop through all rows in the table, set its DataSource and call DataBind().
                Dim recControl As ContentUnitTableControlRow = CType(repItem.FindControl("ContentUnitTableControlRow"), ContentUnitTableControlRow)
                recControl.DataSource = Me.DataSource(index)
                recControl.DataBind()
                ' Rows pending deletion stay in the repeater but are hidden, so SaveData can still
                ' find and delete them.
                recControl.Visible = Not Me.InDeletedRecordIds(recControl)
                index += 1
            Next 
 
        End Sub

        Public Sub PreFetchForeignKeyValues()
          
            If (Me.DataSource Is Nothing) Then
                Return
            End If
            ' Loads the ContentType0 foreign-key records for all rows at once so they are not
            ' fetched one per row.
            Me.Page.PregetDfkaRecords(ContentUnitTable.ContentType0, DataSource)
         
        End Sub
  

        ''' <summary>
        ''' Rows flagged for deletion are deleted. Visible rows are saved. Hidden rows that are not
        ''' in the deleted list are new rows removed before saving, and they are skipped. The page
        ''' calls this after the definition record is saved, so each row finds its parent's ID.
        ''' </summary>
        Public Overridable Sub SaveData()
            ' First get all table rows including the new rows.
            ' And process the row.
            For Each recCtl As ContentUnitTableControlRow In Me.GetRecordControls()
                
                ' Check to see if this row has been flagged for deletion.
                ' If not call SaveData
                If (Me.InDeletedRecordIds(recCtl) = true) Then                    
                   recCtl.Delete()
                   
                ElseIf (recCtl.Visible) Then 
                    recCtl.SaveData()
                End If
                
            Next
                   
            'Set the DataChanged flag so that the DataSource is refreshed.
            Me.DataChanged = True
            ' ResetData makes the next AddNewRecords skip carrying over new-row controls, so rows
            ' just saved are not added again as unsaved rows.
            Me.ResetData = True
            
        End Sub
        
        Public Overridable Function CreateOrderBy() As BaseClasses.Data.OrderBy
            
            Return Me.CurrentSortOrder
            
        End Function
        
        Public Overridable Function CreateWhereClause() As WhereClause
            ' Clears any inner filter left on the table instance so it does not combine with this
            ' clause.
            ContentUnitTable.Instance.InnerFilter = Nothing
            Dim wc As WhereClause = New WhereClause()

    Dim ContentUnitDefinitionRecordControl As CMSPro.UI.Controls.AddContentUnitDefinitionPage.ContentUnitDefinitionRecordControl 
            ContentUnitDefinitionRecordControl = CType(Me.Page.FindControlRecursively("ContentUnitDefinitionRecordControl"), CMSPro.UI.Controls.AddContentUnitDefinitionPage.ContentUnitDefinitionRecordControl)
            Dim ParentRecord As CMSPro.Business.ContentUnitDefinitionRecord
            ParentRecord = ContentUnitDefinitionRecordControl.GetRecord()
            ' A missing parent record is an error. A definition not yet saved (a blank one or a
            ' copy) gives no query, only the rows added on this page.
            If (ParentRecord Is Nothing) Then
                Throw New Exception(Page.GetResourceValue("Err:ParentNotInitialized", "CMSPro"))
            ElseIf ParentRecord.IsCreated AndAlso ParentRecord.ContentUnitDefinitionIDSpecified Then
                wc.iAND(ContentUnitTable.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, _
                        ParentRecord.ContentUnitDefinitionID.ToString())
            Else
                wc.RunQuery = False
                Return wc
            End If
            Return wc
        End Function
        
          
        ''' <summary>
        ''' Rebuilds the list of rows that are not yet saved. Unless ResetData is set, it copies the
        ''' typed values of every still-visible new row into a fresh record. It then puts
        ''' AddNewRecord blank records ahead of them, and puts all new records ahead of the existing
        ''' ones. Final order: blanks, then carried-over new rows, then database or posted rows.
        ''' </summary>
        Protected Overridable Sub AddNewRecords()
            
            Dim newRecordList As ArrayList = new ArrayList()
            
            ' Loop though all the record controls and if the record control
            ' does not have a unique record id set, then create a record
            ' and add to the list.
            If Not Me.ResetData Then
                Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ContentUnitTableControlRepeater"), System.Web.UI.WebControls.Repeater)
                For Each repItem As System.Web.UI.WebControls.RepeaterItem In rep.Items
                    ' Loop through all rows in the table, set its DataSource and call DataBind().
                    Dim recControl As ContentUnitTableControlRow = CType(repItem.FindControl("ContentUnitTableControlRow"), ContentUnitTableControlRow)
                    
                    ' A new row that was hidden by its delete button is dropped here, so it is
                    ' neither kept nor saved.
                    If recControl.Visible AndAlso recControl.IsNewRecord() Then
        
                        Dim rec As ContentUnitRecord = new ContentUnitRecord()
        
                        If MiscUtils.IsValueSelected(recControl.ContentType1)
                           rec.Parse( recControl.ContentType1.SelectedItem.Value, ContentUnitTable.ContentType0)
					    End If
                        If recControl.LineOrder.Text <> ""
                           rec.Parse( recControl.LineOrder.Text, ContentUnitTable.LineOrder)
                        End If
                        If recControl.UnitLabel.Text <> ""
                           rec.Parse( recControl.UnitLabel.Text, ContentUnitTable.UnitLabel)
                        End If
                            newRecordList.Add(rec)
                    End If
                Next
            End If
            
            ' Add any new record to the list.
            Dim index As Integer = 0
            Do While (index < Me.AddNewRecord)
                newRecordList.Insert(0, new ContentUnitRecord())
                index = index + 1
            Loop 
            ' Reset so a second LoadData in the same request does not add the blank rows again.
            Me.AddNewRecord = 0
            
            ' Finally, add any new records to the DataSource.
            If (newRecordList.Count > 0) Then
            
                Dim finalList As ArrayList = new ArrayList(Me.DataSource)
                finalList.InsertRange(0, newRecordList)
            
                Me.DataSource = DirectCast(finalList.ToArray(GetType(ContentUnitRecord)), ContentUnitRecord())
            End If
            
        End Sub
        
        
        ''' <summary>
        ''' New rows are never recorded because they have no stored ID. Entries are kept as
        ''' "[id1],[id2]"; the brackets make the membership test match whole IDs only, so "[1]" is
        ''' not found inside "[12]".
        ''' </summary>
        Public Sub AddToDeletedRecordIds(rec As ContentUnitTableControlRow)
            If rec.IsNewRecord() Then
                return
            End If
            
            If Not Me.DeletedRecordIds Is Nothing AndAlso Me.DeletedRecordIds.Trim <> "" Then
                Me.DeletedRecordIds &= ","
            End If
            
            Me.DeletedRecordIds &= "[" & rec.RecordUniqueId & "]"
        End Sub
        
        Private Function InDeletedRecordIds(rec As ContentUnitTableControlRow) As Boolean
                   
            If Me.DeletedRecordIds Is Nothing OrElse Me.DeletedRecordIds.Trim() = "" Then
                Return False
            End If
            
            If Me.DeletedRecordIds.IndexOf("[" & rec.RecordUniqueId & "]") >= 0 Then
                Return True
            Else
                Return False
            End If
        End Function
  
        Public Property DeletedRecordIds() As String
            Get
                Return _DeletedRecordIds
            End Get
            Set(ByVal value As String)
                _DeletedRecordIds = value
            End Set
        End Property
        Private _DeletedRecordIds As String
              
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            ' PreRender event is raised just before page is being displayed.
            
            Try
                DbUtils.StartTransaction
                ' The data is reloaded only when there is no error on the page. After an error the
                ' posted values stay on screen.
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' The page is being refreshed or the data changed. Reload the data.
                    Me.LoadData()
                    Me.DataBind()
                End If
            Catch ex As Exception
                ' Load failures are shown as a script alert; the page still renders.
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            
            Finally
                DbUtils.EndTransaction
            End Try
        End Sub
        
        Protected Overrides Sub SaveControlsToSession()
        
            MyBase.SaveControlsToSession()
            
            If (Not Me.CurrentSortOrder Is Nothing)
               Me.SaveToSession(Me, "Order_By", Me.CurrentSortOrder.ToXmlString())
            End If

            Me.SaveToSession(Me, "Page_Index", Me.PageIndex.ToString())
            Me.SaveToSession(Me, "Page_Size", Me.PageSize.ToString())
            
            Me.SaveToSession(Me, "DeletedRecordIds", Me.DeletedRecordIds)
            
        End Sub
		
        Protected Overrides Sub ClearControlsFromSession()
            MyBase.ClearControlsFromSession()
           
            Me.RemoveFromSession(Me, "Order_By")
            Me.RemoveFromSession(Me, "Page_Index")
            Me.RemoveFromSession(Me, "Page_Size")
            
            Me.RemoveFromSession(Me, "DeletedRecordIds")
            
        End Sub
        
        Protected Overrides Sub LoadViewState(savedState As Object)
            MyBase.LoadViewState(savedState)
               
            ' On postback this runs after Init and replaces the session-restored sort. A missing
            ' value gives an empty sort, not the LineOrder default.
            Dim orderByStr As String = CType(ViewState("ContentUnitTableControl_OrderBy"), string)
            
            If orderByStr IsNot Nothing AndAlso orderByStr.Trim <> "" Then
                Me.CurrentSortOrder = BaseClasses.Data.OrderBy.FromXmlString(orderByStr)
            Else
                Me.CurrentSortOrder = New BaseClasses.Data.OrderBy(true, true)
            End If
                      
            Dim pageIndexStr As String =  CType(ViewState("Page_Index"), String)
            If pageIndexStr IsNot Nothing Then
                Me.PageIndex = CInt(pageIndexStr)
            End If

            Dim pageSizeStr As String =  CType(ViewState("Page_Size"), String)
            If pageSizeStr IsNot Nothing Then
                Me.PageSize = CInt(pageSizeStr)
            End If
            
            Me.DeletedRecordIds = CType(ViewState("DeletedRecordIds"), String)
            
        End Sub
        
        Protected Overrides Function SaveViewState() As Object
                         
            If (Not Me.CurrentSortOrder Is Nothing)
               Me.ViewState("ContentUnitTableControl_OrderBy") = Me.CurrentSortOrder.ToXmlString()
            End If
            
            Me.ViewState("Page_Index") = Me.PageIndex
            Me.ViewState("Page_Size") = Me.PageSize
            Me.ViewState("DeletedRecordIds") = Me.DeletedRecordIds
            
            Return MyBase.SaveViewState()
        End Function

        ''' <summary>
        ''' Requests blank rows: one, or the count an override set before calling this handler.
        ''' DataChanged makes PreRender reload and insert them at the top. On failure, ErrorOnPage
        ''' suppresses that reload.
        ''' </summary>
        Public Overridable Sub ContentUnitAddButton_Click(sender As Object, args As ImageClickEventArgs) 
            
            Try            
                BaseClasses.Utils.DbUtils.StartTransaction                
                If Me.AddNewRecord <= 0 Then
                    Me.AddNewRecord = 1
                End If
                Me.DataChanged = True                
                Me.Page.CommitTransaction(sender)
                
           Catch ex As Exception
                Me.Page.RollBackTransaction(sender)
                Me.Page.ErrorOnPage = True
    
                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
           Finally
                BaseClasses.Utils.DbUtils.EndTransaction
           End Try
 
        End Sub

    
        Public Property PageSize() As Integer
            Get
                Return _PageSize
            End Get
            Set(ByVal value As Integer)
                _PageSize = value
            End Set
        End Property
        Private _PageSize As Integer
    
        Public Property PageIndex() As Integer
            Get
                Return _PageIndex
            End Get
            Set(ByVal value As Integer)
                _PageIndex = value
            End Set
        End Property
        Private _PageIndex As Integer
    
        Public Property TotalRecords() As Integer
            Get
                Return _TotalRecords
            End Get
            Set(ByVal value As Integer)
                ' With PageSize 0, TotalPages keeps its previous value.
                If (Me.PageSize > 0) Then
                    Me.TotalPages = CType(Math.Ceiling(value / Me.PageSize), Integer)
                End If

                _TotalRecords = value
            End Set
        End Property
        Private _TotalRecords As Integer
    
        Public Property TotalPages() As Integer
            Get
                Return _TotalPages
            End Get
            Set(ByVal value As Integer)
                _TotalPages = value
            End Set
        End Property
        Private _TotalPages As Integer
    
        Public Property DisplayLastPage() As Boolean
            Get
                Return _DisplayLastPage
            End Get
            Set(ByVal value As Boolean)
                _DisplayLastPage = value
            End Set
        End Property
        Private _DisplayLastPage As Boolean
    
        Public Property DataChanged() As Boolean
            Get
                Return _DataChanged
            End Get
            Set(ByVal value As Boolean)
                _DataChanged = value
            End Set
        End Property
        Private _DataChanged As Boolean = false
    
        Public Property ResetData() As Boolean
            Get
                Return _ResetData
            End Get
            Set(ByVal value As Boolean)
                _ResetData = value
            End Set
        End Property
        Private _ResetData As Boolean = false
    
        Public Property AddNewRecord() As Integer
            Get
                Return _AddNewRecord
            End Get
            Set(ByVal value As Integer)
                _AddNewRecord = value
            End Set
        End Property
        Private _AddNewRecord As Integer = 0

        Public Property CurrentSortOrder() As BaseClasses.Data.OrderBy
            Get
                Return _CurrentSortOrder
            End Get
            Set(ByVal value As BaseClasses.Data.OrderBy)
                _CurrentSortOrder = value
            End Set
        End Property
        Private _CurrentSortOrder As BaseClasses.Data.OrderBy = Nothing
    
        Public Property DataSource() As CMSPro.Business.ContentUnitRecord()
            Get
                Return _DataSource
            End Get
            Set(ByVal value As CMSPro.Business.ContentUnitRecord())
                _DataSource = value
            End Set
        End Property
        Private _DataSource() As CMSPro.Business.ContentUnitRecord = Nothing
    
        Public ReadOnly Property ContentUnitAddButton() As System.Web.UI.WebControls.ImageButton 
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitAddButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property

        #Region "Helper Properties"
        
        Public Overrides Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
        ' This is used to build URLs to link to other pages based on the current
        ' record in this page.
            
            Dim needToProcess As Boolean = AreAnyUrlParametersForMe(url, arg)
            if (needToProcess = True) Then
              
              Dim recCtl As ContentUnitTableControlRow = Me.GetSelectedRecordControl()
                
              If recCtl Is Nothing AndAlso url.IndexOf("{") >= 0
                  ' Localization.
                  Throw new Exception(Page.GetResourceValue("Err:NoRecSelected", "CMSPro"))
              End If
              Dim rec As ContentUnitRecord = Nothing
              If Not recCtl Is Nothing
                  rec = recCtl.GetRecord()
              End If

              Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
            End If
            Return url
            
        End Function
        
        Public Function GetSelectedRecordControl() As ContentUnitTableControlRow
    
            ' Always Nothing here, so a URL containing "{" that needs this control always raises
            ' NoRecSelected.
            Return Nothing
                
        End Function

        Public Function GetRecordControls() As ContentUnitTableControlRow()
    
            Dim recList As ArrayList = New ArrayList()
           
                ' Returns every row in repeater order, including hidden and new rows.
                Dim rep As System.Web.UI.WebControls.Repeater = CType(Me.FindControl("ContentUnitTableControlRepeater"), System.Web.UI.WebControls.Repeater)
                For Each repItem As System.Web.UI.WebControls.RepeaterItem In rep.Items
                
                    Dim recControl As ContentUnitTableControlRow = CType(repItem.FindControl("ContentUnitTableControlRow"), ContentUnitTableControlRow)
                    recList.Add(recControl)
                        
                Next
               
            Return CType(recList.ToArray(GetType(ContentUnitTableControlRow)), ContentUnitTableControlRow())
                
        End Function
        
        ''' <summary>
        ''' Throws InvalidCastException if the control is hosted on a page that does not derive from
        ''' BaseApplicationPage.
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
