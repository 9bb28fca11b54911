' Renders and handles one row of a content-sections grid, bound to a single ContentSectionsRecord.
' The row's key is kept in view state as RecordUniqueId, so each postback can fetch the record
' again through LoadData. DataBind fills the owner link and the section-name literal, and it
' captures IsNewRecord, the key and a checksum. PreRender calls LoadData and DataBind again after
' a refresh or when DataChanged or ResetData is set. SaveData uses the checksum to detect edits
' made by someone else. Delete and SaveData raise the same flags on the parent
' ContentSectionsTableControl so that the whole grid reloads too.
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports CMSPro.Business
Imports CMSPro.Business.Security
Namespace UI.Controls.ShowContentSectionsTablePage

''' <summary>
''' RecordUniqueId lives directly in ViewState, and IsNewRecord and CheckSum are carried through
''' SaveViewState and LoadViewState. DataSource, DataChanged and ResetData are not persisted, so
''' they start fresh on every request.
''' </summary>
Public Class BaseContentSectionsTableControlRow
        Inherits BaseApplicationRecordControl

#Region "Event Handlers"

#Region "Section 4: You may modify the Page Event Handlers as needed."


        ''' <summary>
        ''' Handlers are attached during Init so they are in place before the postback click events
        ''' are raised, which happens after Load.
        ''' </summary>
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    
            AddHandler Me.ContentSectionsRowDeleteButton.Click, AddressOf ContentSectionsRowDeleteButton_Click
            AddHandler Me.ContentSectionsRowEditButton.Click, AddressOf ContentSectionsRowEditButton_Click
            AddHandler Me.ContentSectionsRowViewButton.Click, AddressOf ContentSectionsRowViewButton_Click
            AddHandler Me.ContentOwner.Click, AddressOf ContentOwner_Click
    
        End Sub

    
        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

            ' Only the delete and edit buttons go through Authorize with the given role list; the
            ' view button and the owner link are not restricted here.
            Me.Page.Authorize(Me.ContentSectionsRowDeleteButton, "1;2")
    
            Me.Page.Authorize(Me.ContentSectionsRowEditButton, "1;2")
    
            ' The script returns the result of confirm(), so cancelling the dialog stops the
            ' postback and the server-side delete handler never runs.
            Me.ContentSectionsRowDeleteButton.Attributes.Add("onClick", ("return (confirm('" _
                            + (Me.Page.GetResourceValue("DeleteRecordConfirm", "CMSPro") + "'));")))
        End Sub

    
        ''' <summary>
        ''' A Nothing or blank key yields a new, unsaved record, so DataBind shows column defaults
        ''' and leaves IsNewRecord True; otherwise the stored key fetches the current database row.
        ''' </summary>
        Public Overridable Sub LoadData()
            If (Not (Me.RecordUniqueId) Is Nothing) AndAlso (Not (Me.RecordUniqueId.Trim = "")) Then 
                Me.DataSource = BaseContentSectionsTable.GetRecord(Me.RecordUniqueId, True)
            Else 
                Me.DataSource = New ContentSectionsRecord
            End If
        End Sub
    
        ''' <summary>
        ''' The base binding runs first; with no DataSource the method returns early and leaves the
        ''' controls, IsNewRecord and RecordUniqueId as they were.
        ''' </summary>
        Public Overrides Sub DataBind()
            MyBase.DataBind
            If (Me.DataSource Is Nothing) Then 
                Return
            End If
      
            ' Set CheckSum value for the control.     
            If (Not (Me.DataSource.GetCheckSumValue) Is Nothing) Then 
                ' The checksum is set only while empty, so the value captured at the first bind
                ' survives later rebinds; SaveData compares against it, and clearing it there lets
                ' the next bind capture the saved row's new value.
                If ((Me.CheckSum Is Nothing)  _
                            OrElse (Me.CheckSum.Trim = "")) Then 
                    Me.CheckSum = Me.DataSource.GetCheckSumValue.Value
                End If
            End If
      
            ' Setup the data-bound values for the column ContentOwner.
            If (Me.DataSource.ContentOwnerSpecified) Then 
                ' A specified owner is shown as the record's formatted value; otherwise the
                ' column's formatted default is shown.
                Dim strContentOwner As String = Me.DataSource.Format(BaseContentSectionsTable.ContentOwner)
                Me.ContentOwner.Text = strContentOwner
            Else 
                Me.ContentOwner.Text = BaseContentSectionsTable.ContentOwner.Format(BaseContentSectionsTable.ContentOwner.DefaultValue)
            End If
      
            ' Setup the data-bound values for the column SectionName.
            If (Me.DataSource.SectionNameSpecified) Then 
                ' The name is HTML-encoded before its length is measured, so a character such as &
                ' counts as the five characters of its entity.
                Dim strSectionName As String = Me.DataSource.Format(BaseContentSectionsTable.SectionName)
                strSectionName = HttpUtility.HtmlEncode(strSectionName)
                If Not strSectionName Is Nothing Then
                    Dim i As Integer
                    Dim num As Integer = 100
                    ' i is the number of characters to show, clamped to 100; for example, 150
                    ' characters give i = 100 and valueIsCut = True.
                    i = Len(strSectionName)
                    If i > 100 Then
                        i = 100
                    End If
                    Dim valueIsCut As Boolean = Len(strSectionName) > num
                    ' Names of 100 or more encoded characters become a link whose hover opens a
                    ' delayed popup fetching the full SectionName through a page method; for
                    ' example, exactly 100 characters give the link with no ellipsis.
                    If Len(strSectionName) >= num Then
                        ' Each backslash in the record id is turned into four, because the id sits
                        ' in a string literal nested inside another script string and so loses
                        ' half of them at each level of unescaping.
                        strSectionName = "<a OnClick = 'gPersist=true;' OnMouseOut='detailRolloverPopupClose();'OnMouseOver='SaveMousePosition(event); delayRolloverPopup(""PageMethods.GetRecordFieldValue(\""CMSPro.Business.ContentSectionsTable, App_Code\"",\""" _
                                    + Me.DataSource.GetID.ToString.Replace("\", "\\\\") _
                                    + ("\"", \""SectionName\"", \""Section Name\"", false, 200, 300, true, PopupDisplayWindowCallBackWith20);"", 500);'>" _
                                    + Utils.NetUtils.EncodeStringForHtmlDisplay(strSectionName.Substring(0, i)))
                        ' In this branch the length is at least 100, so i has been clamped to 100;
                        ' the ellipsis is added only when the name was longer and so was cut.
                        If valueIsCut Then
                            strSectionName = (strSectionName + "...</a>")
                        Else 
                            strSectionName = (strSectionName + "</a>")
                        End If
                    Else 
                        If i = 100 Then
                            strSectionName = Utils.NetUtils.EncodeStringForHtmlDisplay(strSectionName.Substring(0, i))
                            strSectionName = (strSectionName + "...")
                        End If
                    End If
                End If
                ' Names shorter than 100 characters reach here only encoded, without any link or
                ' truncation.
                Me.SectionName.Text = strSectionName
            Else 
                Me.SectionName.Text = BaseContentSectionsTable.SectionName.Format(BaseContentSectionsTable.SectionName.DefaultValue)
            End If
            ' An empty cell gets a non-breaking space so the row still renders visible content.
            If ((Me.SectionName.Text Is Nothing) OrElse (Me.SectionName.Text.Trim = "")) Then 
                Me.SectionName.Text = "&nbsp;"
            End If
        
            ' Only a record already created in the database clears IsNewRecord and stores its key
            ' as XML; Delete parses that XML back and LoadData refetches with it.
            Me.IsNewRecord = True
            If Me.DataSource.IsCreated Then
                Me.IsNewRecord = False
                Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString
            End If
        End Sub
    
        ''' <summary>
        ''' LoadData fetches the row again, so the checksum check compares the value captured at
        ''' bind time with the current database state; a mismatch throws the localized error before
        ''' anything is written, and a Nothing CheckSum skips the check.
        ''' </summary>
        Public Overridable Sub SaveData()
            ' Create new instance of DataSource if it is null.
            Me.LoadData
      
            ' Check that the record has not been updated by another user.
            If (Not (Me.DataSource.GetCheckSumValue) Is Nothing) Then 
                If (Not (Me.CheckSum) Is Nothing) _
                            AndAlso Not (Me.CheckSum = Me.DataSource.GetCheckSumValue.Value) Then 
                    Throw New Exception((Me.Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro")))
                End If
            End If
            ' Validate and GetUIData are empty overridable hooks here, so whether Save runs
            ' depends on IsAnyValueChanged for whatever those overrides set.
            Me.Validate
            Me.GetUIData
            If Me.DataSource.IsAnyValueChanged Then
                Me.DataSource.Save
                ' The parent grid is found by its ID and flagged, so it reloads its rows rather
                ' than showing stale ones.
                CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), ContentSectionsTableControl).DataChanged = True
                CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), ContentSectionsTableControl).ResetData = True
            End If
      
            ' Set DataChanged to True so that the data grid can re-load data from database.
            Me.DataChanged = True
            Me.ResetData = True
      
            Me.CheckSum = ""
        End Sub
    
        ''' <summary>
        ''' Override hook meant to copy edited control values into DataSource; SaveData calls it
        ''' after Validate.
        ''' </summary>
        Public Overridable Sub GetUIData()
        
        End Sub
    
        ''' <summary>
        ''' Returns Nothing, so as shown this row adds no filter.
        ''' </summary>
        Public Overridable Function CreateWhereClause() As WhereClause
            Return Nothing
      
        End Function
    
        ''' <summary>
        ''' Override hook that SaveData calls before GetUIData; throwing from it stops the save.
        ''' </summary>
        Public Overridable Sub Validate()
        
        End Sub
    
        ''' <summary>
        ''' The key comes from RecordUniqueId, not from DataSource, so a delete works on a postback
        ''' even before the row has been reloaded.
        ''' </summary>
        Public Overridable Sub Delete()
            ' If this record is marked as "NewRecord", then there's no need to
            ' go to the database and delete a record which doesn't yet exist.
            If Me.IsNewRecord Then
                Return
            End If
            Dim pkValue As KeyValue = KeyValue.XmlToKey(Me.RecordUniqueId)      
            BaseContentSectionsTable.DeleteRecord(pkValue)
            ' The parent grid is flagged so it reloads without the deleted row.
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), ContentSectionsTableControl).DataChanged = True
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), ContentSectionsTableControl).ResetData = True
      
        End Sub
    
        ''' <summary>
        ''' The reload is skipped when a handler has set ErrorOnPage, so the error display and
        ''' current values stay as they are. Exceptions become a client alert, and the transaction
        ''' is always ended because EndTransaction runs in Finally.
        ''' </summary>
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            Try
                DbUtils.StartTransaction
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then 
                    ' Now reload the data source if datachanged is true or reset is true
                    ' on PageRefresh.
                    Me.LoadData()
                    Me.DataBind()
                End If
          
            Catch ex As Exception
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
          
            Finally
                DbUtils.EndTransaction
            End Try
        End Sub
    
#End Region

#Region "Section 5: You may copy this section and/or add to it."

    
        ''' <summary>
        ''' The base state is restored first because these entries are read from ViewState; blank
        ''' entries leave the defaults (IsNewRecord True, CheckSum unset).
        ''' </summary>
        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)
      
            Dim isNewRecordValue As String = CType(Me.ViewState("IsNewRecord"), String)
            If (Not (isNewRecordValue) Is Nothing) AndAlso (Not (isNewRecordValue.Trim = "")) Then 
                ' Boolean.Parse reads back the "True" or "False" text that SaveViewState writes.
                Me.IsNewRecord = Boolean.Parse(isNewRecordValue)
            End If
      
            Dim myCheckSum As String = CType(Me.ViewState("CheckSum"), String)
            If (Not (myCheckSum) Is Nothing) _
                        AndAlso Not (myCheckSum.Trim = "") Then 
                Me.CheckSum = myCheckSum
            End If
      
        End Sub
    
        ''' <summary>
        ''' The entries are written before the base call, because the base call is what serializes
        ''' ViewState; values written afterwards would be lost.
        ''' </summary>
        Protected Overrides Function SaveViewState() As Object
            Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString
            Me.ViewState("CheckSum") = Me.CheckSum
            Return MyBase.SaveViewState
        End Function
    
        ''' <summary>
        ''' The IsPageRefresh guard stops a browser refresh from resubmitting the delete. On failure
        ''' the page transaction is rolled back, ErrorOnPage suppresses the PreRender reload, and
        ''' the message is shown as an alert.
        ''' </summary>
        Public Overridable Sub ContentSectionsRowDeleteButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
            Try
                DbUtils.StartTransaction
                If Not Me.Page.IsPageRefresh Then
            
                    Me.Delete
                End If
                Me.Page.CommitTransaction(sender)
      
            Catch ex As Exception
                Me.Page.RollBackTransaction(sender)
                Me.Page.ErrorOnPage = True
          
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
        End Sub
    
        ''' <summary>
        ''' The {PK} token is replaced from the current record, first by this row's
        ''' ModifyRedirectUrl and then at page level; if either throws, shouldRedirect becomes False
        ''' and the user stays on the page with an alert.
        ''' </summary>
        Public Overridable Sub ContentSectionsRowEditButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
            Dim url As String = "../ContentSections/EditContentSectionsPage.aspx?ContentSections={PK}"
            Dim shouldRedirect As Boolean = True
            Dim noRedirectParams As String = Nothing
            Dim whereClauses As String = Nothing
            Dim appRelativeVirtualPath As String = Nothing
            Dim qs As String = Nothing
            Try
                DbUtils.StartTransaction
                url = Me.ModifyRedirectUrl(url, "", False)
                url = Me.Page.ModifyRedirectUrl(url, "", False)       ' Page Level
                Me.Page.CommitTransaction(sender)
      
            Catch ex As Exception
                Me.Page.RollBackTransaction(sender)
                shouldRedirect = False
                Me.Page.ErrorOnPage = True
          
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
            If shouldRedirect Then
                ' Control state is saved to session before Response.Redirect, which ends the
                ' current response.
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
            ElseIf Not noRedirectParams Is Nothing AndAlso Not shouldRedirect Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
        End Sub
    
        ''' <summary>
        ''' Same flow as the edit button, but the token takes the ContentSectionID field value of
        ''' this row's record.
        ''' </summary>
        Public Overridable Sub ContentSectionsRowViewButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
            Dim url As String = "../ContentSections/ShowContentSectionsPage.aspx?ContentSections={ContentSectionsTableControlRow:FV:ContentSectionID}"
            Dim shouldRedirect As Boolean = True
            Dim noRedirectParams As String = Nothing
            Dim whereClauses As String = Nothing
            Dim appRelativeVirtualPath As String = Nothing
            Dim qs As String = Nothing
            Try
                DbUtils.StartTransaction
                url = Me.ModifyRedirectUrl(url, "", False)
                url = Me.Page.ModifyRedirectUrl(url, "", False)       ' Page Level
                Me.Page.CommitTransaction(sender)
      
            Catch ex As Exception
                Me.Page.RollBackTransaction(sender)
                shouldRedirect = False
                Me.Page.ErrorOnPage = True
          
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
            If shouldRedirect Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
            ElseIf Not noRedirectParams Is Nothing AndAlso Not shouldRedirect Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
        End Sub
    
        ''' <summary>
        ''' Same flow, but the token resolves through the foreign key to the owning user's record,
        ''' so the link opens that user's page.
        ''' </summary>
        Public Overridable Sub ContentOwner_Click(ByVal sender As Object, ByVal args As EventArgs)
            Dim url As String = "../users/ShowUsersPage.aspx?Users={ContentSectionsTableControlRow:FK:FK_ContentSections_users}"
            Dim shouldRedirect As Boolean = True
            Dim noRedirectParams As String = Nothing
            Dim whereClauses As String = Nothing
            Dim appRelativeVirtualPath As String = Nothing
            Dim qs As String = Nothing
            Try
                DbUtils.StartTransaction
                url = Me.ModifyRedirectUrl(url, "", False)
                url = Me.Page.ModifyRedirectUrl(url, "", False)       ' Page Level
                Me.Page.CommitTransaction(sender)
      
            Catch ex As Exception
                Me.Page.RollBackTransaction(sender)
                shouldRedirect = False
                Me.Page.ErrorOnPage = True
          
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
            If shouldRedirect Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
            ElseIf Not noRedirectParams Is Nothing AndAlso Not shouldRedirect Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
        End Sub
    
#End Region

#End Region

#Region "Section 6: Do not modify this section."

    
        ''' <summary>
        ''' Defaults to True; it is cleared only by DataBind for a record that exists in the
        ''' database, and Delete does nothing while it is True.
        ''' </summary>
        Public Overridable Property IsNewRecord() As Boolean
            Get
                Return CType(Me._IsNewRecord,Boolean)
            End Get
            Set
                Me._IsNewRecord = value
            End Set
        End Property
        Private _IsNewRecord As Boolean = True
    
        ''' <summary>
        ''' Not persisted, so it is False on each new request until a save or delete sets it;
        ''' PreRender reads it to decide whether to reload.
        ''' </summary>
        Public Overridable Property DataChanged() As Boolean
            Get
                Return CType(Me._DataChanged,Boolean)
            End Get
            Set
                Me._DataChanged = value
            End Set
        End Property
        Private _DataChanged As Boolean = False
    
        Public Overridable Property ResetData() As Boolean
            Get
                Return CType(Me._ResetData,Boolean)
            End Get
            Set
                Me._ResetData = value
            End Set
        End Property
        Private _ResetData As Boolean = False
    
        ''' <summary>
        ''' Stored straight in ViewState under its own key, so it survives postbacks even though
        ''' DataSource does not.
        ''' </summary>
        Public Property RecordUniqueId() As String
            Get
                Return CType(Me.ViewState("BaseContentSectionsTableControlRow_Rec"),String)
            End Get
            Set
                Me.ViewState("BaseContentSectionsTableControlRow_Rec") = Value
            End Set
        End Property
    
        Private _DataSource As ContentSectionsRecord
        Public Property DataSource() As ContentSectionsRecord
            Get
                Return Me._DataSource
            End Get
            Set
                Me._DataSource = Value
            End Set
        End Property
          
        Private _checkSum As String
        Public Overridable Property CheckSum() As String
            Get
                Return Me._checkSum
            End Get
            Set
                Me._checkSum = Value
            End Set
        End Property
    
        Private _TotalPages As Integer
        Public Property TotalPages() As Integer
            Get
                Return _TotalPages
            End Get
            Set
                _TotalPages = Value
            End Set
        End Property
    
        Private _PageIndex As Integer
        Public Property PageIndex() As Integer
            Get
                Return _PageIndex
            End Get
            Set
                _PageIndex = Value
            End Set
        End Property
    
        Private _DisplayLastPage As Boolean
        Public Property DisplayLastPage() As Boolean
            Get
                Return _DisplayLastPage
            End Get
            Set
                _DisplayLastPage = Value
            End Set
        End Property
    
        ''' <summary>
        ''' Each accessor searches the control tree by ID on every access rather than caching the
        ''' result, and casts it to the expected control type.
        ''' </summary>
        Public ReadOnly Property ContentOwner() As System.Web.UI.WebControls.LinkButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwner"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property
    
        Public ReadOnly Property ContentSectionsRowDeleteButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsRowDeleteButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
    
        Public ReadOnly Property ContentSectionsRowEditButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsRowEditButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
    
        Public ReadOnly Property ContentSectionsRowViewButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsRowViewButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
    
        Public ReadOnly Property SectionName() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "SectionName"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
    
        ''' <summary>
        ''' Errors from GetRecord are swallowed, so the exception is thrown only when no record is
        ''' available and the URL contains a { token to fill; URLs without tokens pass through to
        ''' the base with a Nothing record.
        ''' </summary>
        Public Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
            Dim recCurrent As ContentSectionsRecord = Nothing
      
            Try
                recCurrent = Me.GetRecord
            Catch
            End Try
            If ((recCurrent Is Nothing) AndAlso (url.IndexOf("{") >= 0)) Then 
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
            End If
            Dim modifiedUrl As String = MyBase.ModifyRedirectUrl(url, arg, recCurrent, bEncrypt)
            Return modifiedUrl
        End Function
    
        ''' <summary>
        ''' The bound DataSource is preferred; otherwise the record is fetched by RecordUniqueId,
        ''' and with neither available a localized error is thrown.
        ''' </summary>
        Public Function GetRecord() As ContentSectionsRecord
      
            If Not Me.DataSource Is Nothing Then
                Return Me.DataSource
            End If
            If Not Me.RecordUniqueId Is Nothing Then
                Return BaseContentSectionsTable.GetRecord(Me.RecordUniqueId, True)
            End If
        
            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
        End Function
    
        ''' <summary>
        ''' Retypes Page as BaseApplicationPage for Authorize, transactions and resources; CType
        ''' throws if the row is hosted on any other page type.
        ''' </summary>
        Public Shadows ReadOnly Property Page() As BaseApplicationPage
            Get
                Return CType(MyBase.Page,BaseApplicationPage)
            End Get
        End Property
    
#End Region

End Class
End Namespace
