#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Drawing
Imports System.Diagnostics
Imports System.Web
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Utils
Imports CMSPro.Business
Imports CMSPro.UI
Imports CMSPro.UI.Controls.ShowProjectsPage

#End Region

  
Namespace UI.Controls.ShowProjectsPage

#Region "Section 1: Do not modify this section."

  Public Class BaseUserRolesTableControlRow
    Inherits CMSPro.UI.BaseApplicationRecordControl
  			
    Protected Overridable Sub Control_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
      ' To customize, override this method in UserRolesTableControlRow.
      ' Add event handlers for button clicks
      AddHandler Me.UserId1.Click, AddressOf UserId1_Click
    End Sub	
			
    Protected Overridable Sub Control_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ' The Load event is redefined in UserRolesTableControlRow if it has content 
      ' Otherwise, it is inherited from this base class.  Add your own Load event handler in UserRolesTableControlRow.
    End Sub
                      
    Public Overridable Sub LoadData()
      ' To customize, override this method in UserRolesTableControlRow.
      If Not Me.RecordUniqueId Is Nothing AndAlso  Me.RecordUniqueId.Trim <> "" Then
        Me.DataSource = BaseUserRolesTable.GetRecord(Me.RecordUniqueId, True)
      Else
        Me.DataSource = new UserRolesRecord()
      End If
    End Sub

    Public Overrides Sub DataBind()
      ' The DataBind method binds the user interface controls to  
      ' values from the database record.  The did this by calling the 
      ' DataBind method of the BaseApplicationRecordControl (the base class), 
      ' which loops through all of the column controls on the panel and sets 
      ' the values of each control 
      MyBase.DataBind()
			
      ' The base class binds the column controls first. Without a record there is nothing more to
      ' format.
      If Me.DataSource Is Nothing Then Return

      ' For each field, check to see if a value is specified.  If a value is specified,
      ' then format the value for display.  If no value is specified, then, if NullDisplay
      ' is specified for the field in the template, put it in.  Otherwise, format's value for
      ' display automatically takes care of this, so you don't have to do anything.

      ' For checksum

      If DataSource.GetCheckSumValue() Is Nothing Then
      Else 
        ' The checksum is only taken when none is held yet, so the value from the first load
        ' survives postbacks. SaveData compares that held value against a freshly loaded record to
        ' detect edits made by another user.
        If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
          Me.CheckSum = DataSource.GetCheckSumValue().Value
        End If
      End If

      ' RoleID
      If Me.DataSource.RoleIDSpecified Then
        Dim formattedValue As String = Me.DataSource.Format(BaseUserRolesTable.RoleID)
        formattedValue = System.Web.HttpUtility.HtmlEncode(formattedValue)
        If Not formattedValue Is Nothing Then 
            Dim displayedLen As Integer = Len(formattedValue) 
            If displayedLen > 100 Then 
               displayedLen = 100 
            End If 
            ' Only a value longer than 100 characters reaches this branch and gets "..." appended.
            ' A 150-character value is cut to its first 100 characters, passed through
            ' EncodeStringForHtmlDisplay, and then shown with "..." added.
            If Len(formattedValue) > 100 Then
                formattedValue = BaseClasses.Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, displayedLen))
                formattedValue = formattedValue & "..."
            End If
        End If
        Me.RoleID.Text = formattedValue
      Else
        Me.RoleID.Text = BaseUserRolesTable.RoleID.Format(BaseUserRolesTable.RoleID.DefaultValue)
      End If
      ' Begin Display Format 
      If Me.RoleID.Text Is Nothing OrElse Me.RoleID.Text.Trim = "" Then
        ' A Literal emits its text as is, so an empty value is replaced with a non-breaking space.
        Me.RoleID.Text = "&nbsp;"
      End If
      ' End Display Format 

      ' UserId0
      If Me.DataSource.UserId0Specified Then
        Dim formattedValue As String = Me.DataSource.Format(BaseUserRolesTable.UserId0)
        Me.UserId1.Text = formattedValue
      Else
        Me.UserId1.Text = BaseUserRolesTable.UserId0.Format(BaseUserRolesTable.UserId0.DefaultValue)
      End If


      ' The row counts as new until its record exists in the database. The key is then kept as
      ' XML, which LoadData and Delete parse back.
      Me.IsNewRecord = True
      If Me.DataSource.IsCreated Then
        Me.IsNewRecord = False
        Me.RecordUniqueId = DataSource.GetID.ToXmlString
      End If
    End Sub
		
    Public Overridable Sub SaveData()
      ' The SaveData method is called by the PageSaveChanges method to save the
      ' data in this record to the database.  PageSaveChanges, which is defined 
      ' in the BasePage class in BasePage.vb, calls SaveData for 
      ' each control.  So, if you want to modify the default behavior,
      ' override this method in the subclass.
      
      LoadData()
      ' If the record has already been modified by another user since the last time 
      ' it was loaded, throw an error.
      If Not Me.DataSource.GetCheckSumValue() Is Nothing _
           AndAlso Not Me.CheckSum Is Nothing AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue().Value Then
        Throw New System.Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
      End If


      ' Check if the page contains expandable row controls that need to be saved
      Dim theProjectsRecordControlControl As ProjectsRecordControl = CType(Me.Page.FindControlRecursively("ProjectsRecordControl"), ProjectsRecordControl)
      ' The parent project panel is loaded on demand. If it is absent or still has no record, the
      ' save stops with Err:NoParentRecId, so a row is never saved without a ProjectID.
      If Not theProjectsRecordControlControl Is Nothing AndAlso theProjectsRecordControlControl.DataSource Is Nothing Then
        theProjectsRecordControlControl.LoadData()
      End If

      If theProjectsRecordControlControl Is Nothing OrElse theProjectsRecordControlControl.DataSource Is Nothing Then 
        Throw New System.Exception(Page.GetResourceValue("Err:NoParentRecId", "CMSPro"))
      End If
      ' The row always takes the parent project's ProjectID, whatever value it loaded with.
      Me.DataSource.ProjectID = theProjectsRecordControlControl.DataSource.ProjectID

      ' Validation runs before the entered values are copied into the record.
      Me.Validate()
         
      Me.GetUIData()			
			
      ' Save only runs when some value differs, but the reload flags below are set either way.
      If Me.DataSource.IsAnyValueChanged Then
        Me.DataSource.Save()
        ' Ensure that the related table control is refreshed to show data from the database.
        CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).DataChanged = True
        CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).ResetData = True
      End If
      ' These flags make PreRender reload and rebind the row. Clearing CheckSum afterwards lets
      ' that DataBind take the new checksum instead of keeping the old one.
      Me.DataChanged = True
      Me.ResetData = True

      ' Set view state for the CheckSum
      Me.CheckSum = ""
    End Sub

    Public Overridable Sub GetUIData()
      ' The GetUIData method retrieves the data entered in the user interface controls and sets
      ' fields in the datasource record.  GetUIData in turn calls GetUIData for each column
      ' control on the row.  You don't need to do anything here unless you want to customize the behavior.
    End Sub

    Public Overridable Function CreateWhereClause() As WhereClause
      ' The CreateWhereClause method is not used with the single-record panel.  It is used
      ' with the table panel, where it is used to filter records according to the 
      ' filter column controls in the table header.
      ' If you want to override the default filtering provided by this control, modify the
      ' CreateWhereClause method in UserRolesTableControlRow.
      Dim wc As WhereClause =Nothing

			
      Return wc
    End Function
		
    Public Overridable Sub Validate()
      ' Validate the data on the page.  Throws an exception if the validation
      ' fails.  This happens only in unusual cases, such as when the client has
      ' JavaScript disabled, or if the ID on the HTML form has been compromised.
      
    End Sub

    Public Overridable Sub Delete()
      ' Delete method removes this record from the database.  The actual work is performed
      ' by the BaseClasses.RecordControl class, which is the base class of this custom class.
      If Me.IsNewRecord Then
        ' Do not process the database if the record hasn't been saved yet, because there is
        ' nothing in the database to delete.
        Return
      End If

      ' Note: The record is deleted from the database immediately when this Delete method is
      ' called.  Therefore, this method will not work if this subclass is enclosed in a 
      ' Panel control that is controlled by a check box, because the DataSource object is 
      ' discarded as soon as the page is posted back to the server.

      Dim pkValue As BaseClasses.Data.KeyValue = BaseClasses.Data.KeyValue.XmlToKey(Me.RecordUniqueId)
      BaseUserRolesTable.DeleteRecord(pkValue)
      ' Ensure that the related table control is refreshed to show data from the database.
      CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).DataChanged = True
      CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).ResetData = True

    End Sub

    Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
      ' Data is loaded from in the database during the PreRender event, to allow other 
      ' changes to the data during the Page's Load event.
      Try
        DbUtils.StartTransaction
        ' Data is reloaded only when the page has no error. After an error, the values the user
        ' typed stay on screen instead of being overwritten from the database.
        If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
          ' Reload the data from the database unless there was an error on the page.
          ' On error, the data entered on the page by the user is redisplayed.
          Me.LoadData()
          Me.DataBind()
          
        End If
      Catch ex As Exception
        ' Load or bind failures are shown as a browser alert instead of stopping the page.
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        DbUtils.EndTransaction
      End Try
    End Sub
        
    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
      MyBase.LoadViewState(savedState)
      
      ' IsNewRecord is kept in view state as text. A missing or blank value leaves the default of
      ' True.
      Dim isNewRecordText As String = CType(ViewState("IsNewRecord"), String) 
      If Not isNewRecordText Is Nothing AndAlso isNewRecordText.Trim <> "" Then
        Me.IsNewRecord = Boolean.Parse(isNewRecordText)
      End If                  
      Dim myCheckSum As String = CType(ViewState("CheckSum"), String) 
      ' A blank stored checksum is ignored so it cannot replace one already held.
      if Not myCheckSum Is Nothing AndAlso myCheckSum.Trim <> "" Then
        Me.CheckSum = myCheckSum
      End If                  
    End Sub
 
    Protected Overrides Function SaveViewState() As Object
      ' Both values are written before the base call so they are included in the saved state.
      ViewState("IsNewRecord") = Me.IsNewRecord.ToString
      ViewState("CheckSum") = Me.CheckSum
      return MyBase.SaveViewState()       
    End Function
' Generate the event handling functions for button and link clicks
		
    Public Overridable Sub UserId1_Click(ByVal sender As Object, ByVal args As EventArgs) 
        
      ' Send the redirect.
      Dim url As String = "../users/ShowUsersPage.aspx?Users={UserRolesTableControlRow:FK:FK_UserRoles_users}"
      Dim shouldRedirect As Boolean = True
      Dim destPage As String = Nothing
      Dim arg As String = Nothing
      Dim propertyName As String = Nothing
      Dim whereClause As string = Nothing 
      
      Try
        BaseClasses.Utils.DbUtils.StartTransaction
        
        ' The row fills its own placeholders first, then the page fills the ones left.
        url = Me.ModifyRedirectUrl(url, "", False)
        url = Me.Page.ModifyRedirectUrl(url, "", False)
        Me.Page.CommitTransaction(sender)
        
      Catch ex As Exception
        Me.Page.RollBackTransaction(sender)
        ' On failure there is no redirect. ErrorOnPage also stops PreRender from reloading over
        ' the user's input.
        shouldRedirect = False 
        Me.Page.ErrorOnPage = True
        
        Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
      Finally
        DbUtils.EndTransaction
      End Try
      If shouldRedirect Then
        ' Control values are kept in session so they can be restored when the user comes back.
        Me.Page.ShouldSaveControlsToSession = True
        Me.Page.Response.Redirect(url)
      ElseIf Not destPage Is Nothing AndAlso Not shouldRedirect Then
        Me.Page.ShouldSaveControlsToSession = True
        Me.Page.CloseWindow(True)
      End If
        
    End Sub

    
    ''' <summary>
    ''' A row counts as new until DataBind or view state says otherwise.
    ''' </summary>
    Private _IsNewRecord As Boolean = True
    Public Overridable Property IsNewRecord() As Boolean
      Get
        Return Me._IsNewRecord
      End Get
      Set (ByVal value As Boolean)
        Me._IsNewRecord = value
      End Set
    End Property
    
    Private _DataChanged As Boolean = False
    Public Overridable Property DataChanged() As Boolean
      Get
        Return Me._DataChanged
      End Get
      Set (ByVal value As Boolean)
        Me._DataChanged = value
      End Set
    End Property
    
    Private _ResetData As Boolean = False
    Public Overridable Property ResetData() As Boolean
      Get
        Return Me._ResetData
      End Get
      Set (ByVal value As Boolean)
        Me._ResetData = value
      End Set
    End Property
    
    Public Property RecordUniqueId() As String
      Get
        ' The record id lives in view state, so it survives postbacks.
        Return CType(Me.ViewState("BaseUserRolesTableControlRow_Rec"), String)
      End Get
      Set(ByVal value As String)
        Me.ViewState("BaseUserRolesTableControlRow_Rec") = value			
      End Set
    End Property
			
    Private _DataSource As UserRolesRecord
    Public Property DataSource() As UserRolesRecord
      Get
        Return Me._DataSource
      End Get
      Set(ByVal value As UserRolesRecord)
        Me._DataSource = value
      End Set
    End Property
		
    Private _checkSum As String
    Public Overridable Property CheckSum() As String
      Get
        Return Me._checkSum
      End Get
      Set(ByVal Value As String)
        Me._checkSum = Value
      End Set
    End Property
			
    Private _TotalPages As Integer
    Public Property TotalPages() As Integer
      Get
        Return Me._TotalPages
      End Get
      Set (ByVal value As Integer)
        Me._TotalPages = Value
      End Set
    End Property
    
    Private _PageIndex As Integer
    Public Property PageIndex() As Integer
      Get
        Return Me._PageIndex
      End Get
      Set(ByVal Value As Integer)
        Me._PageIndex = Value
      End Set
    End Property
                    

    Private _DisplayLastPage As Boolean
    Public Property DisplayLastPage() As Boolean
      Get
        Return Me._DisplayLastPage
      End Get
      Set(ByVal value As Boolean)
        Me._DisplayLastPage = Value
      End Set
    End Property
    
    ' Controls

    Public ReadOnly Property RoleID() As System.Web.UI.WebControls.Literal
      Get
        ' The control is found by ID on every access, and the result is Nothing if no control has
        ' that ID.
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "RoleID"),System.Web.UI.WebControls.Literal)
      End Get
    End Property
    
    Public ReadOnly Property UserId1() As System.Web.UI.WebControls.LinkButton
      Get
        Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserId1"),System.Web.UI.WebControls.LinkButton)
      End Get
    End Property
    
                                            
    
    Public Overrides Function ModifyRedirectUrl(url As String, arg As String, ByVal bEncrypt As Boolean) As String
      Dim rec As UserRolesRecord = Nothing
      Try
        rec = Me.GetRecord()
      Catch
      End Try
      ' A URL with "{" placeholders needs a record to fill them. Errors from GetRecord are
      ' swallowed, so a URL without placeholders can still pass through with no record.
      If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
        ' Localization.
        Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
      End If
      Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
    End Function
		
    Public Function GetRecord() As UserRolesRecord
      ' Localization.
      ' Overloaded method.  Returns currently loaded record as a UserRolesRecord.  
      If Not Me.DataSource Is Nothing Then
        Return Me.DataSource 
      End If 

      If Not Me.RecordUniqueId Is Nothing Then
        Return BaseUserRolesTable.GetRecord(Me.RecordUniqueId, True)
      End If
      Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
		  
    End Function
		
    Public ReadOnly Property Page() As CMSPro.UI.BaseApplicationPage
      Get
        Return CType(MyBase.Page, CMSPro.UI.BaseApplicationPage)
      End Get
    End Property
	
  End Class

#End Region
	
	
  
End Namespace
