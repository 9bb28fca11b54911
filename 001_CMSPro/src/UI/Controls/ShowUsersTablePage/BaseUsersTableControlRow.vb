' Renders one row of a users table from a UsersRecord and handles that row's delete, edit and view
' buttons. The record's key is kept in view state as RecordUniqueId, and LoadData turns it back
' into DataSource on each request. DataBind writes the email, full name and user name into
' literals, HTML-encoded and cut to 100 characters, and records the record's checksum and key.
' PreRender runs LoadData then DataBind when the page is refreshed or DataChanged or ResetData is
' set. SaveData and Delete set the same flags on the parent UsersTableControl so it reloads, and
' the edit and view buttons fill the record key into a URL and redirect.
Imports System.Web.UI
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports CMSPro.Business

Namespace UI.Controls.ShowUsersTablePage

Public Class BaseUsersTableControlRow
        Inherits BaseApplicationRecordControl

        ''' <summary>
        ''' Handlers are attached in Init, so they are in place before ASP.NET raises the postback
        ''' click events later in the page cycle.
        ''' </summary>
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
                
        ' Setup the button events.
        AddHandler UsersRowDeleteButton.Click, AddressOf UsersRowDeleteButton_Click
        AddHandler UsersRowEditButton.Click, AddressOf UsersRowEditButton_Click
        AddHandler UsersRowViewButton.Click, AddressOf UsersRowViewButton_Click
        
        End Sub

        ''' <summary>
        ''' The onClick script returns the result of the browser's confirm dialog, so cancelling
        ''' stops the postback and Delete never runs; the resource text is placed inside single
        ''' quotes in the script.
        ''' </summary>
        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
                
        ' Ask for confirmation before deleting.
        UsersRowDeleteButton.Attributes.Add("onClick", "return (confirm('" & Page.GetResourceValue("DeleteRecordConfirm", "CMSPro") & "'));")
        
        End Sub
        
        Public Overridable Sub LoadData()

            ' An id that is missing or only whitespace means the row has no stored record, so an
            ' empty UsersRecord is used; its IsCreated is false, so DataBind leaves IsNewRecord
            ' True.
            If Not RecordUniqueId Is Nothing AndAlso RecordUniqueId.Trim() <> "" Then
                DataSource = BaseUsersTable.GetRecord(Me.RecordUniqueId, True)
            Else
                DataSource = New UsersRecord()
            End If

        End Sub

        Public Overrides Sub DataBind()
            ' The base binding runs first; the fields below are filled only when a record has been
            ' loaded.
            MyBase.DataBind()

            ' Make sure that the DataSource is initialized.
            If DataSource Is Nothing Then
                Return
            End If

        ' The checksum is captured only when CheckSum is empty, so a value restored from view
        ' state is kept and SaveData compares against what the row showed when it was first bound;
        ' SaveData clears CheckSum so the next bind takes a fresh one.
        If Not DataSource.GetCheckSumValue Is Nothing Then
            If CheckSum Is Nothing OrElse CheckSum.Trim = "" Then
                CheckSum = DataSource.GetCheckSumValue.Value
            End If
        End If

'UI-generation requires success of data load
If DataSource.emailSpecified Then

        ' HtmlEncode runs before the length check, so the 100-character limit counts encoded text:
        ' "&" counts as the five characters of "&amp;".
        Dim formattedValue As String = DataSource.Format(BaseUsersTable.email)
                ' Encode string for HTML display
        formattedValue = System.Web.HttpUtility.HtmlEncode(formattedValue)
        If Not formattedValue Is Nothing Then
            Dim dataValueLength As Integer = Len(formattedValue)
            If dataValueLength > 100 Then
                dataValueLength = 100
            End If

            ' Example: a 130-character encoded value becomes its first 100 characters, passed
            ' through EncodeStringForHtmlDisplay, plus "..."; a value of exactly 100 characters is
            ' shown unchanged.
            If Len(formattedValue) > 100 Then
                formattedValue = BaseClasses.Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, dataValueLength))
                formattedValue = formattedValue & "..."
            End If

        End If

        email.Text = formattedValue
    Else
        ' With no email value, the column's default value is formatted and shown instead.
        email.Text = BaseUsersTable.email.Format(BaseUsersTable.email.DefaultValue)
    End If

'check if the value is null or empty
    If email.Text Is Nothing OrElse email.Text.Trim() = "" Then
        ' A non-breaking space is written so the literal renders something visible rather than
        ' nothing.
        email.Text = "&nbsp;"
    End If

'UI-generation requires success of data load
If DataSource.fullnameSpecified Then

        Dim formattedValue As String = DataSource.Format(BaseUsersTable.fullname)
                ' Encode string for HTML display
        formattedValue = System.Web.HttpUtility.HtmlEncode(formattedValue)
        If Not formattedValue Is Nothing Then
            
            Dim maxTextDatabaseLength As Integer = 100
            Dim dataValueLength As Integer
            dataValueLength = Len(formattedValue)

            ' If there is a preference for how many characters to display of a large text
            ' check for the limit.
            If dataValueLength > 100 Then
                dataValueLength = 100
            End If
            ' valueIsCut is true only above 100 characters, while the link below starts at 100, so
            ' a value of exactly 100 gets a link with no ellipsis.
            Dim valueIsCut As Boolean = Len(formattedValue) > maxTextDatabaseLength

            ' Long values get a link that shows the whole value in a popup.
            If Len(formattedValue) >= maxTextDatabaseLength Then
                ' Values of 100 or more characters become a link whose mouse-over calls
                ' PageMethods.GetRecordFieldValue for this record's full "fullname" field; each
                ' backslash in the record id becomes four before it goes into the nested string
                ' literals of the script. Example: 150 characters shows the first 100 followed by
                ' "...</a>".
                formattedValue = "<a OnClick = 'gPersist=true;' OnMouseOut='detailRolloverPopupClose();'OnMouseOver='SaveMousePosition(event); delayRolloverPopup(" & Chr(34) & "PageMethods.GetRecordFieldValue(\""CMSPro.Business.UsersTable, App_Code\"",\""" & DataSource.GetID().ToString().Replace("\", "\\\\") & "\"", \""fullname\"", \""Full Name\"", false, 200, 300, true, PopupDisplayWindowCallBackWith20);" & Chr(34) & ", 500);'>" & BaseClasses.Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, dataValueLength))
                If valueIsCut Then
                    formattedValue = formattedValue & "...</a>"
                Else
                    formattedValue = formattedValue & "</a>"
                End If
            ElseIf dataValueLength = 100 Then
                formattedValue = BaseClasses.Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, dataValueLength))
                formattedValue = formattedValue & "..."
            End If

        End If

        fullname.Text = formattedValue
    Else
        fullname.Text = BaseUsersTable.fullname.Format(BaseUsersTable.fullname.DefaultValue)
    End If

'check if the value is null or empty
    If fullname.Text Is Nothing OrElse fullname.Text.Trim() = "" Then
        fullname.Text = "&nbsp;"
    End If

'UI-generation requires success of data load
If DataSource.UserName0Specified Then

        ' The UserName0 field is shown in the UserName1 literal, with the same 100-character cut
        ' as email.
        Dim formattedValue As String = DataSource.Format(BaseUsersTable.UserName0)
                ' Encode string for HTML display
        formattedValue = System.Web.HttpUtility.HtmlEncode(formattedValue)
        If Not formattedValue Is Nothing Then
            Dim dataValueLength As Integer = Len(formattedValue)
            If dataValueLength > 100 Then
                dataValueLength = 100
            End If

            If Len(formattedValue) > 100 Then
                formattedValue = BaseClasses.Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, dataValueLength))
                formattedValue = formattedValue & "..."
            End If

        End If

        UserName1.Text = formattedValue
    Else
        UserName1.Text = BaseUsersTable.UserName0.Format(BaseUsersTable.UserName0.DefaultValue)
    End If

'check if the value is null or empty
    If UserName1.Text Is Nothing OrElse UserName1.Text.Trim() = "" Then
        UserName1.Text = "&nbsp;"
    End If

' IsNewRecord is recomputed on every bind, and the key is stored as an XML string so Delete and
' the redirect buttons can rebuild it after a postback.
IsNewRecord = True
If DataSource.IsCreated Then
  IsNewRecord = False
  RecordUniqueId = DataSource.GetID.ToXmlString()
End If


        End Sub


        ''' <summary>
        ''' The record is reloaded from the database first, so the checksum check below compares the
        ''' stored row against the checksum captured when the row was displayed.
        ''' </summary>
        Public Overridable Sub SaveData()
            LoadData()


        ' A mismatch means the stored record changed after this row was bound, and the save is
        ' refused; if either checksum is missing, no check is made.
        If Not DataSource.GetCheckSumValue() Is Nothing AndAlso Not CheckSum Is Nothing AndAlso CheckSum <> DataSource.GetCheckSumValue().Value Then
            Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
        End If

                Validate()
        GetUIData()

            ' Save runs only when some value differs, but the row's own flags below are set either
            ' way so PreRender rebinds it.
            If DataSource.IsAnyValueChanged Then
                    DataSource.Save()
            DirectCast(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UsersTableControl"), UsersTableControl).DataChanged = true
            DirectCast(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UsersTableControl"), UsersTableControl).ResetData = true
                End If

        DataChanged = True
          ResetData = True
        ' Clearing CheckSum lets the next DataBind capture the checksum of the record as just
        ' saved.
        CheckSum = ""
        End Sub

        Public Overridable Sub GetUIData()

        End Sub

        Public Overridable Overloads Function CreateWhereClause() As WhereClause

            Return Nothing
        End Function

        Public Overridable Sub Validate()

        End Sub

        ''' <summary>
        ''' A new record has nothing stored, so there is nothing to delete.
        ''' </summary>
        Public Overridable Sub Delete()

            If IsNewRecord Then
                Return
            End If

            ' The key is rebuilt from the XML string written by DataBind and kept in view state.
            Dim pkValue As KeyValue = KeyValue.XmlToKey(RecordUniqueId)

            BaseUsersTable.DeleteRecord(pkValue)

            ' Flagging the parent table makes it reload its rows, so the deleted record disappears
            ' from the list.
            DirectCast(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UsersTableControl"), UsersTableControl).DataChanged = true
            DirectCast(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "UsersTableControl"), UsersTableControl).ResetData = true


        End Sub

        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            Try
                DbUtils.StartTransaction
                ' Rebinding is skipped after an error, so the row keeps what it showed when the
                ' failed action ran. Otherwise it reloads when the page is refreshed or a save or
                ' reset flagged it.
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' Load data from the database
                    Me.LoadData()
                    Me.DataBind()
                End If
            Catch ex As Exception
                ' Load or bind errors are shown as a script alert instead of failing the whole
                ' page.
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try
        End Sub

        ''' <summary>
        ''' Restores the two values written by SaveViewState; empty strings are ignored, so
        ''' IsNewRecord stays True and CheckSum stays Nothing by default.
        ''' </summary>
        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)

            Dim isNewRecordText As String = CType(Me.ViewState("IsNewRecord"), String)
            If Not isNewRecordText Is Nothing AndAlso isNewRecordText.Trim <> "" Then
                Me.IsNewRecord = Boolean.Parse(isNewRecordText)
            End If
            Dim myCheckSum As String = CType(Me.ViewState("CheckSum"), String)
            If myCheckSum IsNot Nothing AndAlso  myCheckSum.Trim <> "" Then
                        Me.CheckSum = myCheckSum
            End If

        End Sub

        Protected Overrides Function SaveViewState() As Object

            ' These values are stored before the base call so that they are part of the state the
            ' base method returns.
            Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
            Me.ViewState("CheckSum") = Me.CheckSum
            Return MyBase.SaveViewState()

        End Function

        Public Overridable Sub UsersRowDeleteButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
            Try
            DbUtils.StartTransaction
              ' When the page reports a refresh, the resent postback does not delete again.
              If Not Me.Page.IsPageRefresh Then

        Delete()

            End If


            Me.Page.CommitTransaction(sender)
            Catch ex As Exception
              Me.Page.RollBackTransaction(sender)
              ' Setting ErrorOnPage makes PreRender skip rebinding after the rollback.
              Me.Page.ErrorOnPage = True

              Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
              DbUtils.EndTransaction
            End Try
        End Sub

        Public Overridable Sub UsersRowEditButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
            Dim url As String
            ' "{PK}" is a placeholder for the record key, filled in from this row's record by
            ' ModifyRedirectUrl.
            url = "../users/EditUsersPage.aspx?Users={PK}"
            Dim bCausedPostBack As Boolean
            bCausedPostBack = True
            Dim targetKey As String = Nothing
            Dim recId As String = Nothing
            Dim pValue As String = Nothing
            Dim errMesg As String = Nothing
            Try
                DbUtils.StartTransaction

                ' The row fills in the placeholders from its record first, then the page applies
                ' its own changes to the URL.
                url = Me.ModifyRedirectUrl(url, "", False)
url = Me.Page.ModifyRedirectUrl(url, "", False)

                Me.Page.CommitTransaction(sender)
            Catch ex As Exception
                Me.Page.RollBackTransaction(sender)
                ' If building the URL fails, the redirect below does not happen and the error is
                ' shown as an alert.
                bCausedPostBack = False
                Me.Page.ErrorOnPage = True

                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try

            ' The redirect runs after the transaction has ended and outside the Try block, so the
            ' abort that Response.Redirect raises is not caught as an error.
            If bCausedPostBack Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
            ElseIf Not targetKey Is Nothing AndAlso Not bCausedPostBack Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
        End Sub

            ''' <summary>
            ''' Works the same way as the edit button but targets the show page.
            ''' </summary>
            Public Overridable Sub UsersRowViewButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
            Dim url As String
            url = "../users/ShowUsersPage.aspx?Users={PK}"
            Dim bCausedPostBack As Boolean
            bCausedPostBack = True
            Dim targetKey As String = Nothing
            Dim recId As String = Nothing
            Dim pValue As String = Nothing
            Dim errMesg As String = Nothing
            Try
                DbUtils.StartTransaction

                url = Me.ModifyRedirectUrl(url, "", False)
url = Me.Page.ModifyRedirectUrl(url, "", False)

                Me.Page.CommitTransaction(sender)
            Catch ex As Exception
                Me.Page.RollBackTransaction(sender)
                bCausedPostBack = False
                Me.Page.ErrorOnPage = True

                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                DbUtils.EndTransaction
            End Try

            If bCausedPostBack Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(url)
            ElseIf Not targetKey Is Nothing AndAlso Not bCausedPostBack Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
        End Sub

        Public Overridable Property IsNewRecord() As Boolean
            Get
                Return Me._IsNewRecord
            End Get
            Set(ByVal value As Boolean)
                Me._IsNewRecord = value
            End Set
        End Property
        ''' <summary>
        ''' A row starts as new until DataBind finds a stored record.
        ''' </summary>
        Private _IsNewRecord As Boolean = True

        ''' <summary>
        ''' Set by SaveData and read by PreRender to decide whether to reload and rebind.
        ''' </summary>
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

        ''' <summary>
        ''' Kept in view state under a fixed key, so the record's identity survives postbacks even
        ''' though DataSource does not.
        ''' </summary>
        Public Property RecordUniqueId() As String
            Get
                Return CType(Me.ViewState("BaseUsersTableControlRow_Rec"), String)
            End Get
            Set(ByVal value As String)
                Me.ViewState("BaseUsersTableControlRow_Rec") = value
            End Set
        End Property
        
        ''' <summary>
        ''' Not kept across requests; LoadData rebuilds it, and GetRecord falls back to
        ''' RecordUniqueId when it is Nothing.
        ''' </summary>
        Public Property DataSource() As UsersRecord
            Get
                Return Me._DataSource
            End Get
            Set(ByVal value As UsersRecord)
                Me._DataSource = value
            End Set
        End Property
        Private _DataSource As UsersRecord

        ''' <summary>
        ''' Carried across postbacks through SaveViewState and LoadViewState for the concurrency
        ''' check in SaveData.
        ''' </summary>
        Public Overridable Property CheckSum() As String
        Get
            Return Me._checkSum
        End Get
        Set(ByVal value As String)
            Me._checkSum = value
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

        ''' <summary>
        ''' Each access searches this control's tree by id again; the result is not cached.
        ''' </summary>
        Public ReadOnly Property email() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "email"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        Public ReadOnly Property fullname() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "fullname"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        Public ReadOnly Property UserName1() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UserName1"), System.Web.UI.WebControls.Literal)
            End Get
        End Property
        Public ReadOnly Property UsersRecordRowSelection() As System.Web.UI.WebControls.CheckBox
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersRecordRowSelection"), System.Web.UI.WebControls.CheckBox)
            End Get
        End Property
        Public ReadOnly Property UsersRowDeleteButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersRowDeleteButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
        Public ReadOnly Property UsersRowEditButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersRowEditButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property
        Public ReadOnly Property UsersRowViewButton() As System.Web.UI.WebControls.ImageButton
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "UsersRowViewButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property

        ''' <summary>
        ''' Errors from GetRecord are swallowed, so a missing record fails only for URLs with "{"
        ''' placeholders. For example, "...?Users={PK}" raises the localized error, while a URL with
        ''' no braces goes to the four-argument overload with rec Nothing.
        ''' </summary>
        Public Overrides Function ModifyRedirectUrl(url As String, arg As String, ByVal bEncrypt As Boolean) As String
            Dim rec As UsersRecord = Nothing
            Try
                rec = Me.GetRecord()
            Catch 
            End Try

            If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
            End If

            Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
        End Function

        ''' <summary>
        ''' Returns the loaded record if there is one, otherwise fetches it by the stored key, and
        ''' throws a localized error when neither is available.
        ''' </summary>
        Public Function GetRecord() As UsersRecord

            If Not Me.DataSource Is Nothing Then
                Return Me.DataSource
            End If

            If Not Me.RecordUniqueId Is Nothing Then
                Return BaseUsersTable.GetRecord(Me.RecordUniqueId, True)
            End If

            ' Localization.
            Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
        End Function

        ''' <summary>
        ''' DirectCast throws an InvalidCastException if the hosting page is not a
        ''' BaseApplicationPage.
        ''' </summary>
        Public ReadOnly Property Page() As BaseApplicationPage
            Get
                Return DirectCast(MyBase.Page, BaseApplicationPage)
            End Get
        End Property

End Class

End Namespace
