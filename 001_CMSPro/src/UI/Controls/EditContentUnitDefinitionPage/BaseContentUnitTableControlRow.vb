#Region "Imports statements"

Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses.Data
Imports BaseClasses.Utils

Imports CMSPro.Business
Imports CMSPro.Data
Imports CMSPro.UI

#End Region

Namespace UI.Controls.EditContentUnitDefinitionPage
	
  ''' <summary>
  ''' This is one row of the grid. Its ContentUnitRecord is rebuilt on each request from
  ''' RecordUniqueId, a key kept in ViewState. CheckSum detects edits made by another user in the
  ''' meantime.
  ''' </summary>
  Public Class BaseContentUnitTableControlRow 
    Inherits BaseApplicationRecordControl
        
				' When adding any custom logic to this class, add it to ContentUnitTableControlRow
				' in ContentUnitTableControl.vb - adding it here will result in it being lost if the
				' file is regenerated (e.g. if a field is added to the database).

		#Region "Security"

				' There are no security parameters defined for this user control
		#End Region

    
        Public Overridable Property IsNewRecord() As Boolean
            Get
                Return Me._IsNewRecord
            End Get
            Set(ByVal value As Boolean)
                Me._IsNewRecord = value
            End Set
        End Property
        ''' <summary>
        ''' This defaults to True, so a row that was never bound to a stored record is treated as
        ''' new and Delete leaves the database alone.
        ''' </summary>
        Private _IsNewRecord As Boolean = True

    Public Overridable Property DataChanged() As Boolean
        Get
            Return Me._DataChanged
        End Get
        Set(ByVal value As Boolean)
            Me._DataChanged = value
        End Set
    End Property
    Private _DataChanged As Boolean = False
    Public Overridable Property ResetData() As Boolean
        Get
            Return Me._ResetData
        End Get
        Set(ByVal value As Boolean)
            Me._ResetData = value
        End Set
    End Property
    Private _ResetData As Boolean = False


    ' To customize, override this method in ContentUnitTableControlRow.
    Public Overridable Sub LoadData()
      ' Read the record from the database, or create a new one.
      If Not Me.RecordUniqueId Is Nothing AndAlso Me.RecordUniqueId.Trim <> "" Then
        ' A blank or missing RecordUniqueId yields a fresh, unsaved record.
        Me.DataSource = ContentUnitTable.GetRecord(Me.RecordUniqueId, True)
      Else
        Me.DataSource = New ContentUnitRecord()
      End If
    End Sub

    ' Since this is a row in the table, the data for this row is loaded by the 
    ' LoadData method of BaseContentUnitTableControl when the data for the entire
    ' table is loaded.  
    ' To customize, override this method in ContentUnitTableControlRow.
    Public Overrides Sub DataBind()
      ' The DataBind method binds the user interface controls to value from record.
      MyBase.DataBind()

      'Make sure that the DataSource is initialized.
      If Me.DataSource Is Nothing Then
        Return
      End If

			' The checksum is taken only while empty, so it keeps the value from when the row was
			' shown and is not refreshed by later binds. SaveData compares against it.
			If Not Me.DataSource.GetCheckSumValue Is Nothing Then
				If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
					Me.CheckSum = Me.DataSource.GetCheckSumValue.Value
      	End If
      End If
      ' The selected value is the stored value if set, otherwise the column default for an unsaved
      ' record, otherwise nothing.
      If Me.DataSource.ContentType0Specified Then
        Me.PopulateContentType1DropDownList(Me.DataSource.ContentType0.ToString(), 100)
      ElseIf Not Me.DataSource.IsCreated Then
        Me.PopulateContentType1DropDownList(ContentUnitTable.ContentType0.DefaultValue, 100)
      Else
        Me.PopulateContentType1DropDownList(Nothing, 100)
      End If
      Dim LineOrderValue As String
      If Me.DataSource.LineOrderSpecified Then
        LineOrderValue = Me.DataSource.Format(ContentUnitTable.LineOrder)
        Me.LineOrder.Text = LineOrderValue
      Else
        Me.LineOrder.Text = ContentUnitTable.LineOrder.Format(ContentUnitTable.LineOrder.DefaultValue)
      End If
      Dim UnitLabelValue As String
      If Me.DataSource.UnitLabelSpecified Then
        UnitLabelValue = Me.DataSource.Format(ContentUnitTable.UnitLabel)
        Me.UnitLabel.Text = UnitLabelValue
      Else
        Me.UnitLabel.Text = ContentUnitTable.UnitLabel.Format(ContentUnitTable.UnitLabel.DefaultValue)
      End If

      Me.IsNewRecord = True
      If Me.DataSource.IsCreated Then
        Me.IsNewRecord = False
        ' The key is kept so later postbacks can reload this same record.
        Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
      End If

    End Sub

    ' To customize, override this method in ContentUnitTableControlRow.
    Public Overridable Sub SaveData()
      ' Create new instance of the Business.ContentUnitRecord class that will be used to store the data

      Me.LoadData()

			' The check runs only when both checksums exist. A mismatch means the stored row
			' changed after it was shown, and the save is abandoned.
			If Not Me.DataSource.GetCheckSumValue Is Nothing AndAlso Not Me.CheckSum Is Nothing AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue.Value Then
				Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
			End If

      ' The parent definition supplies the foreign key. It is loaded on demand, and a missing
      ' parent stops the save.
      Dim parentRecord As ContentUnitDefinitionRecordControl = CType(Page.FindControlRecursively("ContentUnitDefinitionRecordControl"), ContentUnitDefinitionRecordControl)
      If Not parentRecord Is Nothing AndAlso parentRecord.DataSource Is Nothing Then parentRecord.LoadData()
      If parentRecord Is Nothing OrElse parentRecord.DataSource Is Nothing Then
            Throw New Exception(Page.GetResourceValue("Err:NoParentRecId", "CMSPro"))
          End If
      Me.DataSource.ContentUnitDefinitionID = parentRecord.DataSource.ContentUnitDefinitionID

      ' Validate is empty here. An override that throws stops the save before any control value is
      ' copied into the record.
      Me.Validate()

      Me.GetUIData()

      ' The database and the parent grid's flags are touched only when a parsed value differs;
      ' this row's own flags are set either way.
      If Me.DataSource.IsAnyValueChanged Then
        Me.DataSource.Save()

        Dim parControl As ContentUnitTableControl  = 
          CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentUnitTableControl"), ContentUnitTableControl)

        parControl.DataChanged = True
        parControl.ResetData = True
      End If

      ' Update DataChanged property so that the grid refreshes with the new data.
      Me.DataChanged = True
      Me.ResetData = True			
      ' Clearing the checksum lets the next DataBind capture the value of the record as it is
      ' after the save.
      Me.CheckSum = ""
  End Sub

    ' To customize, override this method in ContentUnitTableControlRow.
    Public Overridable Sub GetUIData() 
        ' Retrieve the values in the user interface controls and set into record.
        ' The Parse functions will set the values into the record if the values
        ' can be successfully converted into the data type of that column.
        Me.DataSource.Parse(BaseClasses.Utils.MiscUtils.GetValueSelectedPageRequest(Me.ContentType1), ContentUnitTable.ContentType0)
        Me.DataSource.Parse(Me.LineOrder.Text, ContentUnitTable.LineOrder)
        Me.DataSource.Parse(Me.UnitLabel.Text, ContentUnitTable.UnitLabel)
    End Sub
 
    ' To customize, override this method in ContentUnitTableControlRow.
    Public Overridable Function CreateWhereClause() As WhereClause
    
      Return Nothing
          
    End Function    

    ' To customize, override this method in ContentUnitTableControlRow.
    Public Overridable Sub Validate()

    End Sub

    ' To customize, override this method in ContentUnitTableControlRow.
    Public Overridable Sub Delete()
      ' Delete the data from the database.
      
      ' If this record is newly added, then simply return
      If Me.IsNewRecord Then
        ' Unsaved rows were never stored, so there is nothing to delete.
        Return
      End If

      Dim pkValue As KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)
      
      ContentUnitTable.DeleteRecord(pkValue)

      Dim parControl As ContentUnitTableControl  = 
        CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentUnitTableControl"), ContentUnitTableControl)

      parControl.DataChanged = True
      parControl.ResetData = True
    End Sub				
    
		
    Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
      '
      ' Determine if this control contains a record, if so, get specific record and
      ' databind
      '
      Try
        ' Reload is skipped when ErrorOnPage is set, so values the user typed stay in the controls
        ' after a failed save or delete.
        DbUtils.StartTransaction
        If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
          ' The reload shows the stored record, so its checksum is taken again.
          Me.CheckSum = ""
          Me.LoadData
          Me.DataBind
        End If
      Catch ex As Exception
        ' Failures are shown as a browser alert instead of ending the request.
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        DbUtils.EndTransaction
      End Try
    End Sub
	
    Protected Overrides Sub LoadViewState(ByVal savedState As Object) 
      MyBase.LoadViewState(savedState)
      
      ' Only non-blank stored values are restored; otherwise the defaults (IsNewRecord True,
      ' CheckSum Nothing) stand.
      Dim newRecordFlag As String = CType(ViewState("IsNewRecord"), String)
      If newRecordFlag IsNot Nothing AndAlso newRecordFlag.Trim <> "" Then
        Me.IsNewRecord = Boolean.Parse(newRecordFlag)
      End If
    
      Dim myCheckSum As String = CType(ViewState("CheckSum"), String)
      If myCheckSum IsNot Nothing AndAlso myCheckSum.Trim <> "" Then
        Me.CheckSum = myCheckSum
      End If
    End Sub

    Protected Overrides Function SaveViewState() As Object
      
      ' This is stored as text and read back with Boolean.Parse in LoadViewState.
      ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
      
      ViewState("CheckSum") = Me.CheckSum
    
      Return MyBase.SaveViewState()
    End Function

    Public Overridable Function CreateWhereClause_ContentType1DropDownList() As WhereClause
      ' By default, show all records in the dropdown. This code can be customized.
    
      Dim wc As WhereClause = New WhereClause()
      
      Return wc 
    End Function

    Protected Overridable Sub PopulateContentType1DropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)
      ' By default, load all records. This code can be customized.
    
      Dim wc As WhereClause = CreateWhereClause_ContentType1DropDownList()
        Dim orderBy As OrderBy = New OrderBy(false, true)
        ' Items are listed by content type name in ascending order.
        orderBy.Add(ContentTypeTable.ContentType0, OrderByItem.OrderDir.Asc)
		
      ' Set the selected value of the DropDownList control to the SelectedValue.
      ContentType1.Items.Clear
      
      ' At most maxItems records are loaded, starting at the first; DataBind passes 100.
      For Each itemValue As ContentTypeRecord In ContentTypeTable.GetRecords(wc, orderBy, 0, maxItems)
        Dim text As String = Nothing
        Dim value As String = Nothing
              	  
        ' A record without ContentTypeID produces an item with no text and no value.
        If itemValue.ContentTypeIDSpecified Then
          value = itemValue.ContentTypeID.ToString()
    
			text = itemValue.Format(ContentTypeTable.ContentType0)
		
        End If
        
        Dim listItem As ListItem = New ListItem(text, value)
        
        Me.ContentType1.Items.Add(listItem)
      Next

      ' Set the selected value.
      If Not selectedValue Is Nothing AndAlso selectedValue.Trim <> "" Then
        
        ' First try to select the value from the Dropdown list.
        If Not BaseClasses.Utils.MiscUtils.SetSelectedValue(ContentType1, selectedValue) AndAlso Not BaseClasses.Utils.MiscUtils.SetSelectedValue(ContentType1, ContentUnitTable.ContentType0.Format(selectedValue)) Then
          ' If the value is not present in the dropdown, that means the value is not part
          ' of the list (based on the WhereClause clause), but we add it anyway because 
          ' the overall list is not complete without it.
                 
          Dim text As String = ContentUnitTable.ContentType0.Format(selectedValue)
          ' A stored value missing from the loaded items, e.g. one beyond the item limit, is
          ' inserted at the top and selected, so it is not lost on save.
          Dim listItem As ListItem = New ListItem(text, selectedValue)
          listItem.Selected = True
                  
          ContentType1.Items.Insert(0, listItem)
          
        End If
        
      End If

      ' The placeholder is inserted last so it always sits at index 0, above any value inserted
      ' for the selection.
      ContentType1.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))
    End Sub
	
		Public Overridable Sub ContentUnitRowDeleteButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
			Try
				DbUtils.StartTransaction
        ' A refreshed page resubmits the click; skipping it keeps the same row from being queued
        ' twice.
        If Not Me.Page.IsPageRefresh Then
          Dim parentControl As ContentUnitTableControl = 
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentUnitTableControl"), ContentUnitTableControl)
          If Not IsNothing(parentControl) Then
            If Not Me.IsNewRecord Then
              ' Only stored rows are queued for deletion; new rows are just hidden.
              parentControl.AddToDeletedRecordIds(Me)
            End If
            Me.Visible = False
          End If
        End If
        Me.Page.CommitTransaction(sender)
      Catch ex As Exception
        Me.Page.RollBackTransaction(sender)
        ' Setting ErrorOnPage makes this row's PreRender skip the reload.
        Me.Page.ErrorOnPage = True
      
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
			Finally
				DbUtils.EndTransaction
			End Try
		End Sub

		Protected Overridable Sub ContentType1_SelectedIndexChanged (ByVal sender As Object, ByVal args As EventArgs)
			Dim selectedValue As String = BaseClasses.Utils.MiscUtils.GetValueSelectedPageRequest(Me.ContentType1)
			If Not selectedValue Is Nothing AndAlso selectedValue.Trim <> ""  Then
				If (Not BaseClasses.Utils.MiscUtils.SetSelectedValue(ContentType1, selectedValue)) AndAlso  (Not BaseClasses.Utils.MiscUtils.SetSelectedValue(ContentType1, ContentUnitTable.ContentType0.Format(selectedValue)))  Then
					' If the value is not present in the dropdown, that means the value is not part
					' of the list (based on the WhereClause clause), but we add it anyway because 
					' the overall list is not complete without it.
					Dim text As String = ContentUnitTable.ContentType0.Format(selectedValue)
					Dim listItem As ListItem = New ListItem(text, selectedValue)
					listItem.Selected = True
					ContentType1.Items.Insert(0, listItem)
				End If
			End If
		End Sub		
      
    #Region "Helper Properties"
    
        
    Public Property RecordUniqueId() As String
      Get
        ' This lives in ViewState and so survives postbacks, unlike DataSource, which is Nothing
        ' at the start of each request until LoadData runs.
        Return CType(Me.ViewState("BaseContentUnitTableControlRow_Rec"), String)
      End Get
      Set(ByVal value As String)
        Me.ViewState("BaseContentUnitTableControlRow_Rec") = value
      End Set
    End Property

  Public Property DataSource() As Business.ContentUnitRecord
    Get
        Return Me._DataSource
    End Get
    Set(value As Business.ContentUnitRecord)
        Me._DataSource = value
    End Set
  End Property
  Private _DataSource As Business.ContentUnitRecord
    
		Public Overridable Property CheckSum() As String 
			Get
				 Return Me._checkSum
			End Get
			Set(ByVal value As String)
				Me._checkSum = value
			End Set
		End Property
		Private _checkSum As String 

    Public Property TotalPages() As integer
      Get
        return Me._TotalPages
      End Get
      Set(ByVal value As integer)
        Me._TotalPages = value
      End Set
    End Property
    Private _TotalPages As integer

    Public Property PageIndex() As integer
      Get
        return Me._PageIndex
      End Get
      Set(ByVal value As integer)
        Me._PageIndex = value
      End Set
    End Property
    Private _PageIndex As integer

    Public Property DisplayLastPage() As Boolean 
      Get
        Return Me._DisplayLastPage 
      End Get
      Set(ByVal value As Boolean)
        Me._DisplayLastPage = value
      End Set
    End Property
    Private _DisplayLastPage As Boolean 
		
		
#End Region

#Region "Helper Functions"

    Public Overrides Overloads Function ModifyRedirectUrl(url As String, arg As String, ByVal bEncrypt AS Boolean) as String
      Dim rec As ContentUnitRecord = Nothing
      Try
        rec = Me.GetRecord()
      Catch
      End Try
      ' A URL containing "{" needs a record to fill its placeholders. Errors from GetRecord are
      ' swallowed here and surface only through this check.
      If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
        Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
      End If
      Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
    End Function

    Public Overloads Function GetRecord() As ContentUnitRecord
      If Not Me.DataSource Is Nothing Then
        Return Me.DataSource
      End If
      If Not Me.RecordUniqueId Is Nothing Then
        Return ContentUnitTable.GetRecord(Me.RecordUniqueId, True)
      End If
      ' This is reached only when neither a loaded record nor a stored key exists.
      Throw new Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
    End Function

		Public Overloads ReadOnly Property Page() As BaseApplicationPage
			Get
				Return CType(MyBase.Page, BaseApplicationPage)
			End Get
		End Property

    Public ReadOnly Property ContentType1() As System.Web.UI.WebControls.DropDownList
      Get 
        ' The control is looked up on every access; the result is Nothing if no child has this ID.
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentType1"), System.Web.UI.WebControls.DropDownList)
      End Get
    End Property
		
    Public ReadOnly Property ContentUnitRowDeleteButton() As System.Web.UI.WebControls.ImageButton
      Get 
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitRowDeleteButton"), System.Web.UI.WebControls.ImageButton)
      End Get
    End Property
		
    Public ReadOnly Property LineOrder() As System.Web.UI.WebControls.TextBox
      Get 
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "LineOrder"), System.Web.UI.WebControls.TextBox)
      End Get
    End Property
		
    Public ReadOnly Property UnitLabel() As System.Web.UI.WebControls.TextBox
      Get 
        Return CType(Utils.MiscUtils.FindControlRecursively(Me, "UnitLabel"), System.Web.UI.WebControls.TextBox)
      End Get
    End Property
		
#End Region

Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    ' Handlers are wired during Init so the postback events raised later in the request reach
    ' them.
    AddHandler ContentUnitRowDeleteButton.Click, AddressOf ContentUnitRowDeleteButton_Click
    AddHandler ContentType1.SelectedIndexChanged, AddressOf ContentType1_SelectedIndexChanged
End Sub

Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Setup the button actions. Please do not write any code in this function. Write the code 
    ' in the event handlers.
  ContentUnitRowDeleteButton.Attributes.Add("onClick", "return (confirm('" & Page.GetResourceValue("DeleteRecordConfirm", "CMSPro") & "'));")

End Sub


End Class

End Namespace
