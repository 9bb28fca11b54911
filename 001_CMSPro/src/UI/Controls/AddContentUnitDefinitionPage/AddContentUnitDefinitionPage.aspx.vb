Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports BaseClasses.Web.UI.WebControls
Imports System.Web.UI.WebControls
Imports System.Collections.Generic


Namespace UI.Controls.AddContentUnitDefinitionPage


''' <summary>
''' Row control of the content unit table. It binds one ContentUnitRecord, keeps the record key and
''' checksum in view state between postbacks, saves the record under the parent definition record
''' and queues it for deletion in the parent table.
''' </summary>
Public Class BaseContentUnitTableControlRow
        Inherits BaseApplicationRecordControl
        Private _IsNewRecord As Boolean = True

        Private _DataChanged As Boolean = False
        Private _ResetData As Boolean = False
        Private _DataSource As CMSPro.Business.ContentUnitRecord
      
#Region "Event Handlers"
    
    'Virtual method that can be overriden in derived classes. Default logic for the init event
    '   of the ContentUnitTableControlRow control.
    Protected Overridable Sub Control_Init(sender As object, e As System.EventArgs) Handles MyBase.Init

                    AddHandler Me.ContentUnitRowDeleteButton.Click, AddressOf ContentUnitRowDeleteButton_Click
                            AddHandler Me.ContentType1.SelectedIndexChanged, AddressOf ContentType1_SelectedIndexChanged
            
      
    End Sub
   
    'Virtual method that can be overriden in derived classes. Default logic for the load event
    '   of the ContentUnitTableControlRow control.
    Protected Overridable Sub Control_Load(sender As object, e As System.EventArgs) Handles MyBase.Load
        ' If the user cancels the dialog, the script returns false and the postback that runs the
        ' delete handler does not happen.
        Me.ContentUnitRowDeleteButton.Attributes.Add("onClick", "return (confirm('" & Me.Page.GetResourceValue("DeleteRecordConfirm", "CMSPro") & "'));")
    End Sub
    
#End Region

#Region "Control Methods"
    
    'Virtual method to load the data from the database
    '
    Public Overridable Sub LoadData()
        ' load the data from the database
        ' 
        
        ' if RecordUniqueId is specified in the Query String, use it to load the record
        If (Not RecordUniqueId Is Nothing andalso (RecordUniqueId.trim <> "")) Then
            ' load the record from the database
            Me.DataSource = CMSPro.Business.BaseContentUnitTable.GetRecord(RecordUniqueId, True)
        Else
            ' Without a RecordUniqueId the row is bound to a fresh in-memory record, so the
            ' controls show column defaults.
            Me.DataSource = new CMSPro.Business.ContentUnitRecord()
        End If
        
    End Sub
    
    'Virtual method to populate the UI Controls with the data
    '
    Public Overrides Sub DataBind()
        ' bind the record to the UI Controls
        '

        MyBase.DataBind()

        
        ' make sure we have a record to populate the UI
        '
        Dim rec As CMSPro.Business.ContentUnitRecord = DataSource
        If (rec Is Nothing) then
            ' no record, nothing to do
            
            Return
        End If
        
                                        If (Not Me.DataSource.GetCheckSumValue() Is Nothing) Then
                ' Only an empty CheckSum is filled, so across postbacks it keeps the value from
                ' the first binding. SaveData relies on this to detect a concurrent change.
                If (Me.CheckSum Is Nothing OrElse (Me.CheckSum.Trim = ""))
                    Me.CheckSum = Me.DataSource.GetCheckSumValue().Value
                End If
            End If

        ' populate the ContentType1 field
        '
        If (Me.DataSource.ContentType0Specified) Then
            Me.PopulateContentType1DropDownList(Me.DataSource.ContentType0.ToString(), 100)
        Else
            ' The column default is used only for a record not yet stored. An existing record with
            ' no content type shows only the placeholder as selected.
            If (Not Me.DataSource.IsCreated) Then

                 Me.PopulateContentType1DropDownList(CMSPro.Business.BaseContentUnitTable.ContentType0.DefaultValue, 100)

            Else             
                Me.PopulateContentType1DropDownList(Nothing, 100)

            End If
        End If

        ' populate the LineOrder field
        '
        If (Me.DataSource.LineOrderSpecified) Then

                  Dim LineOrder_formatted As String = Me.DataSource.Format(CMSPro.Business.BaseContentUnitTable.LineOrder)
                  Me.LineOrder.Text = LineOrder_formatted


        Else
        
            Me.LineOrder.Text = CMSPro.Business.BaseContentUnitTable.LineOrder.Format(CMSPro.Business.BaseContentUnitTable.LineOrder.DefaultValue)

        End If

        ' populate the UnitLabel field
        '
        If (Me.DataSource.UnitLabelSpecified) Then

                  Dim UnitLabel_formatted As String = Me.DataSource.Format(CMSPro.Business.BaseContentUnitTable.UnitLabel)
                  Me.UnitLabel.Text = UnitLabel_formatted


        Else
        
            Me.UnitLabel.Text = CMSPro.Business.BaseContentUnitTable.UnitLabel.Format(CMSPro.Business.BaseContentUnitTable.UnitLabel.DefaultValue)

        End If

        ' setup the editable and selection controls
        '
        Me.IsNewRecord = True
        ' IsNewRecord is recomputed on every bind. RecordUniqueId keeps the key in XML form in
        ' view state, so Delete and GetRecord can reach the record on later postbacks without
        ' DataSource.
        If (Me.DataSource.IsCreated)
            Me.IsNewRecord = False
                       Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
                
        End If


    End Sub
    
    ' Virtual method which loads the record from the database and calls UpdateRecord
    '
    Public Overridable Sub SaveData()
      
        ' The record is read again from the database so that its current checksum can be compared
        ' with the one captured when the row was first bound and carried in view state.
        LoadData()

        ' throw an exception when Check Sum is invalid
        If not Me.DataSource.GetCheckSumValue is Nothing AndAlso Not Me.CheckSum Is Nothing AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue().Value Then
            ' A different checksum means the stored record changed after this row was shown, so
            ' the save is refused. The check is skipped when either checksum is Nothing.
            Throw new Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
        End If
        
        ' get the parent ContentUnitDefinitionRecordControl
        Dim parentControl As ContentUnitDefinitionRecordControl = CType(Me.Page.FindControlRecursively("ContentUnitDefinitionRecordControl"), ContentUnitDefinitionRecordControl)

        If (Not parentControl Is Nothing) Then
            ' make sure the parent control is loaded
                       
            If (parentControl.DataSource Is Nothing)
                ' Loaded only if the parent has no data yet. Its key becomes this row's foreign
                ' key.
                parentControl.LoadData()
            End If
        End If
        
        ' make sure we got the parent record
        If (parentControl Is Nothing OrElse parentControl.DataSource Is Nothing) Then
            ' Without a parent record the foreign key cannot be set, so the save stops here.
            Throw New Exception(Page.GetResourceValue("Err:NoParentRecId", "CMSPro"))
        End If

        ' set the foreign key
      
        Me.DataSource.ContentUnitDefinitionID = parentControl.DataSource.ContentUnitDefinitionID
      
        ' Runs before GetUIData, so an override sees the record as loaded plus the parent key, not
        ' the user's values.
        Me.Validate()
      
        Me.GetUIData()
                                
        ' Nothing is written when the parsed values equal the loaded ones. The parent table is
        ' flagged only when a save happened.
        If Me.DataSource.IsAnyValueChanged Then
            Me.DataSource.Save()
          Dim parent_ctl As ContentUnitTableControl = CType(MiscUtils.GetParentControlObject(Me, "ContentUnitTableControl"), ContentUnitTableControl)
          parent_ctl.DataChanged = true
          parent_ctl.ResetData = true

        End If

      ' This row is flagged in every case, so PreRender reloads it from the database after the
      ' save.
      DataChanged = true
      ResetData = true
      
      ' Cleared so that the next DataBind takes the checksum of the record just saved. Keeping the
      ' old value would make the next save fail the check.
      CheckSum = "" 
    End Sub

    'Virtual method to retrieve the information from the user interface and store it in the
    ' object.
    '
    Public Overridable Sub GetUIData()
          
                            
        Me.DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(ContentType1), CMSPro.Business.BaseContentUnitTable.ContentType0)
                                                                  
        Me.DataSource.Parse(Me.LineOrder.Text, CMSPro.Business.BaseContentUnitTable.LineOrder)
        Me.DataSource.Parse(Me.UnitLabel.Text, CMSPro.Business.BaseContentUnitTable.UnitLabel)
    End Sub
    
    'Virtual method that can be overriden in deived classes. It generates the WhereClause
    '   for the delete the record in this row.
    Public Overridable Function CreateWhereClause() As BaseClasses.Data.WhereClause
             Dim wc As BaseClasses.Data.WhereClause = Nothing

        
        
        Return wc
    End Function
    
    'Virtual method that allows data validation before the record is updated in the database.
    ' Throw an exception is invalid data should not be saved.
    '
    Public Overridable Sub Validate()
    End Sub
    
    'Virtual method to delete a record from the database.
    Public Overridable Sub Delete()
        
        ' IsNewRecord comes from view state, so this also holds on a postback where DataSource is
        ' not loaded.
        If (Me.IsNewRecord) Then
            ' since this record was never created in the database, there is nothing to do
            '
            Exit Sub
        End If
        
        ' Retrieve the Primary Key of the record to delete, in internal format.
        ' Since XmlToKey expects a primary key in XML format, ToXmlString when called
        ' on the Primary Key actual returns its value in internal format.
        '
        Dim pkValue As BaseClasses.Data.KeyValue = BaseClasses.Data.KeyValue.XmlToKey(Me.RecordUniqueId)
        
      
                  CMSPro.Business.BaseContentUnitTable.DeleteRecord(pkValue)
                      
                      
        ' Flags the parent table so it reloads without the deleted record.
        Dim parent_ctl As ContentUnitTableControl = CType(MiscUtils.GetParentControlObject(Me, "ContentUnitTableControl"), ContentUnitTableControl)
        parent_ctl.DataChanged = true
        parent_ctl.ResetData = true
                                  
    End Sub
         
    ''' <summary>
    ''' Reload and rebind happen only on a page refresh or after this row flagged a change.
    ''' Otherwise the posted values in the controls are kept. When an error is on the page nothing
    ''' is reloaded, so the user's entries stay for correction.
    ''' </summary>
    Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
      Try
        DbUtils.StartTransaction
        
                
                ' A row hidden by its delete button is not rebound. Return inside Try still runs
                ' Finally, so EndTransaction always follows StartTransaction.
                If Not Me.Visible Then Return
                If Me.Page.ErrorOnPage OrElse Not (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then Return

        
        ' Load Data from the database
        '
        Me.LoadData()
        
        ' Populate the UI controls using the data
        '
        DataBind()

      Catch ex As Exception
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        DbUtils.EndTransaction
      End Try
      
    End Sub
    
    'Called by the LoadViewState method of the parent Table Control.
    '
    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState)
        
        
        Dim isNewRecord AS String = CType(Me.ViewState("IsNewRecord"), String)
        ' A missing or blank entry leaves IsNewRecord at its default of True.
        If (Not isNewRecord Is Nothing AndAlso (isNewRecord.Trim <> "")) Then
            Me.IsNewRecord = Boolean.Parse(isNewRecord)
        End If

        Dim myCheckSum AS String = CType(Me.ViewState("CheckSum"), String)
            ' A blank checksum is not restored, so DataBind captures a fresh one.
            If (Not myCheckSum is Nothing AndAlso (myCheckSum.Trim <> "")) Then
                Me.CheckSum = myCheckSum
            End If
       
    End Sub
    
    'Called by the SaveViewState method of the parent Table Control.
    '
    Protected Overrides Function SaveViewState() As Object
        ' Stored as text because LoadViewState reads it back with Boolean.Parse.
        Me.ViewState("IsNewRecord") = Me.IsNewRecord().ToString

        Me.ViewState("CheckSum") = Me.CheckSum
                  
        Return MyBase.SaveViewState()
        
    End Function
    
    'Generate the where clause to be used to populate list of items for the DropDownList 
    '   ContentType1. This WHERE Clause will be used when the list of items is retrieved
    '   from the database
    '
    Public Overridable Function CreateWhereClause_ContentType1DropDownList() As BaseClasses.Data.WhereClause
    
        Dim wc As WhereClause
        wc = new WhereClause()

                
        Return wc
    
    End Function

    'Populate the items for the DropDownList 
    '   ContentType1.
    '
    Protected Overridable Sub PopulateContentType1DropDownList(ByVal selectedValue As String, _
                                            ByVal maxItems As Integer)

        ' get records from the database
        '
        Dim recList() As CMSPro.Business.ContentTypeRecord
        Dim wc As WhereClause = CreateWhereClause_ContentType1DropDownList()

        ' Create the OrderBy clause to sort based on the displayed value
        '
        Dim orderBy As BaseClasses.Data.OrderBy = new BaseClasses.Data.OrderBy(False, True)

        orderBy.Add(CMSPro.Business.BaseContentTypeTable.ContentType0, OrderByItem.OrderDir.Asc)
        Me.ContentType1.Items.Clear()

        ' add a ListItem for each record
        '
        Dim rec As CMSPro.Business.ContentTypeRecord
        ' At most maxItems records are listed, sorted by ContentType0. DataBind passes 100. The
        ' where clause is empty, so no filter applies.
        For Each rec In CMSPro.Business.BaseContentTypeTable.GetRecords(wc, orderBy, 0, maxItems)

            ' create the value and text for the ListItem for this record
            '
            Dim value As String = Nothing
            Dim text As String = Nothing

            ' A record without a ContentTypeID gives an item whose text and value are both
            ' Nothing.
            If (rec.ContentTypeIDSpecified) Then
                value = rec.ContentTypeID.ToString()
            
                 Dim ContentTypeID_formatted as string = rec.Format(CMSPro.Business.BaseContentTypeTable.ContentType0)
                 text = ContentTypeID_formatted

            End If
            
            ' create the ListItem
            '
            Dim listItem As New ListItem(text, value)
            
            ' Add the ListItem to the Items collection of the ContentType1
            '
            Me.ContentType1.Items.Add(listItem)
        Next
                
        ' set the selected value
        '
        If (Not selectedValue Is Nothing AndAlso selectedValue.Trim <> "") 
            ' The value is tried as given and then in formatted form. Only if neither matches an
            ' item is it added, so a stored content type beyond the first maxItems records still
            ' shows as selected.
            If (Not MiscUtils.SetSelectedValue(ContentType1, selectedValue.ToString()) AndAlso _
                Not MiscUtils.SetSelectedValue(ContentType1, CMSPro.Business.BaseContentUnitTable.ContentType0.Format(selectedValue))) Then

                 Dim formattedContentType0 As String = CMSPro.Business.BaseContentUnitTable.ContentType0.Format(selectedValue)
                Dim item As New ListItem(formattedContentType0, selectedValue)

                item.Selected = True
                Me.ContentType1.Items.Insert(0, item)

            End If
        End If

                  ' Inserted last at index 0, so the placeholder always sits above any item added
                  ' by the fallback above.
                  Me.ContentType1.Items.Insert(0, New ListItem(Me.Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--")) 
    End Sub

    'Called when the Delete button is clicked 
    '
    Public Overridable Sub ContentUnitRowDeleteButton_Click(ByVal sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
      Try
        DbUtils.StartTransaction

                ' Skipped on a page refresh so that resubmitting the same postback does not queue
                ' the deletion again.
                If Not Me.Page.IsPageRefresh Then
                 
                    ' get the parent control
                    Dim parent_ctl As ContentUnitTableControl = CType(MiscUtils.GetParentControlObject(Me, "ContentUnitTableControl"), ContentUnitTableControl)

                    If Not IsNothing(parent_ctl) Then
                                      
                        ' add the primary key to the DeletedRecordIds string
                        '
                        If (Not Me.IsNewRecord()) Then
                            parent_ctl.AddToDeletedRecordIds(Me)
                        End If                                      
                                      
         
                        ' The row is only hidden here. An existing record is queued in the parent
                        ' table through AddToDeletedRecordIds, and this handler deletes nothing in
                        ' the database. A new record is just dropped because it was never stored.
                        Me.Visible = False
                        
                    End If  
                End If
                   
        Me.Page.CommitTransaction(sender)

      Catch ex As Exception
        ' Report the error message to the end user
        '
        Me.Page.RollBackTransaction(sender)
        ' Makes PreRender skip reloading, so the row keeps what the user entered.
        Me.Page.ErrorOnPage = True

        
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        
      Finally
              DbUtils.EndTransaction
      End Try
    End Sub

    'Called when the selected index is changed for the control ContentType1
    '
    Protected Overridable Sub ContentType1_SelectedIndexChanged(ByVal sender As Object, ByVal args As System.EventArgs)
         

      ' Keeps the posted selection visible even when it is not among the listed items, using the
      ' same fallback as PopulateContentType1DropDownList.
      Dim value As String = MiscUtils.GetValueSelectedPageRequest(Me.ContentType1)

      If (Not value Is Nothing AndAlso value.Trim <> "") Then
        If (Not MiscUtils.SetSelectedValue(Me.ContentType1, value) AndAlso _
            Not MiscUtils.SetSelectedValue(Me.ContentType1, CMSPro.Business.BaseContentUnitTable.ContentType0.Format(value))) Then

          Dim formattedContentType0 As String = CMSPro.Business.BaseContentUnitTable.ContentType0.Format(value)
          Dim item As New ListItem(formattedContentType0, value)

          item.Selected = True
          Me.ContentType1.Items.Insert(0, item)
        End If
      End If

    
    End Sub
  
#End Region

#Region "Convenience methods to get/set the values of fields"
              
    Public Overridable Property IsNewRecord() As Boolean
        Get
           Return Me._IsNewRecord
        End Get
        Set(ByVal value As Boolean)
            Me._IsNewRecord = value
        End Set
    End Property
      
    Public Overridable Property DataChanged() As Boolean
        Get
           Return Me._DataChanged
        End Get
        Set(ByVal value As Boolean)
            Me._DataChanged = value
        End Set
    End Property

    Public Overridable Property ResetData() As Boolean
        Get
           Return Me._ResetData
        End Get
        Set(ByVal value As Boolean)
            Me._ResetData = value
        End Set
    End Property

    Public Property RecordUniqueId() As String
        Get
            Return CType(Me.ViewState("BaseContentUnitTableControlRow_Rec"), String)
        End Get
        Set(ByVal value As String)
            ViewState("BaseContentUnitTableControlRow_Rec") = value
        End Set
    End Property
    
    Public Property DataSource() As CMSPro.Business.ContentUnitRecord
        Get
            Return Me._DataSource 
        End Get
        Set(ByVal value As CMSPro.Business.ContentUnitRecord)
            Me._DataSource = value
        End Set
    End Property
    
    
              Private _checkSum As String
              Public Overridable Property CheckSum() As String
              Get
                     Return Me._checkSum
              End Get
              Set(ByVal value As String)
                      Me._checkSum = value
              End Set
              End Property

    Public Property TotalPages As Integer
        Get
              Return Me._TotalPages
        End Get
        Set(ByVal value As Integer)
              Me._TotalPages = value
        End Set
    End Property
    Private _TotalPages As Integer

    Public Property PageIndex As Integer
        Get
              Return Me._PageIndex
        End Get
        Set(ByVal value As Integer)
              Me._PageIndex = value
        End Set
    End Property
    Private _PageIndex As Integer

    Public Property DisplayLastPage As Boolean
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
    
    ''' <summary>
    ''' Each access searches the control tree again. The result is Nothing when no control with that
    ''' ID exists.
    ''' </summary>
    Public ReadOnly Property ContentType1() As System.Web.UI.WebControls.DropDownList
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentType1"), System.Web.UI.WebControls.DropDownList)
        End Get
    End Property
    
    Public ReadOnly Property ContentUnitRecordRowSelection() As System.Web.UI.WebControls.CheckBox
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitRecordRowSelection"), System.Web.UI.WebControls.CheckBox)
        End Get
    End Property
    
    Public ReadOnly Property ContentUnitRowDeleteButton() As System.Web.UI.WebControls.ImageButton
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitRowDeleteButton"), System.Web.UI.WebControls.ImageButton)
        End Get
    End Property
    
    Public ReadOnly Property LineOrder() As System.Web.UI.WebControls.TextBox
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "LineOrder"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property
    
    Public ReadOnly Property UnitLabel() As System.Web.UI.WebControls.TextBox
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UnitLabel"), System.Web.UI.WebControls.TextBox)
        End Get
    End Property
    
    
    Public Overrides Function ModifyRedirectUrl(url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
        Dim rec As CMSPro.Business.ContentUnitRecord = Nothing
        Try
          rec = Me.GetRecord()
        Catch 
        End Try
        
        ' Errors from GetRecord are swallowed. Only a URL containing "{" placeholders, which need
        ' record values, fails when no record is available.
        If (rec Is Nothing AndAlso url.IndexOf("{") >=0) Then

          ' Localization.
          Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
        End If

        Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
    End Function

    Public Function GetRecord() As CMSPro.Business.ContentUnitRecord

        ' The bound record is preferred. Otherwise the record is fetched by key, and the method
        ' throws if neither is available.
        If (Not Me.DataSource Is Nothing) Then
            Return Me.DataSource
        End If

        ' A blank key is not Nothing and is still passed to GetRecord.
        If (Not Me.RecordUniqueId Is Nothing) Then
            Return CMSPro.Business.BaseContentUnitTable.GetRecord(Me.RecordUniqueId, True)
        End If

        ' Localization.
        Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
    End Function

     ''' <summary>
     ''' The cast throws if the hosting page does not derive from BaseApplicationPage.
     ''' </summary>
     Public Shadows ReadOnly Property Page() As BaseApplicationPage
         Get
             Return CType(MyBase.Page, BaseApplicationPage)
         End Get
     End Property

#End Region

End Class

End Namespace
