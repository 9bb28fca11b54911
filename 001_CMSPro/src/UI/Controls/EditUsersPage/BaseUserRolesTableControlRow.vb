#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CMSPro.Business
Imports CMSPro.UI

#End Region

  
Namespace UI.Controls.EditUsersPage
  
#Region "Class BaseUserRolesTableControlRow"

'
' BaseUserRolesTableControlRow class
' 
Public Class BaseUserRolesTableControlRow
        Inherits BaseApplicationRecordControl

#Region "Event Handlers"

    Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
      ' Setup the filter and search events.

          Me.ProjectIDAddRecordLink.Attributes("RedirectUrl") &= "?Target=" & Me.ProjectID.UniqueID & "&DFKA=ProjectName"
          ' This must follow the RedirectUrl append above because the script embeds the finished
          ' URL. Returning false stops the postback, so the page opens in a new window instead.
          Me.ProjectIDAddRecordLink.Attributes("onClick") = "window.open('" & Me.ProjectIDAddRecordLink.Attributes("RedirectUrl") & "','_blank', 'width=900, height=700, resizable, scrollbars, modal=yes'); return false;"
          AddHandler Me.ProjectIDAddRecordLink.Click, AddressOf ProjectIDAddRecordLink_Click      
      AddHandler Me.UserRolesRowDeleteButton.Click, AddressOf UserRolesRowDeleteButton_Click     
      AddHandler Me.ProjectID.SelectedIndexChanged, AddressOf ProjectID_SelectedIndexChanged
      AddHandler Me.RoleID.SelectedIndexChanged, AddressOf RoleID_SelectedIndexChanged
        End Sub

    Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' The resource text is placed inside a single-quoted script string, so it must not
            ' contain an unescaped apostrophe.
            Me.UserRolesRowDeleteButton.Attributes.Add("onClick", "return (confirm('" & Me.Page.GetResourceValue("DeleteRecordConfirm", "CMSPro") & "'));")
        End Sub

    Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
      Try
        DbUtils.StartTransaction
        ' Data is reloaded only when no error is pending and a refresh, a change or a reset was
        ' flagged. Otherwise the posted control values are left as the user entered them.
        If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
            ' The reload shows the stored record, so its checksum is taken again.
            Me.CheckSum = ""
            ' Load data from the database
            Me.LoadData()
            ' Populate all filters data
            Me.DataBind()
          
        End If
      Catch ex As Exception
        ' Failures are reported as a client alert rather than rethrown, so the page still renders.
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        DbUtils.EndTransaction
      End Try
        End Sub

#End Region
    
#Region "Helper Properties"
    
    Public Overridable Property IsNewRecord() As Boolean
        Get
            Return Me._IsNewRecord
        End Get
        Set(ByVal value As Boolean)
            Me._IsNewRecord = value
        End Set
    End Property
    ''' <summary>
    ''' This defaults to True so an unbound row is treated as new, and Delete does nothing for it.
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

    Public Property RecordUniqueId() As String
            Get
          Return CType(Me.ViewState("BaseUserRolesTableControlRow_Rec"), String)
        End Get
            Set(ByVal value As String)
          Me.ViewState("BaseUserRolesTableControlRow_Rec") = value
        End Set
        End Property

    Public Property DataSource() As CMSPro.Business.UserRolesRecord
            Get
          Return Me._DataSource
        End Get
            Set(ByVal value As CMSPro.Business.UserRolesRecord)
          Me._DataSource = value
        End Set
        End Property
  Private _DataSource As CMSPro.Business.UserRolesRecord
  
    Public Overridable Property CheckSum() As String
    Get
      Return Me._checkSum
    End Get
    Set(ByVal Value As String)
      Me._checkSum = Value
    End Set
  End Property
  Private _checkSum As String

    ' Get/Set values for paging
    Public Property TotalPages() As Integer
      Get
        Return Me._TotalPages
      End Get
      Set (value As Integer)
        Me._TotalPages = Value
      End Set
    End Property
    Private _TotalPages As Integer    

    Public Property PageIndex() As Integer
      Get
        Return Me._PageIndex
      End Get
      Set (value As Integer)
        Me._PageIndex = Value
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

#End Region  
  
#Region "Helper Functions"
  
    Public Overrides Overloads Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
    Dim currentRecord As CMSPro.Business.UserRolesRecord = Nothing
    Try
      currentRecord = Me.GetRecord()
    Catch
    End Try
    
    ' A missing record is tolerated unless the URL has "{" placeholders that need record fields.
    ' Errors from GetRecord are deliberately swallowed here.
    If currentRecord Is Nothing AndAlso url.IndexOf("{") >= 0 Then 
          ' Localization.
          Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
    End If        
    Return ModifyRedirectURL(url, arg, currentRecord, bEncrypt)      
  End Function

  ''' <summary>
  ''' A record already held is preferred over a database read. With neither a record nor an id, this
  ''' throws.
  ''' </summary>
  Public Function GetRecord() As CMSPro.Business.UserRolesRecord
    If Not Me.DataSource Is Nothing Then
      Return Me.DataSource
    End If    
    If Not Me.RecordUniqueId Is Nothing Then
      Return CMSPro.Business.BaseUserRolesTable.GetRecord(Me.RecordUniqueId, True)
    End If        
    
          ' Localization.
          Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))        
  End Function  

  ' Based on the action arg passed in.
  Public Overridable Sub LoadData()
    ' Validate the RecordUniqueId - this is sent over the query string. Hence need to protect against hackers
    If Not Me.RecordUniqueId Is Nothing AndAlso Me.RecordUniqueId.Trim <> "" Then
      ' A blank or whitespace id falls through to a new unsaved record, so the row renders as an
      ' empty new entry.
      Me.DataSource = CMSPro.Business.BaseUserRolesTable.GetRecord(Me.RecordUniqueId, True)
      Return
    End If
     
    Me.DataSource = New CMSPro.Business.UserRolesRecord()
  End Sub

  Public Overrides Sub DataBind()     
    ' The DataBind method binds the user interface controls to their respective values.
    MyBase.DataBind()
    
    
    ' Make sure that the DataSource is initialized.
    If Me.DataSource Is Nothing Then
      Return      
    End If
    
    ' Setting the CheckSum value.
    If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
      ' Only an empty CheckSum is filled, so the value restored from ViewState survives later
      ' binds. SaveData compares that value against a fresh read of the record.
      If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
        Me.CheckSum = Me.DataSource.GetCheckSumValue().Value
      End If
    End If
        
      ' Setup data for ProjectIDDropDownList
    If Me.DataSource.ProjectIDSpecified Then
          ' There are three cases. A stored value is selected. An unsaved record gets the column
          ' default. A saved record with no value gets no selection.
          Me.PopulateProjectIDDropDownList(Me.DataSource.ProjectID.ToString(), 100)
      ElseIf Not Me.DataSource.IsCreated Then
            Me.PopulateProjectIDDropDownList(CMSPro.Business.BaseUserRolesTable.ProjectID.DefaultValue, 100)
      Else
      Me.PopulateProjectIDDropDownList(Nothing, 100)
        End If
      ' Setup data for RoleIDDropDownList
    If Me.DataSource.RoleIDSpecified Then
          Me.PopulateRoleIDDropDownList(Me.DataSource.RoleID.ToString(), 100)
      ElseIf Not Me.DataSource.IsCreated Then
            Me.PopulateRoleIDDropDownList(CMSPro.Business.BaseUserRolesTable.RoleID.DefaultValue, 100)
      Else
      Me.PopulateRoleIDDropDownList(Nothing, 100)
        End If
    ' A row counts as new until its record exists in the database. Only then is its key kept in
    ' ViewState for later delete and reload.
    Me.IsNewRecord = True
    If Me.DataSource.IsCreated Then
      Me.IsNewRecord = False
      Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
    End If
    
  End Sub

  Public Overridable Sub SaveData()     
    ' Load the data from the database. Note that the concurrency issues are taken care of in this method.
    Me.LoadData()
        
    ' Perform the concurrency check.
    If Not Me.DataSource.GetCheckSumValue() Is Nothing AndAlso Not Me.CheckSum Is Nothing AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue().Value Then 
      
          ' Localization.
          Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))              
    End If
    ' The parent user record must be loadable before anything is parsed or saved. Its UserId0 is
    ' copied onto this row, so the assignment always belongs to the user being edited.
    Dim recController As CMSPro.UI.Controls.EditUsersPage.UsersRecordControl = CType(Page.FindControlRecursively("UsersRecordControl"), CMSPro.UI.Controls.EditUsersPage.UsersRecordControl)
    If (Not recController Is Nothing) AndAlso (recController.DataSource Is Nothing) Then
        recController.LoadData()
    End If
    If (recController Is Nothing) OrElse (recController.DataSource Is Nothing) Then
        Throw New Exception(Page.GetResourceValue("Err:NoParentRecId", "CMSPro"))
    End If
    Me.DataSource.UserId0 = recController.DataSource.UserId0
    
          ' Validate the data before setting up relationships.
          Me.Validate()
          
          Me.GetUIData()
    
    ' The record is saved only when a parsed value differs. The row's own DataChanged and
    ' ResetData flags are still set below, so PreRender reloads it either way.
    If Me.DataSource.IsAnyValueChanged Then
    
        
          ' Save the DataSource.
          Me.DataSource.Save()
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).DataChanged = True
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).ResetData = True
      End If
      
    ' Update local state variables to match data saved.
      Me.DataChanged = True
      Me.ResetData = True
    ' Clearing the checksum lets the next DataBind capture the checksum of the record just saved.
    Me.CheckSum = ""
  End Sub

  Public Overridable Sub GetUIData()
    ' Values come from the posted request rather than the list's SelectedValue, so a posted value
    ' added outside the populated items is still read.
    Me.DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.ProjectID), BaseUserRolesTable.ProjectID)
    Me.DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(Me.RoleID), BaseUserRolesTable.RoleID)
  End Sub
  
  Public Overridable Function CreateWhereClause() As WhereClause

    Dim wc As WhereClause = Nothing
    
    Return wc
    
  End Function
  
  Public Overridable Sub Validate()
    
  End Sub
   
  Public Overridable Sub Delete()      
    ' Make sure that the primary key value is set
   
    If Me.IsNewRecord Then
      Return   
    End If

    ' Delete the record from the database.
    Dim pkValue As KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)

    BaseUserRolesTable.DeleteRecord(pkValue)
    ' Flagging the parent makes the whole table rebind without the deleted row.
    CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).DataChanged = True
    CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).ResetData = True
    
   
  
  End Sub
  
  Protected Overrides Sub LoadViewState(ByVal savedState As Object)
    MyBase.LoadViewState(savedState)

    Dim isNewRecordValue As String = CType(Me.ViewState("IsNewRecord"), String)
    ' Missing or blank entries keep the field defaults, so IsNewRecord stays True.
    If Not isNewRecordValue Is Nothing AndAlso isNewRecordValue.Trim <> "" Then
      Me.IsNewRecord = Boolean.Parse(isNewRecordValue)
    End If
    Dim myCheckSum As String = CType(Me.ViewState("CheckSum"), String)
    If Not myCheckSum Is Nothing AndAlso myCheckSum.Trim <> "" Then
      Me.CheckSum = myCheckSum
    End If
  
  End Sub

  Protected Overrides Function SaveViewState() As Object
    ' These entries must be written before the base call serializes the ViewState bag, or they are
    ' lost on postback.
    Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
    Me.ViewState("CheckSum") = Me.CheckSum
    Return MyBase.SaveViewState
  End Function
  
  ' Create a where clause for the filter ProjectIDDropDownList.
  ' This function is called by the PopulateProjectIDDropDownList method to populate the 
  ' ProjectIDDropDownList.
  Public Overridable Function CreateWhereClause_ProjectIDDropDownList() As WhereClause
    ' By default this will return a blank where clause.
    Dim wc As WhereClause = New WhereClause()
                    
    Return wc
  End Function  
  ' Create a where clause for the filter RoleIDDropDownList.
  ' This function is called by the PopulateRoleIDDropDownList method to populate the 
  ' RoleIDDropDownList.
  Public Overridable Function CreateWhereClause_RoleIDDropDownList() As WhereClause
    ' By default this will return a blank where clause.
    Dim wc As WhereClause = New WhereClause()
                    
    Return wc
  End Function  
  Protected Overridable Sub PopulateProjectIDDropDownList(ByVal selectedValue As String, _
                                                            ByVal maxItems As Integer)
    
    ' Setup the where clause.
    Dim wc As WhereClause = Me.CreateWhereClause_ProjectIDDropDownList()
    
      ' Use the current where clause and add in additional filters.
    Dim whereClause As WhereClause
      
      ' Create the filter where clause.
      whereClause = wc
    
    
    ' Create the OrderBy clause.
          Dim orderBy As OrderBy = New OrderBy(False, True)
          orderBy.Add(BaseProjectsTable.ProjectName, OrderByItem.OrderDir.Asc)
        
    ' Get the columns
    Me.ProjectID.Items.Clear()
    
    ' Iterate through the Projects in the DataSource and add items to the list control.
    Dim itemValue As String
    Dim itemText As String    
    Dim itemListItem As ListItem
    
    ' Only the first maxItems projects, ordered by name, are listed. With 100, a user's 101st
    ' project by name reaches the list only through the fallback below.
    Dim recCtlProjectIDArray As ProjectsRecord() = CMSPro.Business.BaseProjectsTable.GetRecords(whereClause, orderBy, 0, maxItems)
    Dim recProjectID As ProjectsRecord
    For Each recProjectID In recCtlProjectIDArray
      itemValue = Nothing
      itemText = Nothing
            
      ' A record without a ProjectID still produces an item, with Nothing as both text and value.
      If recProjectID.ProjectIDSpecified Then
        itemValue = recProjectID.ProjectID.ToString()
      End If
      If recProjectID.ProjectIDSpecified Then
        itemText = recProjectID.Format(CMSPro.Business.BaseProjectsTable.ProjectName)
      End If
      itemListItem = New ListItem(itemText, itemValue) 
      Me.ProjectID.Items.Add(itemListItem)
    Next

    
          ' The raw value is tried first, then its formatted form. If neither matches an item, a
          ' selected item is inserted at the top. This keeps a saved project visible when it falls
          ' outside the first maxItems rows or the where clause.
          If selectedValue IsNot Nothing AndAlso selectedValue.Trim <> "" AndAlso Not MiscUtils.SetSelectedValue(Me.ProjectID, selectedValue) AndAlso Not MiscUtils.SetSelectedValue(Me.ProjectID, CMSPro.Business.BaseUserRolesTable.ProjectID.Format(selectedValue)) Then
      ' Set the Label for the selected item
      Dim selectedText As String = CMSPro.Business.BaseUserRolesTable.ProjectID.Format(selectedValue)
      Dim selectedListItem As ListItem = New ListItem(selectedText, selectedValue)
      selectedListItem.Selected = True
      Me.ProjectID.Items.Insert(0, selectedListItem)
    End If
          
          ' This is inserted after the fallback item so the placeholder always stays first. Its
          ' value is the literal "--PLEASE_SELECT--", not an empty string.
          Me.ProjectID.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))
          
    
  End Sub
  Protected Overridable Sub PopulateRoleIDDropDownList(ByVal selectedValue As String, _
                                                            ByVal maxItems As Integer)
    
    ' Setup the where clause.
    Dim wc As WhereClause = Me.CreateWhereClause_RoleIDDropDownList()
    
      ' Use the current where clause and add in additional filters.
    Dim whereClause As WhereClause
      
      ' Create the filter where clause.
      whereClause = wc
    
    
    ' Create the OrderBy clause.
          Dim orderBy As OrderBy = New OrderBy(False, True)
          orderBy.Add(BaseRolesTable.Role, OrderByItem.OrderDir.Asc)
        
    ' Get the columns
    Me.RoleID.Items.Clear()
    
    ' Iterate through the Roles in the DataSource and add items to the list control.
    Dim itemValue As String
    Dim itemText As String    
    Dim itemListItem As ListItem
    
    ' Only the first maxItems roles, ordered by role name, are listed.
    Dim recCtlRoleIDArray As RolesRecord() = CMSPro.Business.BaseRolesTable.GetRecords(whereClause, orderBy, 0, maxItems)
    Dim recRoleID As RolesRecord
    For Each recRoleID In recCtlRoleIDArray
      itemValue = Nothing
      itemText = Nothing
            
      If recRoleID.RoleIDSpecified Then
        itemValue = recRoleID.RoleID.ToString()
      End If
      If recRoleID.RoleIDSpecified Then
        itemText = recRoleID.Format(CMSPro.Business.BaseRolesTable.Role)
      End If
      itemListItem = New ListItem(itemText, itemValue) 
      Me.RoleID.Items.Add(itemListItem)
    Next

    
          ' This mirrors the project list: an unmatched value is inserted as a selected item ahead
          ' of the placeholder.
          If selectedValue IsNot Nothing AndAlso selectedValue.Trim <> "" AndAlso Not MiscUtils.SetSelectedValue(Me.RoleID, selectedValue) AndAlso Not MiscUtils.SetSelectedValue(Me.RoleID, CMSPro.Business.BaseUserRolesTable.RoleID.Format(selectedValue)) Then
      ' Set the Label for the selected item
      Dim selectedText As String = CMSPro.Business.BaseUserRolesTable.RoleID.Format(selectedValue)
      Dim selectedListItem As ListItem = New ListItem(selectedText, selectedValue)
      selectedListItem.Selected = True
      Me.RoleID.Items.Insert(0, selectedListItem)
    End If
          
          Me.RoleID.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))
          
    
  End Sub
  
  ' This is an event specified in the Add a record link.
  Public Overridable Sub ProjectIDAddRecordLink_Click(sender As Object, args As ImageClickEventArgs)  
          
    Dim targetcontrolid As String = Nothing
        Dim actionstring As String = "../Projects/AddProjectsPage.aspx"
      
    Dim doRedirect As Boolean = True
    Dim txtValue As String = Nothing
    Dim formatValue As String = Nothing

          Dim appendKeyField As String = Nothing
              
    Try
      
      DbUtils.StartTransaction
    
          ' The row fills record placeholders first, then the page applies its own substitutions.
          actionstring = Me.ModifyRedirectUrl(actionstring, "", False)
                actionstring = Page.ModifyRedirectUrl(actionstring, "", False)
              
        Page.CommitTransaction(sender)
    Catch ex As Exception
      ' Upon error, rollback the transaction
      Page.RollBackTransaction(sender)
      ' On failure the redirect is skipped and the page is marked in error, which also stops
      ' PreRender from reloading.
      doRedirect = False
      Me.Page.ErrorOnPage = True
      
            ' Report the error message to the end user
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)            
            
    Finally
      DbUtils.EndTransaction
    End Try
    
    If doRedirect Then
        ' Control values are stored in the session before leaving so the form can be restored on
        ' return.
        Page.ShouldSaveControlsToSession = True
      Me.Page.Response.Redirect(actionstring)
        
    Else
            If targetcontrolid IsNot Nothing AndAlso Not doRedirect Then
          Page.ShouldSaveControlsToSession = True
          Page.CloseWindow(True)
            End If        
    End If
    
  End Sub
    
  ' Event handler for the row delete button.
  Public Overridable Sub UserRolesRowDeleteButton_Click(sender As Object, args As ImageClickEventArgs)  
    
          Try

      DbUtils.StartTransaction
      
          ' A page refresh is ignored so that repeating the request does not queue the delete
          ' again.
          If Not Me.Page.IsPageRefresh() Then
          
          Dim rowParentControl as UserRolesTableControl = CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl)
      
          If Not IsNothing(rowParentControl) Then
              If Not Me.IsNewRecord Then
                  ' Only saved rows are queued for deletion; the parent table performs the actual
                  ' delete. The cast requires this instance to be a UserRolesTableControlRow.
                  rowParentControl.AddToDeletedRecordIds(CType(Me, UserRolesTableControlRow))
              End If
              
              ' Hiding the row removes it from the rendered table even when it was never saved.
              Me.Visible = False
            End If
          End If

        Me.Page.CommitTransaction(sender)
        
      Catch ex As Exception
        ' Upon error, rollback the transaction
        Page.RollBackTransaction(sender)
        Me.Page.ErrorOnPage = True
        
        ' Report the error message to the end user
        BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        DbUtils.EndTransaction
      End Try

  End Sub

  ' Event Handler for Selected Index Changed event for the filter ProjectID
  Protected Overridable Sub ProjectID_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs)  
    
    ' The following code handles setting the value of the filter control.
        Dim selectedRequestValue As String = BaseClasses.Utils.MiscUtils.GetValueSelectedPageRequest(Me.ProjectID)
        ' A posted value missing from the current items is added back and selected so the choice
        ' survives the postback.
        If selectedRequestValue IsNot Nothing AndAlso selectedRequestValue.Trim <> ""  Then
          ' Note that in some cases, the item may not be in the dropdown list
          If Not MiscUtils.SetSelectedValue(Me.ProjectID, selectedRequestValue) AndAlso Not MiscUtils.SetSelectedValue(Me.ProjectID, CMSPro.Business.BaseUserRolesTable.ProjectID.Format(selectedRequestValue)) Then
            ' Set the Label for the selected item
            Dim selectedText As String = CMSPro.Business.BaseUserRolesTable.ProjectID.Format(selectedRequestValue)
            Dim selectedListItem As ListItem = New ListItem(selectedText, selectedRequestValue)
            selectedListItem.Selected = True
            Me.ProjectID.Items.Insert(0, selectedListItem)
          End If
        End If
  End Sub  
  
  ' Event Handler for Selected Index Changed event for the filter RoleID
  Protected Overridable Sub RoleID_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs)  
    
    ' The following code handles setting the value of the filter control.
        Dim selectedRequestValue As String = BaseClasses.Utils.MiscUtils.GetValueSelectedPageRequest(Me.RoleID)
        ' This mirrors the project handler: a posted role missing from the list is added back and
        ' selected.
        If selectedRequestValue IsNot Nothing AndAlso selectedRequestValue.Trim <> ""  Then
          ' Note that in some cases, the item may not be in the dropdown list
          If Not MiscUtils.SetSelectedValue(Me.RoleID, selectedRequestValue) AndAlso Not MiscUtils.SetSelectedValue(Me.RoleID, CMSPro.Business.BaseUserRolesTable.RoleID.Format(selectedRequestValue)) Then
            ' Set the Label for the selected item
            Dim selectedText As String = CMSPro.Business.BaseUserRolesTable.RoleID.Format(selectedRequestValue)
            Dim selectedListItem As ListItem = New ListItem(selectedText, selectedRequestValue)
            selectedListItem.Selected = True
            Me.RoleID.Items.Insert(0, selectedListItem)
          End If
        End If
  End Sub  
    
  
#End Region
  
#Region "Properties"
    
    ''' <summary>
    ''' Each access searches the child controls by ID. The markup must contain a DropDownList with
    ''' this exact ID.
    ''' </summary>
    Public ReadOnly Property ProjectID() As System.Web.UI.WebControls.DropDownList
        Get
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

    ''' <summary>
    ''' The hosting page must derive from BaseApplicationPage, or this cast fails.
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
