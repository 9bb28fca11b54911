Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports CMSPro.Business
Imports BaseClasses.Web.UI.WebControls

Namespace UI.Controls.ShowUsersPage

#Region "Section 1: Do not modify this section."

''' <summary>
''' One row of the user-roles table. It binds one UserRolesRecord and remembers it between postbacks
''' only through RecordUniqueId, IsNewRecord and CheckSum in ViewState.
''' </summary>
Public Class BaseUserRolesTableControlRow
        Inherits BaseApplicationRecordControl

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
            ' The handler is attached during Init so that it is in place before postback events
            ' are raised. The template must contain a LinkButton named ProjectID, or this line
            ' fails.
            AddHandler Me.ProjectID.Click, AddressOf ProjectID_Click
        End Sub

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        End Sub

#Region "Helper Properties"
    
        Public Overridable Property IsNewRecord() As Boolean
            Get
                Return Me._IsNewRecord
            End Get
            Set (ByVal value As Boolean)
                Me._IsNewRecord = value
            End Set
        End Property
        ''' <summary>
        ''' A row counts as new until DataBind sees a record that already exists in the store.
        ''' </summary>
        Private _IsNewRecord As Boolean = true
  
        Public Overridable Property DataChanged() As Boolean
            Get
                Return Me._DataChanged
            End Get
            Set (ByVal value As Boolean)
                Me._DataChanged = value
            End Set
        End Property
        Private _DataChanged As Boolean = false
  
        Public Overridable Property ResetData() As Boolean
            Get
                Return Me._ResetData
            End Get
            Set (ByVal value As Boolean)
                Me._ResetData = value
            End Set
        End Property
        Private _ResetData As Boolean = false
  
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

#Region "Helper Functions"
    
        Public Overrides Overloads Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
            ' A failure to get the record is ignored here. Only a URL with "{" placeholders needs
            ' record values, and that case throws below.
            Dim _rec As CMSPro.Business.UserRolesRecord = Nothing
            Try
                _rec = Me.GetRecord()
            Catch ignore As Exception
            End Try
            If _rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
            End If
            Return ModifyRedirectUrl(url, arg, _rec, bEncrypt)
        End Function
    
        Public Function GetRecord() As CMSPro.Business.UserRolesRecord
            ' The in-memory record comes first. If it is not there, the key kept in ViewState is
            ' used to fetch the record again.
            If Not Me.DataSource Is Nothing Then 
                Return Me.DataSource
            End If    
            If Not Me.RecordUniqueId Is Nothing Then
                Return CMSPro.Business.BaseUserRolesTable.GetRecord(Me.RecordUniqueId, True)
            End If
            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
        End Function

        Public Overridable Function CreateWhereClause() as WhereClause
            Dim wc As WhereClause = Nothing
            Return wc
        End Function

#End Region

#Region "Base Methods."
  
        Public Overridable Sub LoadData()
            ' A blank or missing key means the row has no stored record yet, so it gets an empty
            ' new record.
            If Not Me.RecordUniqueId Is Nothing AndAlso Me.RecordUniqueId.Trim <> "" Then 
                Me.DataSource = BaseUserRolesTable.GetRecord(Me.RecordUniqueId, True)
                Exit Sub
            End If
   
            Me.DataSource = New CMSPro.Business.UserRolesRecord()
  
        End Sub

        Public Overrides Sub DataBind()
            MyBase.DataBind()

            If Me.DataSource Is Nothing Then
                Exit Sub
            End If

            Dim s As String

            ' Check for an override of the default checksum value...
            If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
                ' The checksum is only filled when it is empty. The value taken when the record was
                ' shown survives later rebinds, so SaveData can find edits made by others in between.
                If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
                    Me.CheckSum = Me.DataSource.GetCheckSumValue.Value
                End If
            End If

            ' Format the ProjectID column...
            If Me.DataSource.ProjectIDSpecified Then
                s = Me.DataSource.Format(BaseUserRolesTable.ProjectID)
                Me.ProjectID.Text = s
            Else
                Me.ProjectID.Text = BaseUserRolesTable.ProjectID.Format( BaseUserRolesTable.ProjectID.DefaultValue)
            End If
               	
            ' Format the RoleID column...
            If Me.DataSource.RoleIDSpecified Then
                s = Me.DataSource.Format(BaseUserRolesTable.RoleID)
	
                s = HttpUtility.HtmlEncode(s)

                ' Truncate large text when displayed in a grid.
                ' Otherwise browser performance will be extremely poor.
                ' For example, Internet Explorer 6 will become non-responsive
                ' with a 700Kb string in a single table cell, while Netscape Navigator 7
                ' will become extremely slow.
                If s IsNot Nothing Then
                    ' Encoded text of more than 100 characters is cut to its first 100 characters
                    ' and "..." is added. For example, 250 characters show as 100 plus "...".
                    ' Text of up to 100 characters is left as it is.
                    Dim Index As Integer = 100
                    Dim length As Integer = Len(s)

                    If length > CInt(Index) Then
                        length = CInt(Index)
                    End If

                    If Len(s) > CInt(Index)  Then
                        s = NetUtils.EncodeStringForHtmlDisplay(s.Substring(0, length))
                        s += "..." ' Localization.
                    End If
                End If
   
                Me.RoleID.Text = s
            Else
                Me.RoleID.Text = BaseUserRolesTable.RoleID.Format( BaseUserRolesTable.RoleID.DefaultValue)
            End If

            If Me.RoleID.Text Is Nothing OrElse Me.RoleID.Text.Trim = "" Then
                ' An empty Literal is given a non-breaking space so the table cell still renders.
                Me.RoleID.Text = "&nbsp;"
            End If

            Me.IsNewRecord = True
            If Me.DataSource.IsCreated Then
                Me.IsNewRecord = False
                ' Only stored records get a key. Delete, GetRecord and LoadData on later postbacks
                ' depend on this ViewState value.
                Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
            End If

        End Sub  

        Public Overridable Sub SaveData()
            ' The record is reloaded from the store before the checksum is compared. A mismatch
            ' means the row changed after this page showed it. When no checksum is known, the
            ' check is skipped.
            Me.LoadData
            If Not Me.DataSource.GetCheckSumValue() Is Nothing AndAlso Not Me.CheckSum Is Nothing AndAlso Not Me.CheckSum = Me.DataSource.GetCheckSumValue.Value Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
            End If
  
            ' The owning user comes from the UsersRecordControl on the page. It is loaded if it
            ' has no data yet, and saving fails if it cannot be found.
            Dim _ParentRecCtrl As UsersRecordControl = CType(Me.Page.FindControlRecursively("UsersRecordControl"), UsersRecordControl)
            If Not (_ParentRecCtrl Is Nothing) AndAlso _ParentRecCtrl.DataSource Is Nothing Then
	            _ParentRecCtrl.LoadData()
            End If
            If _ParentRecCtrl Is Nothing OrElse _ParentRecCtrl.DataSource Is Nothing Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:NoParentRecId", "CMSPro"))
            End If

            Me.DataSource.UserId0 = _ParentRecCtrl.DataSource.UserId0
            
            Me.Validate()
            
            Me.GetUIData
            If Me.DataSource.IsAnyValueChanged Then
                ' Nothing is written unless some value changed. The row is still flagged below, so
                ' PreRender reloads it either way.
                Me.DataSource.Save()
                CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).DataChanged = True
                CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).ResetData = True

            End If
            Me.DataChanged = True
            Me.ResetData = True
            ' The checksum is cleared so the next DataBind takes the checksum of the record just
            ' saved.
            Me.CheckSum = ""
        End Sub
  
        Public Overridable Sub GetUIData()
        End Sub  

        Public Overridable Sub Validate()

        End Sub
        
        Public Overridable Sub Delete()
            ' A new record has no stored key, so there is nothing to delete.
            If Me.IsNewRecord Then
                Exit Sub
            End If

            Dim pkValue As KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)

            BaseUserRolesTable.DeleteRecord(pkValue)

            ' Set DataChanged to True, so that the parent table control can re-bind itself with the data store.
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).DataChanged = True
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UserRolesTableControl"), UserRolesTableControl).ResetData = True
        End Sub

        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
            ' As a rule, Never put code in the DataBind or other similar events of the 
            ' Child (Row) controls in the Baseclasses framework.  Only put code in the Control_PreRender
            ' event, if necessary.
            Try
                ' Every time the page has to bind the row data to the controls, 
                ' it first reloads the row record. Otherwise, the record will simply to 
                ' loaded from Viewstate.
                ' To save time the ASP.NET Viewstate is disabled for most controls by default. 

                DbUtils.StartTransaction
                ' The row is reloaded only when the page has no error and it is a refresh or data
                ' was changed or reset. After an error, values posted by the user stay on screen.
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' The reload shows the stored record, so its checksum is taken again.
                    Me.CheckSum = ""
                    Me.LoadData
                    Me.DataBind
                End If                                
            Catch ex As Exception
                ' The error is shown as a script alert instead of failing the page, and
                ' ErrorOnPage stops other controls from reloading.
                Me.Page.ErrorOnPage = True
    
                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                ' This runs in Finally, so the transaction is ended even when loading or binding
                ' throws.
                DbUtils.EndTransaction
            End Try
        
        End Sub
        Protected Overrides Sub LoadViewState(savedState As Object)
            MyBase.LoadViewState(savedState)

            Dim myIsNewRecord As String = CType(Me.ViewState("IsNewRecord"), String)
            If myIsNewRecord IsNot Nothing AndAlso myIsNewRecord.Trim <> "" Then
                ' These are restored only when they hold a value, so defaults are kept when
                ' ViewState has no entry.
                Me.IsNewRecord = Boolean.Parse(myIsNewRecord)
            End If
            Dim myCheckSum As String = CType(Me.ViewState("CheckSum"), String)
            If myCheckSum IsNot Nothing AndAlso myCheckSum.Trim <> "" Then
                Me.CheckSum = myCheckSum
            End If

        End Sub

        Protected Overrides Function SaveViewState() As Object
            Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
            Me.ViewState("CheckSum") = Me.CheckSum
            Return MyBase.SaveViewState()
        End Function        
#End Region

#Region "Event Handlers"
    
		' This event is raised by the ProjectID LinkButton control when clicked
		' Clients should normally not change the code in this event or modify the way
		' the target URL is computed.
  
        Public Overridable Sub ProjectID_Click(sender As Object, args As EventArgs)
            Dim shouldRedirect As Boolean = true 
            Dim url As String 

            ' The placeholder is replaced with the project key of this row's record by
            ' ModifyRedirectUrl.
            url = "../Projects/ShowProjectsPage.aspx?Projects={UserRolesTableControlRow:FK:FK_UserRoles_Projects}"

            Dim modalReturnValue As String
            Dim formattedVal As String
            Dim qsVal As String
            Dim errVal As String = Nothing

            Try
                DbUtils.StartTransaction
                
                ' Even if no value gets sent to the target page, we need to send
                ' a dummy value so that the target page can determine that it
                ' was opened by clicking on this control.  A control value of
                ' ** clear ** will tell the BaseControl.LoadData() to clear
                ' its data.
                url = Me.ModifyRedirectUrl(url, "" , false)
                url = Me.Page.ModifyRedirectUrl(url, "" , false)
                Me.Page.CommitTransaction(sender)
            Catch ex As Exception
                ' If building the URL fails, the transaction is rolled back and no redirect is
                ' made.
                Me.Page.RollBackTransaction(sender)
                shouldRedirect = false
                Me.Page.ErrorOnPage = True

                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try 
            If shouldRedirect Then
                Me.Page.ShouldSaveControlsToSession = True
                ' The redirect stays outside the Try. Response.Redirect ends the request by
                ' throwing, and inside the Try that would be caught as an error and rolled back.
                Me.Page.Response.Redirect(url)
            ElseIf Not errVal Is Nothing Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(true)
            End If
        End Sub

#End Region

#Region "Public Properties"
    
        Public ReadOnly Property ProjectID() As System.Web.UI.WebControls.LinkButton
            Get
                ' This is looked up again on every access. It returns Nothing if the template has
                ' no control with this ID.
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectID"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property
    
        Public ReadOnly Property RoleID() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "RoleID"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
    
#End Region

    
#Region "Custom Properties"
        
		' You can add your own properties to this class.
		' To do that, modify the partial class CMSPro.UI.Controls.ShowUsersPage.UserRolesTableControlRow in the CustomBusinessObjects folder.

#End Region

        
    ''' <summary>
    ''' The cast fails for any page that is not a BaseApplicationPage.
    ''' </summary>
    Public Overloads ReadOnly Property Page() As BaseApplicationPage
        Get
            Return CType(MyBase.Page, BaseApplicationPage)
        End Get
    End Property
End Class

#End Region
  
  
End Namespace
