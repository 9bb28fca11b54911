Imports System.Web.UI
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports CMSPro.Business

Namespace UI.Controls.AddUsersPage

  ''' <summary>
  ''' The delete handler casts rows to this class when queuing them, so rows must be created as this
  ''' type.
  ''' </summary>
  Public Class UserRolesTableControlRow
    Inherits BaseUserRolesTableControlRow

    ' The BaseUserRolesTableControlRow implements code for a ROW within the
    ' the UserRolesTableControl table.  The BaseUserRolesTableControlRow implements the DataBind and SaveData methods.
    ' The logic for these methods is Table specific and is implemented in the UserRolesTableControlRow
    ' class.
    ' The UserRolesTableControlRow class is derived from the BaseUserRolesTableControlRow class.

  End Class
    ''' <summary>
    ''' Rows find their table by ID and cast it to this class to set DataChanged, ResetData and the
    ''' deletion queue.
    ''' </summary>
    Public Class UserRolesTableControl
    Inherits BaseUserRolesTableControl

    ' The BaseUserRolesTableControl implements the LoadData, DataBind and other
    ' methods to load and display the data in a table control.

    ' This is the ideal place to add your code customizations. For example, you can override the LoadData, 
    ' CreateWhereClause, DataBind, SaveData, GetUIData, and Validate methods.

  End Class

  ''' <summary>
  ''' SaveData finds this control by the ID "UsersRecordControl". Its DataSource supplies the
  ''' UserId0 stamped on each saved role row.
  ''' </summary>
  Public Class UsersRecordControl
    Inherits BaseUsersRecordControl

    ' The BaseUsersRecordControl implements the LoadData, DataBind and other
    ' methods to load and display the data in a record control.

    ' This is the ideal place to add your code customizations. For example, you can override the LoadData, 
    ' CreateWhereClause, DataBind, SaveData, GetUIData, and Validate methods.
    
  End Class


  ''' <summary>
  '''  The BaseUserRolesTableControlRow implements the Row for the UserRolesTableControl 
  '''  control.
  ''' </summary>
  Public Class BaseUserRolesTableControlRow
    Inherits BaseApplicationRecordControl

    ''' <summary>
    '''  Called when the record control is initialized.
    ''' </summary>
    Protected Overridable Sub Control_Init(sender As Object, e As EventArgs) Handles MyBase.Init

      ' The Target is this row's own ProjectID UniqueID, so each row's link names the dropdown in
      ' its own row. Because of &=, the value appends to whatever RedirectUrl already holds.
      Me.ProjectIDAddRecordLink.Attributes("RedirectUrl") &= "?Target=" & Me.ProjectID.UniqueID & "&DFKA=ProjectName"
      ' This reads RedirectUrl after the line above has extended it. Returning false cancels the
      ' ImageButton postback, so the popup opens instead of running the server Click handler.
      Me.ProjectIDAddRecordLink.Attributes("onClick") = "window.open('" & Me.ProjectIDAddRecordLink.Attributes("RedirectUrl") & "','_blank', 'width=900, height=700, resizable, scrollbars, modal=yes'); return false;"

      ' Setup the filter and search events.
      AddHandler Me.ProjectIDAddRecordLink.Click, AddressOf ProjectIDAddRecordLink_Click
      AddHandler Me.UserRolesRowDeleteButton.Click, AddressOf UserRolesRowDeleteButton_Click
      AddHandler Me.ProjectID.SelectedIndexChanged, AddressOf ProjectID_SelectedIndexChanged
      AddHandler Me.RoleID.SelectedIndexChanged, AddressOf RoleID_SelectedIndexChanged

    End Sub

    ''' <summary>
    '''  Called when the record is loaded.
    ''' </summary>
    Protected Overridable Sub Control_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      ' If the user cancels the confirm, it returns false and no postback occurs, so the delete
      ' handler never runs.
      Me.UserRolesRowDeleteButton.Attributes.Add("onClick", "return (confirm('" & (CType(Me.Page, BaseApplicationPage)).GetResourceValue("DeleteRecordConfirm", "CMSPro") & "'));")
    End Sub

    Public Overridable Sub LoadData()
      ' METHOD CALLED BY: UserRolesTableControlRow.LoadData(), 
      ' UserRolesTableControl.LoadData()

      ' Read data from database. Returns an empty record object if nothing is found, unless ThrowExceptionIfNotFound is true.
      ' An exception is thrown only if RecordUniqueId contains an invalid format.
      If Not (Me.RecordUniqueId Is Nothing) AndAlso (Me.RecordUniqueId.Trim <> "") Then
        Me.DataSource = BaseUserRolesTable.GetRecord(Me.RecordUniqueId, True)
      Else
        ' A blank RecordUniqueId means a new, unsaved row. Its record reports IsCreated as False.
        Me.DataSource = New UserRolesRecord()
      End If

    End Sub

    ''' <summary>
    '''  Populate the UI components with the DataSource.
    ''' </summary>
    Public Overrides Sub DataBind()
      ' The DataBind method binds the values of the data object into the user 
      ' interface components in the current row. It also populates the foreign key dropdowns and sets the selected item
      ' based on the data object.

      MyBase.DataBind()
      ' With no DataSource the controls stay unbound and IsNewRecord keeps its current value.
      If Me.DataSource Is Nothing Then
        Return
      End If
        

      ' SETTING THE FIELDS

      If Not (Me.DataSource.GetCheckSumValue Is Nothing) Then
        ' CheckSum is taken only when empty, so the value from the first display (kept in
        ' ViewState) survives rebinds. SaveData compares it with a freshly loaded record to detect
        ' edits made by someone else in between.
        If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
          Me.CheckSum = Me.DataSource.GetCheckSumValue.Value
        End If
      End If
        
     
      ' ProjectID
      If Me.DataSource.ProjectIDSpecified Then
        ' Only the first 100 projects by name are listed. A stored value outside them is added
        ' back by PopulateProjectIDDropDownList.
        Me.PopulateProjectIDDropDownList(Me.DataSource.ProjectID.ToString, 100)
      Else
        If Not Me.DataSource.IsCreated Then
          ' A row not yet in the database starts on the column default. An existing row with no
          ' value gets no selection, leaving the placeholder shown.
          Me.PopulateProjectIDDropDownList(BaseUserRolesTable.ProjectID.DefaultValue, 100)
        Else
          Me.PopulateProjectIDDropDownList(Nothing, 100)
        End If
      End If
        
     
      ' RoleID
      If Me.DataSource.RoleIDSpecified Then
        Me.PopulateRoleIDDropDownList(Me.DataSource.RoleID.ToString, 100)
      Else
        If Not Me.DataSource.IsCreated Then
          Me.PopulateRoleIDDropDownList(BaseUserRolesTable.RoleID.DefaultValue, 100)
        Else
          Me.PopulateRoleIDDropDownList(Nothing, 100)
        End If
      End If
        

      ' Setting the IsNewRecord property.
      Me.IsNewRecord = True

      If Me.DataSource.IsCreated Then
        Me.IsNewRecord = False
        ' The key is kept as XML in ViewState through RecordUniqueId. Later postbacks reload the
        ' row from it in LoadData, and Delete parses it back with KeyValue.XmlToKey.
        Me.RecordUniqueId = DataSource.GetID.ToXmlString()
      End If

        
    End Sub

    Public Overridable Sub SaveData()
      ' METHOD CALLED BY: UserRolesTableControl.SaveData()

      ' *** The order of saving data
      ' 1. Load the existing record from the database. Since we save the entire record, this ensures 
      '    that fields not shown to the user are not overwritten.
      ' 2. Validate the data.
      ' 3. Set the values in the record with data from UI controls.
      ' 4. Save in the database.
      ' 5. Mark the data as changed so that the page is refreshed with the current data.

      ' 1. Load the existing record from the database.
      Me.LoadData()


      ' Check if the record has changed.
      If (Not Me.DataSource.GetCheckSumValue() Is Nothing) AndAlso Not (Me.CheckSum Is Nothing) AndAlso Not (Me.CheckSum = Me.DataSource.GetCheckSumValue.Value) Then
        ' This check must follow LoadData so it compares against the current database row. It is
        ' skipped when either checksum is missing, for example on a new row.
        Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
      End If

           
      ' The parent is looked up by ID across the whole page, not among this row's ancestors.
      Dim parentRecord As UsersRecordControl = CType(Page.FindControlRecursively("UsersRecordControl"), UsersRecordControl)
      

      ' Ensure that the table has a parent record.
      If parentRecord IsNot Nothing AndAlso parentRecord.DataSource Is Nothing Then
        ' The parent may not have loaded its data yet in this request. Without a parent record the
        ' row cannot get its UserId0, so saving stops with the error below.
        parentRecord.LoadData()
      End If
      If parentRecord Is Nothing OrElse parentRecord.DataSource Is Nothing Then
        Throw New System.Exception(Page.GetResourceValue("Err:NoParentRecId", "CMSPro"))
      End If
      
      ' Set the column in the DataSource.
      Me.DataSource.UserId0 = parentRecord.DataSource.UserId0

      ' 2. Validate the data.
      Me.Validate()

      ' 3. Set the values in the record with data from UI controls.
      Me.GetUIData()

      ' 4. Save in the database.
      ' We should not save the record if the data did not change. This
      ' will save a database hit and avoid triggering any database triggers.
      If Me.DataSource.IsAnyValueChanged Then
        ' Save record to database but do not commit yet.
        ' Auto generated ids are available after saving for use by child (dependent) records.
        Me.DataSource.Save()

        ' This is a PostBackAndRefresh table.  The record
        ' may have been filtered from this table after the 
        ' save. Filtering will not prevent the data from
        ' saving.
        DirectCast(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).DataChanged = True
        ' The parent table is flagged only when a save actually happened, so it reloads its rows.
        ' A row filtered out after saving is still saved.
        DirectCast(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).ResetData = True

      End If
          

      ' 5. Setting the DataChanged to true results in page refresh with the current data.
      Me.DataChanged = True
      ' These flags make this row's PreRender reload and rebind it from the database.
      Me.ResetData = True
      ' Clearing CheckSum lets the next DataBind take the checksum of the record just saved.
      ' Otherwise the next save would compare against the old value and report a conflict.
      Me.CheckSum = ""

    End Sub

    ''' <summary>
    '''  Retrieves the data from each user interface control in the current row and places each value into the corresponding field in
    '''  the record.
    ''' </summary>
    Public Overridable Sub GetUIData()


      ' ProjectID
      Me.DataSource.Parse(Utils.MiscUtils.GetValueSelectedPageRequest(Me.ProjectID), BaseUserRolesTable.ProjectID)

      ' RoleID
      Me.DataSource.Parse(Utils.MiscUtils.GetValueSelectedPageRequest(Me.RoleID), BaseUserRolesTable.RoleID)

    End Sub

    ''' <summary>
    '''  Creates a "where" clause for loading the data.
    ''' </summary>
    Public Overridable Function CreateWhereClause() As WhereClause
      'This CreateWhereClause is used for loading the data.
      Return Nothing
    End Function
  
    ''' <summary>
    '''  Validates the data. Override this method to provide your own validation. For example, range checking 
    '''  of values, interdependencies between values and so forth.
    ''' </summary>
    Public Overridable Sub Validate()

    End Sub

    ''' <summary>
    '''  Deletes the record.
    ''' </summary>
    Public Overridable Sub Delete()

      ' A new row has no database record and no key in RecordUniqueId, so there is nothing to
      ' delete.
      If Me.IsNewRecord = True Then
        Return
      End If

      Dim pkValue As KeyValue = KeyValue.XmlToKey(RecordUniqueId)
      BaseUserRolesTable.DeleteRecord(pkValue)

      ' Setting the DataChanged to true results in page refresh with the current data.
      ' This is a PostBackAndRefresh table.
      DirectCast(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).DataChanged = True
      DirectCast(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).ResetData = True

    End Sub

    ' event handler for Panel
    Private Sub Control_PreRender(sender As Object, e As EventArgs) Handles MyBase.PreRender
      Try

        ' A Return inside the Try still runs Finally, so EndTransaction is reached on every path.
        DbUtils.StartTransaction
        ' The pre-render event allows you to change the appearance of the controls based on the
        ' user's actions during the current page cycle.

        ' Do not populate the UI if there is an error on the page.
        If Me.Page.ErrorOnPage = True Then
          ' When an error is on the page, the posted values are kept on screen instead of being
          ' overwritten from the database.
          Return
        End If

        ' Populate UI after an OnClick server event has occurred.
        ' Server events are any actions taken by a control
        ' that cause a post-back to the Web server.
        If Not (Me.Page.IsPageRefresh) AndAlso Not (Me.DataChanged) AndAlso Not (Me.ResetData) Then
          ' The row is reloaded only on a refresh or when a save or delete flagged it. An ordinary
          ' postback keeps the user's edits.
          Return
        End If

        ' LoadData must come first, because DataBind reads DataSource.
        Me.LoadData()
        Me.DataBind()


      Catch ex As Exception
        ' Report the error message to the end user
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        DbUtils.EndTransaction
      End Try
    End Sub

    Protected Overrides Sub LoadViewState(savedState As Object)
      MyBase.LoadViewState(savedState)

      ' Values written as True or False by SaveViewState are parsed back. An absent or blank entry
      ' leaves the current value.
      Dim isNewRecordValue As String = CStr(Me.ViewState("IsNewRecord"))
      If Not (isNewRecordValue Is Nothing) AndAlso (isNewRecordValue.Trim <> "") Then
        Me.IsNewRecord = Boolean.Parse(isNewRecordValue)
      End If
      Dim myCheckSum As String = CStr(Me.ViewState("CheckSum"))
      ' A blank stored checksum does not overwrite one already set.
      If Not (myCheckSum Is Nothing) AndAlso (myCheckSum.Trim <> "") Then
        Me.CheckSum = myCheckSum
      End If


    End Sub

    Protected Overrides Function SaveViewState() As Object

      ' Both values are written into ViewState before the base call below, which is what
      ' serializes ViewState. Writing them after that call would not persist them.
      Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
      Me.ViewState("CheckSum") = Me.CheckSum


      Return MyBase.SaveViewState()
    End Function

#Region "Dependent RoleGroup Dropdowns"

    ''' <summary>
    '''  Create a where clause for the ProjectIDDropDownList DropDownList.
    ''' </summary>
    Public Overridable Function CreateWhereClause_ProjectIDDropDownList() As WhereClause
      ' An empty where clause selects every project, limited only by maxItems.
      Dim wc As WhereClause = New WhereClause()

      Return wc

    End Function

    ''' <summary>
    '''  Create a where clause for the RoleIDDropDownList DropDownList.
    ''' </summary>
    Public Overridable Function CreateWhereClause_RoleIDDropDownList() As WhereClause
      Dim wc As WhereClause = New WhereClause()

      Return wc

    End Function

#End Region

#Region "Populate DropDown Lists"

    ''' <summary>
    '''  Fills the ProjectID dropdown.
    ''' </summary>
    Protected Overridable Sub PopulateProjectIDDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)
      Dim wc = CreateWhereClause_ProjectIDDropDownList
      Dim orderBy As OrderBy = New OrderBy(False,True)
      orderBy.Add(BaseProjectsTable.ProjectName, OrderByItem.OrderDir.Asc)

      Dim pageNum As Integer = 0

      ' The list is cleared first so repeated binding does not duplicate items.
      Me.ProjectID.Items.Clear()
      For Each record As ProjectsRecord In BaseProjectsTable.GetRecords(wc, orderBy, pageNum, maxItems)

        Dim functionResult As String = Nothing
        Dim expressionResult As String = Nothing
        ' A record without a ProjectID still adds an item, with Nothing as both text and value.
        If record.ProjectIDSpecified Then
          functionResult = record.ProjectID.ToString()
          expressionResult = record.Format(BaseProjectsTable.ProjectName)
        End If


        Dim item As New System.Web.UI.WebControls.ListItem(expressionResult, functionResult)
        Me.ProjectID.Items.Add(item)
      Next record

      If (Not selectedValue Is Nothing) AndAlso Not (selectedValue.Trim = "") Then

        ' The raw value is tried first, then its formatted form. If neither is in the list, for
        ' example because it falls beyond the maxItems cap, an item is inserted whose text is the
        ' formatted ID rather than the project name.
        If MiscUtils.SetSelectedValue(Me.ProjectID, selectedValue) = False AndAlso Not MiscUtils.SetSelectedValue(Me.ProjectID, BaseUserRolesTable.ProjectID.Format(selectedValue)) Then
          ' The selectedValue exists in the database, but it is not in the list. This is possibly
          ' a timing issue, so update the list.
          Dim functionResult As String = BaseUserRolesTable.ProjectID.Format(selectedValue)
          Dim item As New System.Web.UI.WebControls.ListItem(functionResult, selectedValue)
          item.Selected = True
          Me.ProjectID.Items.Insert(0, item)
        End If

      End If

      ' The placeholder is inserted last at index 0, so it always sits above any item inserted for
      ' an unlisted value.
      Me.ProjectID.Items.Insert(0, New System.Web.UI.WebControls.ListItem(Me.Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))

    End Sub


    ''' <summary>
    '''  Fills the RoleID dropdown.
    ''' </summary>
    Protected Overridable Sub PopulateRoleIDDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)
      Dim wc = CreateWhereClause_RoleIDDropDownList
      Dim orderBy As OrderBy = New OrderBy(False,True)
      orderBy.Add(BaseRolesTable.Role, OrderByItem.OrderDir.Asc)

      Dim pageNum As Integer = 0

      Me.RoleID.Items.Clear()
      For Each record As RolesRecord In BaseRolesTable.GetRecords(wc, orderBy, pageNum, maxItems)

        Dim functionResult As String = Nothing
        Dim expressionResult As String = Nothing
        If record.RoleIDSpecified Then
          functionResult = record.RoleID.ToString()
          expressionResult = record.Format(BaseRolesTable.Role)
        End If


        Dim item As New System.Web.UI.WebControls.ListItem(expressionResult, functionResult)
        Me.RoleID.Items.Add(item)
      Next record

      If (Not selectedValue Is Nothing) AndAlso Not (selectedValue.Trim = "") Then

        If MiscUtils.SetSelectedValue(Me.RoleID, selectedValue) = False AndAlso Not MiscUtils.SetSelectedValue(Me.RoleID, BaseUserRolesTable.RoleID.Format(selectedValue)) Then
          ' The selectedValue exists in the database, but it is not in the list. This is possibly
          ' a timing issue, so update the list.
          Dim functionResult As String = BaseUserRolesTable.RoleID.Format(selectedValue)
          Dim item As New System.Web.UI.WebControls.ListItem(functionResult, selectedValue)
          item.Selected = True
          Me.RoleID.Items.Insert(0, item)
        End If

      End If

      Me.RoleID.Items.Insert(0, New System.Web.UI.WebControls.ListItem(Me.Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))

    End Sub


#End Region

#Region "Get UI Data for AddRecord link"

    ' handler for ImageButton
    Public Overridable Sub ProjectIDAddRecordLink_Click(sender As Object, args As ImageClickEventArgs)
      ' ModifyRedirectURL gets called for RedirectUrl
      Dim url As String = "../Projects/AddProjectsPage.aspx"
      Dim shouldRedirect As Boolean = True
      Dim formKey As String = Nothing
      Dim backHref As String = Nothing

      Dim criteria As String = Nothing
      Try
        DbUtils.StartTransaction
      
        ' The row's ModifyRedirectUrl runs first, then the page's, so placeholders are filled from
        ' the row record and then from the page.
        url = Me.ModifyRedirectUrl(url, "", False)
  
        url = Me.Page.ModifyRedirectUrl(url, "", False)
      

        Me.Page.CommitTransaction(sender)
      Catch ex As Exception
        Me.Page.RollBackTransaction(sender)
        ' After an error there is no redirect, and ErrorOnPage stops PreRender from rebinding over
        ' the user's input.
        shouldRedirect = False
        Me.Page.ErrorOnPage = True
      
        ' Report the error message to the end user
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        DbUtils.EndTransaction
      End Try
    
      If shouldRedirect Then
        ' Controls are saved to session before leaving, so their values can be restored on return.
        Me.Page.ShouldSaveControlsToSession = True
        Me.Page.Response.Redirect(url)
      ElseIf Not formKey Is Nothing AndAlso Not shouldRedirect Then
        Me.Page.ShouldSaveControlsToSession = True
        Me.Page.CloseWindow(True)
      End If
    
    End Sub
  
#End Region

#Region "Delete Related Child Records"

    Public Overridable Sub UserRolesRowDeleteButton_Click(sender As Object, args As ImageClickEventArgs)

      ' Enclose all database retrieval/update code within a Transaction boundary
      Try
        DbUtils.StartTransaction
      
      ' Delete the record.
      If Not Me.Page.IsPageRefresh Then
        Dim recCtl As UserRolesTableControl = CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl)
        If Not (IsNothing(recCtl)) Then
          ' Only saved rows are queued for deletion. An unsaved row is just hidden.
          If Not Me.IsNewRecord Then
            ' The queue takes UserRolesTableControlRow, so this cast fails for a row that is only
            ' the base type.
            recCtl.AddToDeletedRecordIds(CType(Me, UserRolesTableControlRow))
          End If
          ' Make the row invisible.
          Me.Visible = False
            
        End If
          
      End If
        
      Me.Page.CommitTransaction(sender)
      Catch ex As Exception
        Me.Page.RollBackTransaction(sender)
        Me.Page.ErrorOnPage = True

        ' Report the error message to the end user
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        DbUtils.EndTransaction
      End Try

    End Sub

#End Region

#Region "SetFocusInControl"

    ' handler for DropDownList
    Protected Overridable Sub ProjectID_SelectedIndexChanged(sender As Object, args As EventArgs)
      Dim returnValue As String
      returnValue = MiscUtils.GetValueSelectedPageRequest(Me.ProjectID)
      If (Not (returnValue Is Nothing)) AndAlso (Not (returnValue.Trim = "")) Then
        ' The posted value is reconciled the same way as when the list is populated, so an
        ' unlisted value stays selectable.
        If (MiscUtils.SetSelectedValue(Me.ProjectID, returnValue) = False) AndAlso (MiscUtils.SetSelectedValue(Me.ProjectID, BaseUserRolesTable.ProjectID.Format(returnValue)) = False) Then
          Dim selFunctionResult As String
          selFunctionResult = BaseUserRolesTable.ProjectID.Format(returnValue)
          Dim selItem As System.Web.UI.WebControls.ListItem = New System.Web.UI.WebControls.ListItem(selFunctionResult, returnValue)
          selItem.Selected = True
          Me.ProjectID.Items.Insert(0, selItem)
        End If
      End If
        


    End Sub

    ' handler for DropDownList
    Protected Overridable Sub RoleID_SelectedIndexChanged(sender As Object, args As EventArgs)
      Dim returnValue As String
      returnValue = MiscUtils.GetValueSelectedPageRequest(Me.RoleID)
      If (Not (returnValue Is Nothing)) AndAlso (Not (returnValue.Trim = "")) Then
        If (MiscUtils.SetSelectedValue(Me.RoleID, returnValue) = False) AndAlso (MiscUtils.SetSelectedValue(Me.RoleID, BaseUserRolesTable.RoleID.Format(returnValue)) = False) Then
          Dim selFunctionResult As String
          selFunctionResult = BaseUserRolesTable.RoleID.Format(returnValue)
          Dim selItem As System.Web.UI.WebControls.ListItem = New System.Web.UI.WebControls.ListItem(selFunctionResult, returnValue)
          selItem.Selected = True
          Me.RoleID.Items.Insert(0, selItem)
        End If
      End If
        


    End Sub


#End Region

#Region "Properties"

    Public Overridable Property IsNewRecord() As Boolean
      Get
        Return Me._IsNewRecord
      End Get
      Set(value As Boolean)
        Me._IsNewRecord = value
      End Set
    End Property


    Public Overridable Property DataChanged() As Boolean
      Get
        Return Me._DataChanged
      End Get
      Set(value As Boolean)
        Me._DataChanged = value
      End Set
    End Property
    Public Overridable Property ResetData() As Boolean
      Get
        Return Me._ResetData
      End Get
      Set(value As Boolean)
        Me._ResetData = value
      End Set
    End Property
    Private _IsNewRecord As Boolean = True
    Private _DataChanged As Boolean = False
    Private _ResetData As Boolean = False

    Public Property RecordUniqueId() As String
      Get
        ' The key lives in ViewState, so it survives postbacks without a database read.
        Return CType(Me.ViewState("BaseUserRolesTableControlRow_Rec"), String)
      End Get
      Set(value As String)
        Me.ViewState("BaseUserRolesTableControlRow_Rec") = value
      End Set
    End Property
  
    Public Property DataSource() As UserRolesRecord
      Get
        Return Me._DataSource
      End Get
      Set(value As UserRolesRecord)
        Me._DataSource = value
      End Set
    End Property

    Private _DataSource As UserRolesRecord

    Public Overridable Property CheckSum() As String
      Get
        Return Me._checkSum
      End Get
      Set(value As String)
        Me._checkSum = value
      End Set
    End Property
    Private _checkSum As String
    Public Property TotalPages() As Integer
      Get
        Return Me._TotalPages
      End Get
      Set(value As Integer)
        Me._TotalPages = value
      End Set
    End Property
    Private _TotalPages As Integer
    Public Property PageIndex() As Integer
      Get
        Return Me._PageIndex
      End Get
      Set(value As Integer)
        Me._PageIndex = value
      End Set
    End Property
    Private _PageIndex As Integer
    Public Property DisplayLastPage() As Boolean
      Get
        Return Me._DisplayLastPage
      End Get
      Set(value As Boolean)
        Me._DisplayLastPage = value
      End Set
    End Property
    Private _DisplayLastPage As Boolean

#Region "Helper Properties"
    
    Public ReadOnly Property ProjectID() As System.Web.UI.WebControls.DropDownList
      Get
        ' The control is searched for on every access. Nothing is returned if no control has that
        ' ID.
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectID"), System.Web.UI.WebControls.DropDownList)
      End Get
    End Property

    Public ReadOnly Property ProjectIDAddRecordLink() As System.Web.UI.WebControls.ImageButton
      Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDAddRecordLink"), System.Web.UI.WebControls.ImageButton)
      End Get
    End Property

    Public ReadOnly Property RoleID() As System.Web.UI.WebControls.DropDownList
      Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "RoleID"), System.Web.UI.WebControls.DropDownList)
      End Get
    End Property

    Public ReadOnly Property UserRolesRowDeleteButton() As System.Web.UI.WebControls.ImageButton
      Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesRowDeleteButton"), System.Web.UI.WebControls.ImageButton)
      End Get
    End Property


  
    ' Handle the clicking of a particular row's link in the DetailsTable
  
    Public Overrides Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
      Dim rec As UserRolesRecord = Nothing
      Dim ex As Exception = Nothing
      Try
        rec = Me.GetRecord
      Catch ex
      End Try
      ' An error reading the record is ignored unless the URL has "{" placeholders that need
      ' record data.
      If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
        ' Localization.
        Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
      End If
  
      Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
    End Function
  
    ' Returns the rec type object for this row
  
    Public Function GetRecord() As UserRolesRecord
  
      ' An already loaded DataSource is preferred. Otherwise the record is fetched by its key, and
      ' with neither available an error is raised.
      If Not Me.DataSource Is Nothing Then         
        Return Me.DataSource
      End If
  
      If Not Me.RecordUniqueId Is Nothing Then 
        Return BaseUserRolesTable.GetRecord(Me.RecordUniqueId, True)
      End If
      
      ' Localization.
      Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
    End Function  
    
    ' Get the page
  
    Public Shadows ReadOnly Property Page() As BaseApplicationPage
      Get
        ' This hides Control.Page. Calls made through a plain Control reference still get the base
        ' Page, and the cast fails if the page is not a BaseApplicationPage.
        Return CType(MyBase.Page, BaseApplicationPage)
      End Get
    End Property
  
#End Region

#End Region

End Class

End Namespace
