#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports CMSPro.Business
Imports CMSPro.UI


#End Region

  
Namespace UI.Controls.ShowUserRolesTablePage

#Region "Section 1: Do not modify this section."

''' <summary>
''' Base row of the UserRolesTableControl. Between requests it keeps only the record key,
''' IsNewRecord and the checksum; the record itself is reloaded as needed.
''' </summary>
Public Class BaseUserRolesTableControlRow
        Inherits CMSPro.UI.BaseApplicationRecordControl
        'This class is the base class for any records that may be displayed by 
        'the UserRolesTableControl control on the ShowUserRolesTablePage.  
        'Any custom behavior for this record
        'should be placed in UserRolesTableControlRow.vb.


#Region "Member Variables"

        ' This variable indicates whether a set of data values has been 
        ' applied for this record.  It is used on the Master/Detail/SubDetail form
        ' pages and on the main page that contains a Record Table control.
        Private _IsNewRecord As Boolean = True

        ' This variable indicates whether the data has been modified by
        ' an "Apply" button on the page.  It ensures that the detailed record is
        ' re-drawn properly.
        Private _DataChanged As Boolean = False

        ' Similar to _DataChanged variable above, used to force reset
        Private _ResetData As Boolean = False

        Private _DataSource As UserRolesRecord

        ''' <summary>
        ''' Checksum of the record as first shown, round-tripped through view state and compared in
        ''' SaveData to detect changes by other users.
        ''' </summary>
        Private _checkSum As String

#End Region

        ''' <summary>
        ''' Handlers are attached at Init so they exist before postback events are raised.
        ''' </summary>
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

            AddHandler Me.UserRolesRowViewButton.Click, AddressOf UserRolesRowViewButton_Click
          
            AddHandler Me.UserRolesRowEditButton.Click, AddressOf UserRolesRowEditButton_Click
          
            AddHandler Me.UserRolesRowCopyButton.Click, AddressOf UserRolesRowCopyButton_Click
          
            AddHandler Me.UserRolesRowDeleteButton.Click, AddressOf UserRolesRowDeleteButton_Click
          

          
            AddHandler Me.UserId1.Click, AddressOf UserId1_Click
          
            AddHandler Me.ProjectID.Click, AddressOf ProjectID_Click
          

        End Sub

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

            ' Show confirmation message on Click
            Me.UserRolesRowDeleteButton.Attributes.Add("onClick", "return (confirm('" & (CType(Me.Page, BaseApplicationPage)).GetResourceValue("DeleteRecordConfirm", "CMSPro") & "'));")
         
        End Sub

        ''' <summary>
        ''' A missing or blank RecordUniqueId yields a new unsaved record. DataBind then leaves
        ''' IsNewRecord True, which makes Delete do nothing.
        ''' </summary>
        Public Overridable Sub LoadData()
            'This function loads data from the database into the database class variables 

            ' See whether a record was set up for this row (As in a Master/Detail
            ' page with a header and a DetailsTableControl on the page).
            If Not Me.RecordUniqueId Is Nothing _
                AndAlso Me.RecordUniqueId.Trim <> "" Then

                ' Setup the DataSource
                Me.DataSource = UserRolesTable.GetRecord(Me.RecordUniqueId, True)
        
            Else
                ' Set up an empty record (and automatically created primary key)
                ' because we can not find the RecordUniqueId on the URL.
                Me.DataSource = New UserRolesRecord()
            End If
        End Sub

        ''' <summary>
        ''' With no DataSource the method returns after the base bind, leaving every control as it
        ''' was.
        ''' </summary>
        Public Overrides Sub DataBind()
            'The DataBind method binds the user interface controls to the values from the
            'database record.  This function calls the Set methods for each column on the
            ' panel.  These methods can be overriden by the user in UserRolesTableControlRow.aspx.vb

            MyBase.DataBind()

            ' Make sure that the DataSource is initialized.
            If Me.DataSource Is Nothing Then
                Return
            End If

            ' Setup the CheckSumValue.
            If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
                ' The checksum is captured only while empty, so later rebinds keep the value from
                ' when the row was first shown. SaveData compares against that value to detect
                ' changes made by someone else in between.
                If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
                    Me.CheckSum = Me.DataSource.GetCheckSumValue().Value
                End If
            End If

            ' UserId0
            ' Setup the data on the UIControl. 
            If Me.DataSource.UserId0Specified Then
                Dim displayValue As String = Me.DataSource.Format(UserRolesTable.UserId0)

                Me.UserId1.Text = displayValue
        
            Else
                Me.UserId1.Text = UserRolesTable.UserId0.Format(UserRolesTable.UserId0.DefaultValue)

            End If

            ' RoleID
            ' Setup the data on the UIControl. 
            If Me.DataSource.RoleIDSpecified Then
                    
                Dim displayValue As String = Me.DataSource.Format(UserRolesTable.RoleID)
                    
                displayValue = System.Web.HttpUtility.HtmlEncode(displayValue) 
                    
                If displayValue IsNot Nothing Then 
                    Dim dlenValue As Integer = Len(displayValue) 
                    If dlenValue > 100 Then dlenValue = 100 
 
                    ' Length is measured after HtmlEncode, so entities count in full: "&" becomes
                    ' "&amp;" and counts as 5. Any encoded text longer than 100 characters is cut
                    ' to its first 100, re-encoded and given "...". A 150-character value shows
                    ' 100 plus "...", and exactly 100 characters show whole.
                    If Len(displayValue) > 100 Then 
                        displayValue = NetUtils.EncodeStringForHtmlDisplay(displayValue.Substring(0, dlenValue)) 
                        displayValue &= "..." 
                    End If 
                End If
                    
                Me.RoleID.Text = displayValue
        
            Else
                Me.RoleID.Text = UserRolesTable.RoleID.Format(UserRolesTable.RoleID.DefaultValue)

            End If

            ' Make sure the control does not contain only spaces, otherwise the browser
            ' may not display the borders.
            If Me.RoleID.Text Is Nothing OrElse Me.RoleID.Text.Trim() = "" Then
                ' Applies to both the stored value and the default. The Literal emits the entity
                ' as markup.
                Me.RoleID.Text = "&nbsp;"
            End If

            ' ProjectID
            ' Setup the data on the UIControl. 
            If Me.DataSource.ProjectIDSpecified Then
                Dim displayValue As String = Me.DataSource.Format(UserRolesTable.ProjectID)

                Me.ProjectID.Text = displayValue
        
            Else
                Me.ProjectID.Text = UserRolesTable.ProjectID.Format(UserRolesTable.ProjectID.DefaultValue)

            End If


            ' Setup various variables that help manage the state of the page.
            Me.IsNewRecord = True
            ' Storing the key in XML form lets Delete and GetRecord find this record on later
            ' postbacks, when DataSource is no longer set.
            If Me.DataSource.IsCreated Then
                Me.IsNewRecord = False
                Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
            End If

        End Sub

        ''' <summary>
        ''' The order matters: reload the current record, check the checksum, validate, copy UI
        ''' values, then save only if a value changed. The parent table is told to rebind only when
        ''' something was actually saved.
        ''' </summary>
        Public Overridable Sub SaveData()
            'The SaveData reloads the record from the database, calls the Get methods
            'for each of the UI controls, and then saves the record to the database.
            ' Reload the Data Source for Editable components on the panel.
            LoadData()
         
            ' Throw an exception if the record was updated after the page was generated.
            If Not Me.DataSource.GetCheckSumValue() Is Nothing _
                    AndAlso Not Me.CheckSum Is Nothing _
                    AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue.Value Then 
                ' The check runs only when both checksums exist. A row whose CheckSum is Nothing
                ' is saved without any concurrency check.
                Throw New Exception(CType(Me.Page, BaseApplicationPage).GetResourceValue("Err:RecChangedByOtherUser", "CMSPro")) 
            End If 

            ' Validate the data before saving.
            Me.Validate()

            ' Call the Set methods for each controls on the panel
            Me.GetUIData()

            ' Save the record to the database.
            If Me.DataSource.IsAnyValueChanged Then

                Me.DataSource.Save()
                  
                ' Depends on an enclosing control being found under the name
                ' "UserRolesTableControl". Renaming that control breaks saving and deleting.
                CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).DataChanged = True
                CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).ResetData = True

            End If

            ' To persist any Data Source changes.
            Me.DataChanged = True
            Me.ResetData = True
         
            ' Clearing the checksum lets the rebind in PreRender, triggered by DataChanged and
            ' ResetData, capture the checksum of the record just saved. Otherwise the next save
            ' would compare against the stale value and throw.
            Me.CheckSum = "" 
        End Sub

        Public Overridable Sub GetUIData()
        
        End Sub 
        
         Public Overridable Function CreateWhereClause() As BaseClasses.Data.WhereClause
            Return Nothing
        End Function

        
        Public Overridable Sub Validate()
            'This function validates that everything is okay on the web page, and 
            'throws an exception if validation fails. Any other field level validations
            'can be overriden by the user in UserRolesTableControlRow.aspx.vb
        End Sub
        
        ''' <summary>
        ''' Rows never saved have no key to delete, so returning leaves the row as it was. Otherwise
        ''' the key comes from the XML form stored by DataBind.
        ''' </summary>
        Public Overridable Sub Delete()
            ' Do not allow to delete a record that was not created/saved yet.
            If Me.IsNewRecord Then
                ' To restore the row.
                Return
            End If

            Dim key As KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)

            ' Delete the record.
            UserRolesTable.DeleteRecord(key)

            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).DataChanged = True
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).ResetData = True

        End Sub

        ' Event Handler for pre render
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            Try
                DbUtils.StartTransaction
               
                ' Reload and rebind only when the page has no error and a refresh, save or reset
                ' asks for it. Skipping on error keeps what the user sees alongside the alert.
                If (Not Me.Page.ErrorOnPage) AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' Reload the data into controls.
                    Me.LoadData()
                    Me.DataBind()
                End If
            
            Catch ex As Exception
                  ' Errors during reload are shown as a browser alert rather than thrown, and the
                  ' transaction is still ended in Finally.
                  Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
            
        End Sub

        ''' <summary>
        ''' A missing or blank entry leaves the defaults, IsNewRecord True and CheckSum Nothing. The
        ''' stored "True"/"False" text comes from Boolean.ToString in SaveViewState, which
        ''' Boolean.Parse reads back.
        ''' </summary>
        Protected Overrides Sub LoadViewState(savedState As Object)
            MyBase.LoadViewState(savedState)

            Dim isNewRecordViewState As String = CType(Me.ViewState("IsNewRecord"), String)

            If isNewRecordViewState IsNot Nothing AndAlso isNewRecordViewState.Trim <> "" Then
                Me.IsNewRecord = Boolean.Parse(isNewRecordViewState)
            End If
        
            Dim checkSumViewState As String = CType(Me.ViewState("CheckSum"), String)

            If checkSumViewState IsNot Nothing AndAlso checkSumViewState.Trim <> "" Then
                Me.CheckSum = checkSumViewState
            End If
    
        End Sub

        ''' <summary>
        ''' Values are written before the base call so they are part of the state it returns.
        ''' </summary>
        Protected Overrides Function SaveViewState() As Object
            Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
            Me.ViewState("CheckSum") = Me.CheckSum

            Return MyBase.SaveViewState()
        End Function

#Region "Event Handlers"
        ' These event handler methods are for the button's event handler
    
     
        Public Overridable Sub UserRolesRowViewButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
          
            ' The redirect URL is set on the Properties, Bindings.
            Dim url As String = "../UserRoles/ShowUserRolesPage.aspx?UserRoles={PK}"
           
            Dim shouldRedirect As Boolean = True
            
            Dim formatString As String = Nothing
            Dim whereClause As WhereClause = Nothing
            Dim orderBy As OrderBy = Nothing

            Dim parameters As String = Nothing
    
            ' Any failure building the URL, such as no record to fill {PK}, rolls back, cancels
            ' the redirect and sets ErrorOnPage. ErrorOnPage keeps PreRender from rebinding over
            ' the page.
            Try
                DbUtils.StartTransaction()

                ' Placeholders are filled first from this row's record, then by the page.
                url = Me.ModifyRedirectUrl(url, "", False)
                url = Me.Page.ModifyRedirectUrl(url, "", False)
                Me.Page.CommitTransaction(sender)

            Catch ex As Exception 
            Me.Page.RollBackTransaction(sender)
            shouldRedirect = False
            Me.Page.ErrorOnPage = True 
    
                ' Report the error message to the end user
      
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)

            Finally
                DbUtils.EndTransaction
            End Try
    
            If shouldRedirect Then
       
                Me.Page.ShouldSaveControlsToSession = True
                ' Redirect stays outside the Try because Response.Redirect(url) ends the response
                ' with a ThreadAbortException. Inside the Try, the Catch would roll back and show
                ' that as an error.
                Me.Page.Response.Redirect(url)
           
            ElseIf formatString IsNot Nothing AndAlso shouldRedirect = False Then

                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
    
        End Sub
        
        Public Overridable Sub UserRolesRowEditButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
          
            ' The redirect URL is set on the Properties, Bindings.
            Dim url As String = "../UserRoles/EditUserRolesPage.aspx?UserRoles={PK}"
           
            Dim shouldRedirect As Boolean = True
            
            Dim formatString As String = Nothing
            Dim whereClause As WhereClause = Nothing
            Dim orderBy As OrderBy = Nothing

            Dim parameters As String = Nothing
    
            Try
                DbUtils.StartTransaction()

                url = Me.ModifyRedirectUrl(url, "", False)
                url = Me.Page.ModifyRedirectUrl(url, "", False)
                Me.Page.CommitTransaction(sender)

            Catch ex As Exception 
            Me.Page.RollBackTransaction(sender)
            shouldRedirect = False
            Me.Page.ErrorOnPage = True 
    
                ' Report the error message to the end user
      
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)

            Finally
                DbUtils.EndTransaction
            End Try
    
            If shouldRedirect Then
       
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
           
            ElseIf formatString IsNot Nothing AndAlso shouldRedirect = False Then

                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
    
        End Sub
        
        Public Overridable Sub UserRolesRowCopyButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
          
            ' The redirect URL is set on the Properties, Bindings.
            Dim url As String = "../UserRoles/AddUserRolesPage.aspx?UserRoles={PK}"
           
            Dim shouldRedirect As Boolean = True
            
            Dim formatString As String = Nothing
            Dim whereClause As WhereClause = Nothing
            Dim orderBy As OrderBy = Nothing

            Dim parameters As String = Nothing
    
            Try
                DbUtils.StartTransaction()

                url = Me.ModifyRedirectUrl(url, "", False)
                url = Me.Page.ModifyRedirectUrl(url, "", False)
                Me.Page.CommitTransaction(sender)

            Catch ex As Exception 
            Me.Page.RollBackTransaction(sender)
            shouldRedirect = False
            Me.Page.ErrorOnPage = True 
    
                ' Report the error message to the end user
      
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)

            Finally
                DbUtils.EndTransaction
            End Try
    
            If shouldRedirect Then
       
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
           
            ElseIf formatString IsNot Nothing AndAlso shouldRedirect = False Then

                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
    
        End Sub
        
    
        Public Overridable Sub UserRolesRowDeleteButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
        
            Try
                DbUtils.StartTransaction()

                ' A page refresh that re-posts the delete click is ignored, so the record is not
                ' deleted a second time. The transaction is still committed.
                If Not Me.Page.IsPageRefresh Then
          
                    ' Shouldn't Delete() the record's related records since this is
                    ' want the user wants to happen.
                    Me.Delete()
       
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
         
         
        Public Overridable Sub UserId1_Click(ByVal sender As Object, ByVal args As EventArgs)
          
            ' The redirect URL is set on the Properties, Bindings.
            Dim url As String = "../users/ShowUsersPage.aspx?Users={UserRolesTableControlRow:FK:FK_UserRoles_users}"
           
            Dim shouldRedirect As Boolean = True
            
            Dim formatString As String = Nothing
            Dim whereClause As WhereClause = Nothing
            Dim orderBy As OrderBy = Nothing

            Dim parameters As String = Nothing
    
            Try
                DbUtils.StartTransaction()

                url = Me.ModifyRedirectUrl(url, "", False)
                url = Me.Page.ModifyRedirectUrl(url, "", False)
                Me.Page.CommitTransaction(sender)

            Catch ex As Exception 
            Me.Page.RollBackTransaction(sender)
            shouldRedirect = False
            Me.Page.ErrorOnPage = True 
    
                ' Report the error message to the end user
      
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)

            Finally
                DbUtils.EndTransaction
            End Try
    
            If shouldRedirect Then
       
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
           
            ElseIf formatString IsNot Nothing AndAlso shouldRedirect = False Then

                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
    
        End Sub
        
        Public Overridable Sub ProjectID_Click(ByVal sender As Object, ByVal args As EventArgs)
          
            ' The redirect URL is set on the Properties, Bindings.
            Dim url As String = "../Projects/ShowProjectsPage.aspx?Projects={UserRolesTableControlRow:FK:FK_UserRoles_Projects}"
           
            Dim shouldRedirect As Boolean = True
            
            Dim formatString As String = Nothing
            Dim whereClause As WhereClause = Nothing
            Dim orderBy As OrderBy = Nothing

            Dim parameters As String = Nothing
    
            Try
                DbUtils.StartTransaction()

                url = Me.ModifyRedirectUrl(url, "", False)
                url = Me.Page.ModifyRedirectUrl(url, "", False)
                Me.Page.CommitTransaction(sender)

            Catch ex As Exception 
            Me.Page.RollBackTransaction(sender)
            shouldRedirect = False
            Me.Page.ErrorOnPage = True 
    
                ' Report the error message to the end user
      
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)

            Finally
                DbUtils.EndTransaction
            End Try
    
            If shouldRedirect Then
       
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
           
            ElseIf formatString IsNot Nothing AndAlso shouldRedirect = False Then

                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
    
        End Sub
        
    
#End Region

#Region "Section 2: Do not modify this section."

    
        Public Overridable Property IsNewRecord() As Boolean 
            Get
                Return Me._IsNewRecord
            End Get
            Set (ByVal value As Boolean)
                Me._IsNewRecord = value
            End Set 
        End Property
        
        Public Overridable Property DataChanged() As Boolean 
            Get
                Return Me._DataChanged
            End Get
            Set (ByVal value As Boolean)
                Me._DataChanged = value
            End Set
        End Property 
        
        Public Overridable Property ResetData() As Boolean 
            Get
                Return Me._ResetData
            End Get
            Set (ByVal value As Boolean)
                Me._ResetData = value
            End Set
        End Property 

        ''' <summary>
        ''' Kept in view state so the row can reload its record across postbacks. DataSource itself
        ''' is not persisted.
        ''' </summary>
        Public Property RecordUniqueId() As String 
            Get
                Return CType(Me.ViewState("BaseUserRolesTableControlRow_Rec"), String)
            End Get
            Set (ByVal value As String)
                Me.ViewState("BaseUserRolesTableControlRow_Rec") = value
            End Set 
        End Property 
        
        ''' <summary>
        ''' Only set by LoadData or the caller. It is Nothing on each new request until then.
        ''' </summary>
        Public Property DataSource() As UserRolesRecord
            Get
                Return Me._DataSource
            End Get
            Set (ByVal value As UserRolesRecord)
                Me._DataSource = value
            End Set 
        End Property 
        
        Public Overridable Property CheckSum() As String 
            Get
                Return Me._checkSum
            End Get
            Set (ByVal value As String)
                Me._checkSum = value
            End Set
        
        End Property 
        
        Public Property TotalPages() As Integer 
            Get
                Return Me._TotalPages
            End Get
            Set (ByVal value As Integer)
                Me._TotalPages = value
            End Set
        End Property
        
        Private _TotalPages As Integer
        
        Public Property PageIndex() As Integer 
            Get
                Return Me._PageIndex
            End Get
            Set (ByVal value As Integer)
                Me._PageIndex = value
            End Set
        End Property
        
        Private _PageIndex As Integer 
        
        Public Property DisplayLastPage() As Boolean 
            Get
                Return Me._DisplayLastPage
            End Get
            Set (ByVal value As Boolean)
                Me._DisplayLastPage = value
            End Set 
        
        End Property
        
        Private _DisplayLastPage As Boolean 
        
        ''' <summary>
        ''' Each access searches the control tree again; the result is not cached.
        ''' </summary>
        Public ReadOnly Property UserRolesRowViewButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesRowViewButton"), System.Web.UI.WebControls.ImageButton)
            End Get        
        End Property
    
        Public ReadOnly Property UserRolesRowEditButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesRowEditButton"), System.Web.UI.WebControls.ImageButton)
            End Get        
        End Property
    
        Public ReadOnly Property UserRolesRowCopyButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesRowCopyButton"), System.Web.UI.WebControls.ImageButton)
            End Get        
        End Property
    
        Public ReadOnly Property UserRolesRowDeleteButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesRowDeleteButton"), System.Web.UI.WebControls.ImageButton)
            End Get        
        End Property
    
        Public ReadOnly Property UserRolesRecordRowSelection() As System.Web.UI.WebControls.CheckBox
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserRolesRecordRowSelection"), System.Web.UI.WebControls.CheckBox)
            End Get        
        End Property


        Public ReadOnly Property UserId1() As System.Web.UI.WebControls.LinkButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserId1"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property
    
        Public ReadOnly Property RoleID() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "RoleID"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
    
        Public ReadOnly Property ProjectID() As System.Web.UI.WebControls.LinkButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectID"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property

        Public Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
            Dim rec As UserRolesRecord = Nothing
            Try
                rec = Me.GetRecord()
            Catch ex As Exception
                ' The record may not be available; handled below.
            End Try

            ' A failed record lookup is tolerated when the URL has no "{" placeholder to fill.
            ' Such a URL is passed on with a Nothing record.
            If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                Throw New Exception(Me.Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
            End If

            Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
        End Function

        ''' <summary>
        ''' The in-memory record is preferred. Failing that, it is reloaded from the key kept in
        ''' view state, and with neither it throws.
        ''' </summary>
        Public Function GetRecord() As UserRolesRecord
            If Not Me.DataSource Is Nothing Then
                Return Me.DataSource
            End If

            If Not Me.RecordUniqueId Is Nothing Then
                Return UserRolesTable.GetRecord(Me.RecordUniqueId, True)
            End If

            ' Localization.
            Throw New Exception(Me.Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
        End Function

        ''' <summary>
        ''' Gives typed access to the application page's transaction, error and resource members
        ''' used above.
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
