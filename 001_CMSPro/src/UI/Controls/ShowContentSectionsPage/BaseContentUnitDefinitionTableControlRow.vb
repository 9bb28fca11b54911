' A row control that shows one content unit definition's description inside the table on the
' content sections page, and handles edit, save and delete for that record. LoadData chooses the
' record: it fetches by the key kept in RecordUniqueId, or else creates a new empty record.
' DataBind then fills the description Literal, captures the checksum and sets IsNewRecord and
' RecordUniqueId. PreRender reloads and rebinds inside a transaction only when no error is flagged
' and a page refresh, DataChanged or ResetData calls for it. SaveData links the record to the
' parent section, saves it and flags both the row and the parent table to rebind, while
' IsNewRecord and CheckSum persist across postbacks through view state.
#Region " Imports "

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports CMSPro.Business
Imports BaseClasses.Data
Imports CMSPro.UI
Imports BaseClasses.Web.UI.WebControls

#End Region

Namespace UI.Controls.ShowContentSectionsPage

''' <summary>
''' The base row class holds the generated behaviour; ContentUnitDefinitionTableControlRow inherits
''' it and is the class actually placed in the table.
''' </summary>
Public Class BaseContentUnitDefinitionTableControlRow
        Inherits BaseApplicationRecordControl


        ''' <summary>
        ''' Starts True, so a row that has never bound a created record counts as new, and Delete
        ''' does nothing while this holds.
        ''' </summary>
        Private _IsNewRecord As Boolean = True

        ''' <summary>
        ''' Not kept in view state; it is rebuilt on each request by LoadData, and GetRecord falls
        ''' back to the stored key when it is empty.
        ''' </summary>
        Private _DataSource As ContentUnitDefinitionRecord

        ''' <summary>
        ''' SaveData sets this flag, and PreRender then reloads the row so it shows the saved
        ''' values.
        ''' </summary>
        Private _DataChanged As Boolean = False


        ''' <summary>
        ''' Serves the same purpose as DataChanged; PreRender reloads and rebinds when either flag
        ''' is set.
        ''' </summary>
        Private _ResetData As Boolean = False

#Region "Event Handlers"

        ''' <summary>
        ''' The handler is attached during Init, so it is already in place when postback click
        ''' events are raised.
        ''' </summary>
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
            ' Setup event handler for the Button controls.
            AddHandler Me.ContentUnitDefinitionRowEditButton.Click, AddressOf Me.ContentUnitDefinitionRowEditButton_Click
        End Sub

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

            ' Add button onclick handlers.  Ensures that buttons are disabled on
            ' click after page has been posted.


        End Sub

        ''' <summary>
        ''' All reloading for the row happens here, after postback events such as SaveData have set
        ''' the flags.
        ''' </summary>
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
            ' PreRender event is raised just before page is being displayed.
            Try
                ' The transaction wraps the load and bind, and EndTransaction in Finally closes it
                ' even if LoadData throws.
                BaseClasses.Utils.DbUtils.StartTransaction()
                ' When ErrorOnPage is set the row is not reloaded, so the error state and the
                ' values the user posted stay on screen.
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    Me.LoadData()
                    Me.DataBind()
                End If
            Catch ex As Exception
                ' Exceptions are reported as a script alert rather than rethrown, so the page
                ' still renders.
                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                BaseClasses.Utils.DbUtils.EndTransaction()
            End Try
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' A missing key, or one that is blank or only whitespace, falls through to creating a new
        ''' record.
        ''' </summary>
        Public Overridable Sub LoadData()

            ' Determines whether to use primary keys in query string to load current record.


            If (Not Me.RecordUniqueId Is Nothing) AndAlso (Me.RecordUniqueId.Trim <> "") Then
                Me.DataSource = CMSPro.Business.ContentUnitDefinitionTable.GetRecord(Me.RecordUniqueId, True)
                Return
            End If


            Me.DataSource = New ContentUnitDefinitionRecord()

        End Sub

        Public Overrides Sub DataBind()
            ' The DataBind method binds the user interface controls
            ' to the values from the database record.  These values
            ' were loaded into the DataBase object when the LoadData
            ' method was called.
            '

            ' Call the base class's method first.
            MyBase.DataBind()

            ' With no record the controls keep their current content, and IsNewRecord and
            ' RecordUniqueId are left unchanged.
            If Me.DataSource Is Nothing Then
                Exit Sub
            End If

            ' Setup the checksum value.
            If Not Me.DataSource.GetCheckSumValue Is Nothing Then
                ' Only an empty checksum is filled in. A value restored from view state on
                ' postback is kept, so SaveData can detect concurrent edits, and the "" that
                ' SaveData writes lets the freshly saved record's checksum be picked up here.
                If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
                    Me.CheckSum = Me.DataSource.GetCheckSumValue.Value
                End If
            End If

            ' Setup the data bindings on the user interface controls.
            ' Set the Text property of the field column control for each field.
            If Me.DataSource.ContentUnitDescriptionSpecified Then
                Dim formattedValue As String = Me.DataSource.Format(ContentUnitDefinitionTable.ContentUnitDescription)

                ' The value is encoded before its length is measured and before it is placed in
                ' the markup below.
                formattedValue = System.Web.HttpUtility.HtmlEncode(formattedValue)

                If (Not formattedValue Is Nothing) Then
                    ' Example: a 150-character value gives displayLength 100. It shows as a hover
                    ' link with the first 100 characters plus "...", and the popup fetches the
                    ' full field. Length is counted after HtmlEncode, so "&" counts as five
                    ' characters. A value of exactly 100 gets no "...".
                    Dim maxLength As Integer = 100
                    Dim displayLength As Integer = Len(formattedValue)
                    If (displayLength > maxLength) Then
                        displayLength = maxLength
                    End If
                    Dim valueIsCut As Boolean = Len(formattedValue) > maxLength
                    ' To Enable auto popup durin export all rows.
                    If (Len(formattedValue) >= maxLength) Then
                        ' The link's hover handlers pass the table name, record ID, field name and
                        ' caption to PageMethods.GetRecordFieldValue through delayRolloverPopup.
                        ' Each backslash in the ID is replaced by four so that it survives the
                        ' nested escaped quoting of the attribute.
                        formattedValue = "<a OnClick = 'gPersist=true;' OnMouseOut='detailRolloverPopupClose();'OnMouseOver='SaveMousePosition(event); delayRolloverPopup(""PageMethods.GetRecordFieldValue(\""" & "CMSPro.Business.ContentUnitDefinitionTable, App_Code" & "\"",\""" & Me.DataSource.GetID.ToString().Replace("\", "\\\\") & "\"", \""" & "ContentUnitDescription" & "\"", \""" & "Content Unit Description" & "\"", " & "false" & ", " & "200" & ", " & "300" & ", " & "true" & ", PopupDisplayWindowCallBackWith" & 20 & ");"", 500);'>" & BaseClasses.Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, displayLength))
                        ' Values of 100 characters or more get the hover link, but only a value
                        ' longer than 100 gets the ellipsis.
                        If valueIsCut Then
                            formattedValue = formattedValue + "...</a>"
                        Else
                            formattedValue = formattedValue + "</a>"
                        End If
                    Else
                        If displayLength = 100 Then
                            formattedValue = BaseClasses.Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, displayLength))
                            formattedValue = formattedValue + "..."
                        End If
                    End If
                End If

                Me.ContentUnitDescription.Text = formattedValue
            Else
                ' When the description was never set, the column's formatted default value is
                ' shown instead.
                Me.ContentUnitDescription.Text = CMSPro.Business.ContentUnitDefinitionTable.ContentUnitDescription.Format(CMSPro.Business.ContentUnitDefinitionTable.ContentUnitDescription.DefaultValue)
            End If
            If Me.ContentUnitDescription.Text Is Nothing OrElse Me.ContentUnitDescription.Text.Trim = "" Then
                ' A non-breaking space is used so that an empty or blank description still renders
                ' visible content in the cell.
                Me.ContentUnitDescription.Text = "&nbsp;"
            End If


            ' setup IsNewRecord
            Me.IsNewRecord = True
            ' Once the record exists in the database, its key is stored as XML in view state so
            ' that later postbacks can reload it in LoadData or delete it.
            If Me.DataSource.IsCreated Then
                Me.IsNewRecord = False
                Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
            End If
  
        End Sub


        ''' <summary>
        ''' The order matters: reload, compare checksums, attach the parent section, then Validate
        ''' and GetUIData, and finally save only if something changed.
        ''' </summary>
        Public Overridable Sub SaveData()

            ' Call LoadData to load the DataSource based on the Primary Key.
            ' Safe:  Re-load record from primary keys containing DB values 
            ' intersected by any user entered form values.
            Me.LoadData()

            ' Check if this record has been updated by some other user.
            If (Not Me.DataSource.GetCheckSumValue Is Nothing) AndAlso _
                (Not Me.CheckSum Is Nothing) AndAlso _
                (Me.CheckSum <> Me.DataSource.GetCheckSumValue.Value) Then
                ' Example: the row bound with checksum A, another user then saved and the record
                ' now has checksum B, so this save throws. If either checksum is Nothing the check
                ' is skipped.
                Throw New System.Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
            End If

            ' The parent control is found by its ID anywhere on the page, and it is loaded on
            ' demand if it has not loaded yet.
            Dim parentRecordControl As ContentSectionsRecordControl = _
             CType(Page.FindControlRecursively("ContentSectionsRecordControl"), ContentSectionsRecordControl)
            If (Not parentRecordControl Is Nothing) AndAlso (parentRecordControl.DataSource Is Nothing) Then
                parentRecordControl.LoadData()
            End If

            If parentRecordControl Is Nothing OrElse parentRecordControl.DataSource Is Nothing Then
                ' A row cannot be saved without a parent section record, because the section ID is
                ' what links the record to it.
                Throw New System.Exception(Page.GetResourceValue("Err:NoParentRecId", "CMSPro"))
            End If

            ' The section is assigned before Validate and GetUIData, which are empty here but can
            ' be overridden in the derived row.
            Me.DataSource.ContentSection = parentRecordControl.DataSource.ContentSectionID
            Me.Validate()
            Me.GetUIData()

            ' Save the data.

            If (Me.DataSource.IsAnyValueChanged) Then
                ' Saving happens only when some value changed; the parent table is then flagged to
                ' reload so it lists the saved data.
                Me.DataSource.Save()
                CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentUnitDefinitionTableControl"), CMSPro.UI.Controls.ShowContentSectionsPage.ContentUnitDefinitionTableControl).DataChanged = True
                CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentUnitDefinitionTableControl"), CMSPro.UI.Controls.ShowContentSectionsPage.ContentUnitDefinitionTableControl).ResetData = True
            End If

            ' The row is flagged even when nothing was saved, so it still reloads in PreRender.
            Me.DataChanged = True
            Me.ResetData = True
            Me.CheckSum = "" 'setting it to empty string so that it can be set in DataBind which gets called during later part of page execution cycle
        End Sub

        Public Overridable Sub GetUIData()

            ' The GetUIData method sets the value of each database record field to the
            ' value of the corresponding user interface control.  If this record is used to perform a search, 
            ' only fields that have been modified are set and used; otherwise the 
            ' field is set to DBNull.


        End Sub

        Public Overridable Function CreateWhereClause() As WhereClause

            Return Nothing

        End Function

        Public Overridable Sub Validate()

        End Sub

        Public Overridable Sub Delete()

            ' A new row has no key yet, so there is nothing to delete.
            If Me.IsNewRecord Then
                Return
            End If

            ' RecordUniqueId holds the XML form of the key that DataBind wrote with
            ' GetID.ToXmlString.
            Dim pkValue As KeyValue = BaseClasses.Data.KeyValue.XmlToKey(Me.RecordUniqueId)

            ContentUnitDefinitionTable.DeleteRecord(pkValue)

            ' setup the event handler to handle the deleted event.
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentUnitDefinitionTableControl"), CMSPro.UI.Controls.ShowContentSectionsPage.ContentUnitDefinitionTableControl).DataChanged = True
            ' Both parent flags are set so the table reloads and the deleted row disappears.
            CType(BaseClasses.Utils.MiscUtils.GetParentControlObject(Me, "ContentUnitDefinitionTableControl"), CMSPro.UI.Controls.ShowContentSectionsPage.ContentUnitDefinitionTableControl).ResetData = True
        End Sub

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)
            Dim isNewRecordText As String = CType(Me.ViewState("IsNewRecord"), String)
            If Not isNewRecordText Is Nothing AndAlso isNewRecordText.Trim <> "" Then
                ' The value is stored as "True" or "False" by SaveViewState; blank text leaves the
                ' current value unchanged.
                Me.IsNewRecord = Boolean.Parse(isNewRecordText)
            End If
            Dim checkSumText As String = CType(Me.ViewState("CheckSum"), String)
            If Not checkSumText Is Nothing AndAlso checkSumText.Trim <> "" Then
                ' A blank saved checksum is ignored, so DataBind can fill in a fresh value later.
                Me.CheckSum = checkSumText
            End If
        End Sub

        Protected Overrides Function SaveViewState() As Object
            Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
            Me.ViewState("CheckSum") = Me.CheckSum
            ' The entries are written before calling the base method so that they are included in
            ' the state it saves.
            Return MyBase.SaveViewState()
        End Function

        ' event handler for ImageButton
        Public Overridable Sub ContentUnitDefinitionRowEditButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)

            ' The braced token stands for a field of the current record, and ModifyRedirectUrl
            ' fills it in, which is why it needs a record.
            Dim url As String = "../Content/AddEditContent.aspx?cud={ContentUnitDefinitionTableControlRow:FV:ContentUnitDefinitionID}"
            Dim shouldRedirect As Boolean = True
            Dim targetKey As String = Nothing
            Dim dfka As String = Nothing
            Dim recordId As String = Nothing
            Dim fieldValue As String = Nothing
            Try
                ' Enclose all database retrieval/update code within a Transaction boundary
                BaseClasses.Utils.DbUtils.StartTransaction()

                ' The URL is resolved first by the row, against its own record, and then by the
                ' page.
                url = Me.ModifyRedirectUrl(url, "", False)
                url = Me.Page.ModifyRedirectUrl(url, "", False)
                Me.Page.CommitTransaction(sender)

            Catch ex As Exception
                ' Upon error, rollback the transaction
                Me.Page.RollBackTransaction(sender)
                ' On failure the redirect is cancelled, and ErrorOnPage also stops PreRender from
                ' reloading over the error state.
                shouldRedirect = False
                Me.Page.ErrorOnPage = True

                ' Report the error message to the end user
                BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)

            Finally
                BaseClasses.Utils.DbUtils.EndTransaction()
            End Try
            If shouldRedirect Then
                Me.Page.ShouldSaveControlsToSession = True
                ' The redirect runs after the Finally block, so the transaction is already closed
                ' and the Catch block cannot treat the redirect's response ending as an error.
                Me.Page.Response.Redirect(url)
            ElseIf Not targetKey Is Nothing AndAlso Not shouldRedirect Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If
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


        ''' <summary>
        ''' The key is kept in view state under a fixed name, so it survives postbacks, unlike
        ''' DataSource.
        ''' </summary>
        Public Property RecordUniqueId() As String
            Get
                Return CType(Me.ViewState("BaseContentUnitDefinitionTableControlRow_Rec"), String)
            End Get
            Set(ByVal value As String)
                Me.ViewState("BaseContentUnitDefinitionTableControlRow_Rec") = value
            End Set
        End Property

        Public Property DataSource() As ContentUnitDefinitionRecord
            Get
                Return Me._DataSource

            End Get
            Set(ByVal value As ContentUnitDefinitionRecord)
                Me._DataSource = value
            End Set
        End Property

        Private _checkSum As String
        ''' <summary>
        ''' This is a plain field; it survives postbacks only because SaveViewState and
        ''' LoadViewState copy it.
        ''' </summary>
        Public Overridable Overloads Property CheckSum() As String
            Get
                Return Me._checkSum
            End Get
            Set(ByVal value As String)
                Me._checkSum = value
            End Set
        End Property

        Private _TotalPages As Integer
        Public Property TotalPages() As Integer
            Get
                Return Me._TotalPages
            End Get
            Set(ByVal value As Integer)
                Me._TotalPages = value
            End Set
        End Property

        Private _PageIndex As Integer
        Public Property PageIndex() As Integer
            Get
                Return Me._PageIndex
            End Get
            Set(ByVal value As Integer)
                Me._PageIndex = value
            End Set
        End Property

        Private _DisplayLastPage As Boolean
        Public Property DisplayLastPage() As Boolean
            Get
                Return Me._DisplayLastPage
            End Get
            Set(ByVal value As Boolean)
                Me._DisplayLastPage = value
            End Set
        End Property
#End Region

#Region "Control Properties"


        Public ReadOnly Property ContentUnitDefinitionRowEditButton() As System.Web.UI.WebControls.ImageButton
            Get
                ' The control is looked up by ID on every access rather than cached.
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitDefinitionRowEditButton"), System.Web.UI.WebControls.ImageButton)
            End Get
        End Property

        Public ReadOnly Property ContentUnitDescription() As System.Web.UI.WebControls.Literal
            Get
                Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentUnitDescription"), System.Web.UI.WebControls.Literal)
            End Get
        End Property


#End Region

#Region "Helper Functions"

        Public Overloads Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
            Dim recCurrent As ContentUnitDefinitionRecord = Nothing
            Try
                ' Failures are swallowed here; the check below throws only when the URL contains a
                ' token that needs record data.
                recCurrent = Me.GetRecord()
            Catch '            Do nothing
            End Try
            If (recCurrent Is Nothing) AndAlso (url.IndexOf("{") >= 0) Then
                Throw New System.Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
            End If
            Dim modifiedUrl As String = ModifyRedirectUrl(url, arg, recCurrent, bEncrypt)
            Return modifiedUrl
        End Function

        ''' <summary>
        ''' The loaded DataSource is preferred; otherwise the record is fetched by the stored key,
        ''' without assigning it to DataSource. With neither available, the method throws.
        ''' </summary>
        Public Function GetRecord() As ContentUnitDefinitionRecord
            If Not Me.DataSource Is Nothing Then
                Return Me.DataSource
            End If

            If Not Me.RecordUniqueId Is Nothing Then
                Return ContentUnitDefinitionTable.GetRecord(Me.RecordUniqueId, True)
            End If

            ' Error, could not load record.
            Throw New System.Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
        End Function

        Public Shadows ReadOnly Property Page() As BaseApplicationPage
            Get
                ' This cast throws an invalid cast exception if the row is hosted on a page that
                ' does not derive from BaseApplicationPage.
                Return CType(MyBase.Page, BaseApplicationPage)
            End Get
        End Property

#End Region

End Class

End Namespace
