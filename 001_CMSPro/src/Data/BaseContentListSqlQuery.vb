Imports System
Imports System.Data.SqlClient
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Utils
Imports CMSPro.Business


Namespace Data

''' <summary>
''' The generated superclass for the <see cref="ContentListSqlQuery"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="ContentListSqlQuery"></see> class.
''' </remarks>
''' <seealso cref="ContentListSqlQuery"></seealso>

Public Class BaseContentListSqlQuery
    Inherits DynamicSQLServerAdapter


#Region "Section 1 - Class Constructor"
'=========================================================

    ''' <summary>
    ''' Instantiate a new Adapter.
    ''' </summary>
   
	Public Sub New()
        MyBase.New()
    End Sub
    
	''' <summary>
    ''' Instantiate a new Adapter.
    ''' </summary>
    
	Public Sub New(ByVal connectionName As String)
		MyBase.New(connectionName)
	End Sub
    
#End Region

End Class

End Namespace

Namespace UI.Controls.ShowProjectsPage

''' <summary>
''' Represents a single row in the UserRolesTableControl control.
''' </summary>
''' <seealso cref="UserRolesTableControl"></seealso>

Public Class UserRolesTableControlRow
    Inherits BaseUserRolesTableControlRow
End Class


''' <summary>
''' Controls the display of user_roles records in a list.
''' </summary>
''' <remarks>
''' Use this control to display one or more user_roles records in a list.
''' Each row in the list displays the <see cref="UserRolesTableControlRow"></see>
''' web user control.
''' </remarks>
''' <seealso cref="UserRolesTableControlRow"></seealso>

Public Class UserRolesTableControl
    Inherits BaseUserRolesTableControl

End Class

''' <summary>
''' Represents a single row in the ContentSectionsTableControl control.
''' </summary>
''' <seealso cref="ContentSectionsTableControl"></seealso>

Public Class ContentSectionsTableControlRow
    Inherits BaseContentSectionsTableControlRow
End Class


''' <summary>
''' The generated web user control class containing the record view of the projects table.
''' </summary>
''' <remarks>
''' The properties on this control are used to set the data fields in the web page.
''' </remarks>
''' <seealso cref="ProjectsRecordControl"></seealso>

Public Class ProjectsRecordControl
    Inherits BaseProjectsRecordControl 

End Class

''' <summary>
''' The generated base control for an entry in the ContentSectionsTableControl.
''' </summary>
''' <remarks>
''' The properties on this control are used to state the data fields in the web page.
''' This control uses a record to store the current entries of the web user control data fields.
''' When the page is posted back, the control will read the data fields and store them in the record.
''' The <see cref="IsNewRecord"></see> attribute will be set to true when pressing the New button in
''' the calendar or form control.  When pressing the Save button, the record is written back to the database.
''' The <see cref="ContentSectionsTableControlRow"></see> control inherits the behaviors in this class.
''' </remarks>
''' <seealso cref="ContentSectionsTableControlRow"></seealso>
''' <seealso cref="ContentSectionsTableControl"></seealso>

Public class BaseContentSectionsTableControlRow
    Inherits BaseApplicationRecordControl 

   
#Region "Section 1:  Public Fields, Enums and Properties"
' ===========================================================

    ' To give maximum flexibility while designing the derived UserControls, the code used to 
    ' initialize the web user controls has been split into several functions. If you would like
    ' to understand the normal order in which this code is called, refer to the following list:
	'   a) LoadData()
	'   b) DataBind()
	'   c) GetUIData()  (called only if the record is saved manually)
	'   d) Delete()     (called only if the record is deleted manually)


    Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Register the event handlers.
        AddHandler Me.ContentOwner.Click, AddressOf ContentOwner_Click
    End Sub

    Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub


    Public Overridable Sub LoadData()
        ' Load a record and store it in the DataSource.

        If (Not Me.RecordUniqueId Is Nothing) AndAlso (Me.RecordUniqueId.Trim <> "") Then
            ' A non-blank key loads the existing row. Otherwise a new, unsaved record is created
            ' below.
            Me.DataSource = BaseContentSectionsTable.GetRecord(Me.RecordUniqueId, True)
            Return
        End If

        ' Since primary key was not specified, create a new record.  
        Me.DataSource = New ContentSectionsRecord()

    End Sub
    
    
    Public Overrides Sub DataBind()     
        ' The DataBind method binds the user interface controls to the values from 
        '  the database record.  To do this, it calls the DataBind for each of the 
        '  user interface controls.  
        ' It also saves the CheckSum value in ViewState.  
        
        MyBase.DataBind()

        ' Make sure that the DataSource is initialized.
        If Me.DataSource Is Nothing Then
            Return
        End If

		' Setup the CheckSum.
        If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
            ' The checksum is only set when empty, so rebinding after a reload keeps the value
            ' from the first load. That is the value SaveData compares against.
            If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
                Me.CheckSum = Me.DataSource.GetCheckSumValue().Value
            End If
        End If

        ' For each field, check to see if a value is specified.  If a value is specified,
        ' then format the value for display.  If no value is specified, use the default value (formatted).

      
        ' Setup the ContentOwner      
        If (Me.DataSource.ContentOwnerSpecified) Then
            Dim formattedValue As String = Me.DataSource.Format(BaseContentSectionsTable.ContentOwner)
        
            Me.ContentOwner.Text = formattedValue
            
        Else
                    
            ' An unspecified owner shows the column's formatted default value.
            Me.ContentOwner.Text =BaseContentSectionsTable.ContentOwner.Format(BaseContentSectionsTable.ContentOwner.DefaultValue)
                    
        End If        

        ' Setup the SectionName      
        If (Me.DataSource.SectionNameSpecified) Then
            Dim formattedValue As String = Me.DataSource.Format(BaseContentSectionsTable.SectionName)
        
                formattedValue = System.Web.HttpUtility.HtmlEncode(formattedValue)
                If Not formattedValue Is Nothing Then
                        Dim origLen, maxLen As Integer
                        maxLen = 100
                        origLen = Len(formattedValue)
                      
                        ' Limit the number of characters updated in the HTML page.
                        If origLen > maxLen Then
                            origLen = maxLen
                        End If
                        Dim valueIsCut As Boolean = Len(formattedValue) > maxLen
                        
                        ' Names of 100 or more characters become a link that shows the full value
                        ' in a rollover popup. The length is measured after HTML encoding, so "&"
                        ' counts as five characters. Example: a 120-character name shows its first
                        ' 100 characters followed by "...".
                        If Len(formattedValue) >= maxLen Then
                            formattedValue = "<a " & 
                                        "OnClick = 'gPersist=true;' " &
                                        "OnMouseOut='detailRolloverPopupClose();'" & 
                                        "OnMouseOver='SaveMousePosition(event); delayRolloverPopup(""PageMethods.GetRecordFieldValue(\""CMSPro.Business.ContentSectionsTable, App_Code\"",\""" & _
                  Me.DataSource.GetID.ToString().Replace("\", "\\\\") & "\"", \""SectionName\"", \""Section Name\"", false, 200, 300, true, PopupDisplayWindowCallBackWith20);"", 500);'>" & _
                                        BaseClasses.Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, origLen))
                            If valueIsCut Then
                                formattedValue = formattedValue + "...</a>"
                            Else
                                formattedValue = formattedValue + "</a>"
                            End If
                        ElseIf origLen = maxLen Then
                            formattedValue = BaseClasses.Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, origLen))
                            formattedValue = formattedValue & "..."
                        End If
                End If
                    
            Me.SectionName.Text = formattedValue
            
        Else
                    
            Me.SectionName.Text =BaseContentSectionsTable.SectionName.Format(BaseContentSectionsTable.SectionName.DefaultValue)
                    
        End If        
        
        If Me.SectionName.Text Is Nothing OrElse (Me.SectionName.Text.Trim() = "") Then
           
           ' A non-breaking space keeps an empty cell rendered in the table.
           Me.SectionName.Text = "&nbsp;"
                
        End If
	
        ' Setup the IsNewRecord variable so we know whether LoadData() results in an
        ' insert or update.        
        Me.IsNewRecord = True        
        ' Only a record that already exists in the database clears IsNewRecord. A record created
        ' in LoadData stays new.
        If DirectCast(Me.DataSource,BaseClasses.Data.BaseRecord).IsCreated Then
            Me.IsNewRecord = False
            
            ' The key is kept as XML in ViewState so Delete and later LoadData calls can find the
            ' same row on postback.
            Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString() 
                    
        End If        
    End Sub
    
    Public Overridable Sub SaveData()
        ' Set the data values on the record and save it to the DataSource.
        
        ' You can write custom business rules in this method.  See the SetCustomFieldValidationRules
        ' method to set data validation.
        
        ' Reload the Data Source
        Me.LoadData()

        ' Check if the record is in a valid state to save.  If CheckSum doesn't match,
        ' some other user has modified this row and the changes should be reapplied.
        If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
            ' A missing CheckSum skips the concurrency check. A mismatch stops the save before any
            ' field or ProjectID is touched.
            If Not Me.CheckSum Is Nothing AndAlso Not (Me.CheckSum = Me.DataSource.GetCheckSumValue().Value ) Then
                Throw new Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
            End If
        End If
        
        
        ' Copy the Primary Key to the Datasource if it was specified in MasterTableInfos.
        Dim currentParentControl As ProjectsRecordControl =
            DirectCast(Me.Page.FindControlRecursively("ProjectsRecordControl"), ProjectsRecordControl)
        
        ' Make sure that the DataSource is initialized
        If Not currentParentControl Is Nothing _
             AndAlso currentParentControl.DataSource Is Nothing Then
                 ' The parent may not have loaded its data yet in this request.
                 currentParentControl.LoadData()
        End If
        
        ' Check if we were able to load the dependent record successfully. Otherwise,
        ' throw an exception.
        If currentParentControl Is Nothing OrElse currentParentControl.DataSource Is Nothing Then
            ' A row cannot be saved without a parent project to take its ProjectID from.
            Throw New Exception(Page.GetResourceValue("Err:NoParentRecId", "CMSPro"))
        End If

        ' The owning project always comes from the parent record control and overwrites any
        ' ProjectID already on the row.
        Me.DataSource.ProjectID = currentParentControl.DataSource.ProjectID


        ' Call the Set methods to initialize all modified fields to values on the webform.
        ' If you dont want a field to be modified, you must remove the call to the Set
        ' method in GetUIData.
		    
        Me.Validate()
        
        ' GetUIData copies nothing as shown, so here the ProjectID set above is the only change
        ' that can make IsAnyValueChanged true.
        Me.GetUIData()
        
        If DirectCast(Me.DataSource,BaseClasses.Data.BaseRecord).IsAnyValueChanged Then
            ' Save only if one of the values is modified.           
            DirectCast(Me.DataSource, BaseClasses.Data.BaseRecord).Save()
        
            ' After record is saved successfully, update parent's DataChanged property so
            ' that the parent table control will be refreshed when its LoadData method is called.
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), ContentSectionsTableControl).DataChanged = True
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), ContentSectionsTableControl).ResetData = True
        End If

        ' Set DataChanged to true so that the current record's data will be reloaded.
        ' from the database when the DataBind method is called.
        Me.DataChanged = True

        ' Set ResetData to true to force the DataSource reload from the 
        ' custom LoadData method.
        Me.ResetData = True
        
        ' Declaring that the record is ready to be reloaded.
        Me.CheckSum = ""

    End Sub
    
    Public Overridable Sub GetUIData()
        ' Retrieves the data entered on the webform and copies it to the DataSource.
                                            
            Return
                        
    End Sub
    
    Public Overridable Function CreateWhereClause() As WhereClause
        
        Dim wc As WhereClause
		wc = Nothing
		
        Return wc
        
    End Function
    
    Public Overridable Sub Validate()
        ' refer to the SetCustomFieldValidationRules for controls being validated.
                
    End Sub

             
    
    Public Overridable Sub Delete()         
        
		' A new row has no stored record and no RecordUniqueId, so there is nothing to delete.
		If Me.IsNewRecord() Then
            Return
        End If
        
        ' Parses the XML key written by DataBind.
        Dim pkValue As KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)
        
        ' Delete the Data Source.  Note that related records (via foreign keys) are
        ' potentially deleted also.  For more information on the delete operation on related tables –
        ' http://yoursite/help/BaseClasses_Help.aspx?file=managing_data_relations.html        
        
        BaseContentSectionsTable.DeleteRecord(pkValue)
                
		' Flags the parent table so it reloads without the deleted row at PreRender.
		CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), ContentSectionsTableControl).DataChanged = True
        CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), ContentSectionsTableControl).ResetData = True
        
    End Sub

    Private Sub Control_PreRender(ByVal sender as Object, ByVal e as System.EventArgs) Handles Me.PreRender
        ' PreRender is the last event handler which will set the data of the controls 
        ' just before the page is being rendered.
                        
        Try 
            DbUtils.StartTransaction
            ' When an action has already set ErrorOnPage, the reload is skipped so it does not
            ' replace the state left by the failed action.
            If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                ' Since the data has changed, the LoadData will be called to reload the data.
                Me.LoadData
                Me.DataBind
            End If
        Catch ex As Exception
            ' Load or bind errors are shown as a script alert and do not propagate from PreRender.
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
        Finally
            DbUtils.EndTransaction
        End Try
            
    End Sub
    
    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState)

        ' The local variable hides the property, so Me. is needed to set it. A missing or blank
        ' value leaves the default of True.
        Dim IsNewRecord As String = CType(ViewState("IsNewRecord"), String)
        If Not IsNewRecord Is Nothing AndAlso IsNewRecord.Trim <> "" Then
            Me.IsNewRecord = Boolean.Parse(IsNewRecord)
        End If
        Dim checkSumValue As String = CType(ViewState("CheckSum"), String)
        ' A blank stored checksum is ignored and the current value is kept.
        If Not checkSumValue Is Nothing AndAlso checkSumValue.Trim <> "" Then
            Me.CheckSum = checkSumValue
        End If
        
    End Sub

    Protected Overrides Function SaveViewState() As Object
              
        ' Both values are written before MyBase.SaveViewState so they are included in the saved
        ' state.
        ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
        ViewState("CheckSum") = Me.CheckSum
        Return MyBase.SaveViewState()

    End Function

		
    Public Overridable Property IsNewRecord() As Boolean
        Get
            Return Me._IsNewRecord
        End Get
        Set(ByVal value As Boolean)
            Me._IsNewRecord = value
        End Set
    End Property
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
    
    Public Property  RecordUniqueId As String
        Get
            ' Kept in ViewState so the key survives postbacks. DataSource is a plain field and is
            ' Nothing on each request until LoadData runs.
            Return CType(Me.ViewState("BaseContentSectionsTableControlRow_Rec"), String)
        End Get
        Set(ByVal value As String)
            Me.ViewState("BaseContentSectionsTableControlRow_Rec") = value
        End Set
    End Property
    
	
	Public Property DataSource() As ContentSectionsRecord
        Get
            Return Me._DataSource 
        End Get
        Set(ByVal value As ContentSectionsRecord)
            Me._DataSource = value
        End Set
    End Property
	Private _DataSource As ContentSectionsRecord 

    Public Overridable Property CheckSum() As String
        Get
            Return Me._checkSum
        End Get
        Set(ByVal value As String)
            Me._checkSum = value
        End Set
    End Property
    Private _checkSum As String
#End Region

#Region "Section 2:  Get Data Methods and Properties"
' ===========================================================


    Public Property TotalPages() As Integer
        Get 
            Return Me._TotalPages
        End Get 
        Set(ByVal value As Integer)
            Me._TotalPages = value
        End Set
    End Property
    Private _TotalPages As Integer
    
    
    Public Property PageIndex() As Integer
        Get 
            Return Me._PageIndex
        End Get 
        Set(ByVal value As Integer)
            Me._PageIndex = value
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

#Region "Section 3:  Public Controls"
'============================================================

    
    Public ReadOnly Property ContentOwner() As System.Web.UI.WebControls.LinkButton        
        Get
            ' The row template must contain a LinkButton with this ID, because Control_Init
            ' attaches the click handler through this property.
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwner"), System.Web.UI.WebControls.LinkButton)
        End Get
    End Property
          
      
    Public ReadOnly Property SectionName() As System.Web.UI.WebControls.Literal        
        Get
            Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "SectionName"), System.Web.UI.WebControls.Literal)
        End Get
    End Property
          
      
#End Region  
    
#Region "Section 4: Links"
'===========================================================

    Public Overrides Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
        ' Substitutes all tokens in the argument passed with actual data values. 
        ' Called by all *_Click methods to replace tokens in the Redirect URL with
        ' values from the current record.
        ' Calls the base class's method.
                          
        Dim rec As ContentSectionsRecord = Nothing
        try
            ' A failure to get the record is ignored here. Only URLs containing "{" tokens need
            ' the record, and for those the check below throws.
            rec = Me.GetRecord()
        catch ex As Exception
        end try
        If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
        End If      
        Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
    End Function
          
    
    Public Function GetRecord() As ContentSectionsRecord 
        ' Returns the data record associated with this row.
        
        If Not (Me.DataSource Is Nothing) Then
            Return Me.DataSource
        End If
        
        ' With no DataSource but a stored key, the row is fetched again on each call. With
        ' neither, an exception is thrown.
        If Not (Me.RecordUniqueId Is Nothing) Then
            Return BaseContentSectionsTable.GetRecord(Me.RecordUniqueId, True)
        End If

        ' Localization.
        Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro")) 
    End Function    
#End Region
    
#Region "Section 5: CustomEvents"
'============================================================
    
    Public Overridable Sub ContentOwner_Click(ByVal sender As Object, ByVal args As EventArgs)
        ' This event handler sets up the redirect to another Web Form.
        
        Dim url As String = "../users/ShowUsersPage.aspx?Users={ContentSectionsTableControlRow:FK:FK_ContentSections_users}"
        
        Dim successfulAction As Boolean = True
        Dim errMsg As String = Nothing
                
        Dim targetKey As String = Nothing
        Dim currentUrl As String = Nothing
        Dim arg As String = Nothing
        
        Try
            ' The transaction covers token substitution, which may read the record from the
            ' database.
            DbUtils.StartTransaction 
        			
			' Call ModifyRedirectUrl to substitute the tokens with actual values.
			Url = ModifyRedirectUrl(Url, "",False)
			
			' Call Page's ModifyRedirectUrl which substitutes tokens in the URL with 
			' values from the current page's controls.
			Url = Me.Page.ModifyRedirectUrl(Url, "",False)
            
            Me.Page.CommitTransaction(sender)

        Catch ex As Exception
        
            ' An error has occured
            Me.Page.RollBackTransaction(sender)
            successfulAction = False
            Me.Page.ErrorOnPage = True

            ' ErrorOnPage is set above, so PreRender skips its reload after this alert.
            Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            
        Finally
            DbUtils.EndTransaction
        End Try
        If successfulAction Then
            ' Navigate to another WebForm.        
            Me.Page.ShouldSaveControlsToSession = True
            ' The redirect is outside the Try, so the ThreadAbortException that Response.Redirect
            ' raises is not treated as a failed action and does not roll back.
            Me.Page.Response.Redirect(url)
            
        ElseIf Not errMsg Is Nothing AndAlso Not successfulAction Then
            ' An error has occured
                    
            Me.Page.ShouldSaveControlsToSession = True
            Me.Page.CloseWindow(True)
        End If
        
    End Sub
     
    
#End Region

    Public ReadOnly Property Page() As BaseApplicationPage
        Get
            ' Fails with a cast error if the hosting page does not derive from
            ' BaseApplicationPage.
            Return CType(MyBase.Page, BaseApplicationPage)
        End Get
    End Property
End Class

End Namespace
