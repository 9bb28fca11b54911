Imports System.Web.UI.WebControls
Imports Utils = BaseClasses.Utils
Imports CMSPro.Business

Namespace UI.Controls.ShowUsersPage
''' <summary>
''' One row of the content-sections table on the users page. It shows, saves and deletes one
''' ContentSectionsRecord and links to that record's project page.
''' </summary>
Public Class BaseContentSectionsTableControlRow
        Inherits BaseApplicationRecordControl

        ''' <summary>
        ''' A row counts as new until DataBind finds a created record.
        ''' </summary>
        Public Sub New()
            Me._IsNewRecord = True
            Me._DataChanged = False
            Me._ResetData = False
        End Sub

        ''' <summary>
        ''' The handler is wired in Init so it is attached before postback events are raised.
        ''' </summary>
        Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

            ' setup the event handler for the Filter the table by foreign key 
            AddHandler Me.ProjectID1.Click, AddressOf Me.ProjectID1_Click

        End Sub

        Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

            ' write code to to execute for every request for this control goes here
        End Sub

        Public Overridable Sub LoadData()
            'Check Whether any primary Keys are passed in the url

            If (Not Me.RecordUniqueId Is Nothing) AndAlso (Me.RecordUniqueId.Trim <> "") Then
                'This is the case when exactly one record needs to be shown

                'To load multiple records based on foreign keys passed in or any other filters
                'override LoadData In the main class
                Me.DataSource = BaseContentSectionsTable.GetRecord(Me.RecordUniqueId, True)

            Else
                ' With no stored key, the row binds to a blank record that has not been saved.
                Me.DataSource = New ContentSectionsRecord()
            End If
        End Sub

        Public Overrides Sub DataBind()
            'The Basedbinder method call databind for all the columns in the table
            ' Write your own logic for databind.

            MyBase.DataBind()

            'Make sure that the DataSource is initialized.
            If Me.DataSource Is Nothing Then
                Return
            End If

            ' For each field in the DataSource object set a field in the UI for its formatted display value.
            ' Verify if the DataSource is not empty for each field.
            If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
                ' The checksum is taken only when empty, so the value restored from view state
                ' survives rebinding and SaveData can compare against it.
                If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
                    Me.CheckSum = Me.DataSource.GetCheckSumValue.Value
                End If
            End If

            ' set the ProjectID1 linkbutton's text
            If Me.DataSource.ProjectIDSpecified Then
                Dim formattedValue As String
                formattedValue = Me.DataSource.Format(BaseContentSectionsTable.ProjectID)
                Me.ProjectID1.Text = formattedValue
            Else
                Me.ProjectID1.Text = BaseContentSectionsTable.ProjectID.Format(BaseContentSectionsTable.ProjectID.DefaultValue)
            End If

            ' set the SectionName Literal's Text
            If Me.DataSource.SectionNameSpecified Then
                Dim formattedValue As String
                formattedValue = Me.DataSource.Format(BaseContentSectionsTable.SectionName)
                ' Encoding happens before the length check, so the 100 limit counts encoded
                ' characters; "&" counts as 5.
                formattedValue = System.Web.HttpUtility.HtmlEncode(formattedValue)
                If Not formattedValue Is Nothing Then
                    Dim displayLength As Integer
                    Dim maxSize As Integer = 100
                    displayLength = Len(formattedValue)
                    'display only MaxSize characters
                    If displayLength > 100 Then
                        displayLength = 100
                    End If
                    Dim valueIsCut As Boolean = Len(formattedValue) > maxSize
                    ' Values of 100 characters or more are cut to 100, followed by "...". They are
                    ' wrapped in a link whose hover fetches the full SectionName by record ID.
                    ' Each backslash in the ID becomes four because the ID sits inside two levels
                    ' of quoted script strings. Example: a 150-character name shows its first 100
                    ' characters and "...".
                    If Len(formattedValue) >= maxSize Then
                        formattedValue = "<a OnClick = 'gPersist=true;' OnMouseOut='detailRolloverPopupClose();'" & _
                           "OnMouseOver='SaveMousePosition(event); " & _
                           "delayRolloverPopup(""PageMethods.GetRecordFieldValue(\""" & _
                           "CMSPro.Business.ContentSectionsTable, App_Code" & "\"",\""" & Me.DataSource.GetID.ToString().Replace("\", "\\\\") & _
                           "\"", \""SectionName\"", \""Section Name\"", false, 200, 300, true, PopupDisplayWindowCallBackWith20);"", 500);'>" & Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, displayLength))
                        If valueIsCut Then
                            formattedValue += "...</a>"
                        Else
                            formattedValue += "</a>"
                        End If
                    ElseIf displayLength = 100 Then
                        formattedValue = Utils.NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, displayLength))
                        formattedValue += "..."
                    End If
                End If
                Me.SectionName.Text = formattedValue
            Else
                Me.SectionName.Text = BaseContentSectionsTable.SectionName.Format(BaseContentSectionsTable.SectionName.DefaultValue)
            End If
            ' An empty cell gets a non-breaking space so it still renders.
            If Me.SectionName.Text Is Nothing OrElse Me.SectionName.Text.Trim = "" Then
                Me.SectionName.Text = "&nbsp;"
            End If

            ' A row is new until its record has been created.
            Me.IsNewRecord = True

            ' Set IsNewRecord to false for the exsiting records
            If Me.DataSource.IsCreated Then
                Me.IsNewRecord = False
                ' The key is stored as XML in view state so LoadData, GetRecord and Delete can
                ' find the record on later postbacks.
                Me.RecordUniqueId = Me.DataSource.GetID().ToXmlString

            End If

        End Sub

        ''' <summary>
        ''' Reloads the record and rejects the save when the checksum kept from binding no longer
        ''' matches the stored one. With no checksum kept, the comparison is skipped.
        ''' </summary>
        Public Overridable Sub SaveData()
            ' Load data from the database
            ' Load does not go to the database in case of a new ContentSections record.
            LoadData()
            'Verify that the second user has not made changes to the record while in edit.
            If (Not Me.DataSource.GetCheckSumValue Is Nothing) Then
                If (Not Me.CheckSum Is Nothing) AndAlso (Me.CheckSum <> Me.DataSource.GetCheckSumValue.Value) Then
                    Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
                End If
            End If
            Dim recCtl As CMSPro.UI.Controls.ShowUsersPage.UsersRecordControl
            ' The parent Users record control is found by ID anywhere on the page and loaded if
            ' needed. Its UserId0 becomes ContentOwner, so a save without it throws.
            recCtl = CType(Me.Page.FindControlRecursively("UsersRecordControl"), CMSPro.UI.Controls.ShowUsersPage.UsersRecordControl)
            If Not recCtl Is Nothing AndAlso recCtl.DataSource Is Nothing Then
                recCtl.LoadData()
            End If
            If recCtl Is Nothing OrElse recCtl.DataSource Is Nothing Then
                Throw New Exception(Page.GetResourceValue("Err:NoParentRecId", "CMSPro"))
            End If

            ' Set field values in the DataSource from the UI
            Me.DataSource.ContentOwner = recCtl.DataSource.UserId0
            ' Validate the data before saving
            Me.Validate()
            Me.GetUIData()
            ' Only a changed record is written and flags the parent table to reload. The row's own
            ' flags are set either way, so PreRender rebinds it.
            If Me.DataSource.IsAnyValueChanged Then
                ' Save data to the database
                Me.DataSource.Save()
                CType(Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), CMSPro.UI.Controls.ShowUsersPage.ContentSectionsTableControl).DataChanged = True
                CType(Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), CMSPro.UI.Controls.ShowUsersPage.ContentSectionsTableControl).ResetData = True
            End If

            ' Any additional code for saving data goes here.

            Me.DataChanged = True
            Me.ResetData = True

            ' Clearing the checksum lets the next DataBind take the saved record's new value.
            Me.CheckSum = ""


        End Sub

        Public Overridable Sub GetUIData()
            ' Any code for getting data from the UI and putting it into the
            ' datasource goes here.

        End Sub

        Public Overridable Function CreateWhereClause() As BaseClasses.Data.WhereClause
            CreateWhereClause = Nothing
            ' This CreateWhereClause is used for loading a datasource when
            ' there is no preset filter for this control.
            ' It is used in LoadMultipleData to load the datasource
            ' and in GetSelectedRecordID to create a where clause for the update and delete
            ' methods.

            ' In the Row class, the Where Clause is always based on the assumption that
            ' a single record from the table are selected.

            ' Please auto-generate this function again if the Primary Key was
            ' changed.

        End Function

        Public Overridable Sub Validate()
            ' Add custom validation in this file.
        End Sub

        Public Overridable Sub Delete()
            ' A new row has no stored record, so there is nothing to delete.
            If Me.IsNewRecord Then
                ' Do nothing
                Return
            End If


            ' The key comes from RecordUniqueId in view state, not from DataSource.
            Dim pkValue As BaseClasses.Data.KeyValue = BaseClasses.Data.KeyValue.XmlToKey(Me.RecordUniqueId)

            BaseContentSectionsTable.DeleteRecord(pkValue)

            ' These flags make the parent table reload its rows without the deleted one.
            CType(Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), CMSPro.UI.Controls.ShowUsersPage.ContentSectionsTableControl).DataChanged = True
            CType(Utils.MiscUtils.GetParentControlObject(Me, "ContentSectionsTableControl"), CMSPro.UI.Controls.ShowUsersPage.ContentSectionsTableControl).ResetData = True
        End Sub

        ''' <summary>
        ''' Rebinds only when the page has no error and the data changed, was reset or the page was
        ''' refreshed. Load errors are shown as a script alert rather than thrown, and the
        ''' transaction always ends in Finally.
        ''' </summary>
        Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
            Try
                Utils.DbUtils.StartTransaction()
                If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
                    ' Update ViewState for the primary keys for the DataSource, if its Parent is a DataGrid or a Repeater
                    ' This is so that the correct record is updated on Postback event for
                    ' controls like LinkButton/Button inside the grid or repeater

                    'Load the data from the database into the DataSource

                    Me.LoadData()
                    Me.DataBind()


                End If

            Catch ex As Exception
                Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Finally
                Utils.DbUtils.EndTransaction()
            End Try
        End Sub

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)

            ' Blank restored values leave the current IsNewRecord and CheckSum in place.
            Dim isNewRecordText As String = CType(ViewState("IsNewRecord"), String)
            If isNewRecordText IsNot Nothing AndAlso isNewRecordText.Trim() <> "" Then
                Me.IsNewRecord = Boolean.Parse(isNewRecordText)
            End If
            Dim myCheckSum As String = CType(ViewState("CheckSum"), String)
            If myCheckSum IsNot Nothing AndAlso myCheckSum.Trim() <> "" Then
                Me.CheckSum = myCheckSum
            End If
        End Sub

        Protected Overrides Function SaveViewState() As Object
            ' Written before the base call so both values are part of the saved state.
            ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
            ViewState("CheckSum") = Me.CheckSum

            Return MyBase.SaveViewState()
        End Function




        ' event handler for the Filter the table by foreign key Click event
        Public Overridable Sub ProjectID1_Click(ByVal sender As Object, ByVal args As EventArgs)
            ' Load the data from the database into the DataSource.
            ' LoadData makes the connection to the database and retrieves the data for the
            ' given primary key from the database and fills the DataSource object
            Dim url, urlarg As String
            Dim criteria As String = Nothing
            Dim isValid As Boolean = True
            ' The placeholder is prefixed ContentSectionsTableControlRow, so the row fills it only
            ' when that matches its ID with any leading underscore dropped. The page gets a second
            ' pass at the URL afterwards.
            Dim navigateUrl As String = "../Projects/ShowProjectsPage.aspx?Projects={ContentSectionsTableControlRow:FK:FK_ContentSections_Projects}"
            url = Nothing
            urlarg = Nothing
            'Localization.
            If True Then
                Try
                    BaseClasses.Utils.DbUtils.StartTransaction()
                    ' Throws when the row's record cannot be found. The error is shown as an alert
                    ' and no redirect happens.
                    navigateUrl = Me.ModifyRedirectUrl(navigateUrl, "", False)
                    navigateUrl = Page.ModifyRedirectUrl(navigateUrl, "", False)
                    Page.CommitTransaction(sender)
                Catch ex As Exception
                    Page.RollBackTransaction(sender)
                    isValid = False
                    Me.Page.ErrorOnPage = True

                    BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
                Finally
                    BaseClasses.Utils.DbUtils.EndTransaction()
                End Try
            End If
            If (isValid) Then
                ' Set before redirecting so the Unload handler saves control values to the
                ' session.
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.Response.Redirect(navigateUrl)
            ElseIf url IsNot Nothing AndAlso Not isValid Then
                Me.Page.ShouldSaveControlsToSession = True
                Me.Page.CloseWindow(True)
            End If


        End Sub


        Public Overridable Property IsNewRecord() As Boolean
            Get
                Return Me._IsNewRecord
            End Get
            Set(ByVal Value As Boolean)
                Me._IsNewRecord = Value
            End Set
        End Property
        Private _IsNewRecord As Boolean


        Public Overridable Property DataChanged() As Boolean
            Get
                Return Me._DataChanged
            End Get
            Set(ByVal Value As Boolean)
                Me._DataChanged = Value
            End Set
        End Property
        Private _DataChanged As Boolean


        Public Overridable Property ResetData() As Boolean
            Get
                Return Me._ResetData
            End Get
            Set(ByVal Value As Boolean)
                Me._ResetData = Value
            End Set
        End Property
        Private _ResetData As Boolean

        ''' <summary>
        ''' Kept in view state so the row's record key survives postbacks.
        ''' </summary>
        Public Property RecordUniqueId() As String
            Get
                Return CType(Me.ViewState("BaseContentSectionsTableControlRow_Rec"), String)
            End Get
            Set(ByVal Value As String)
                Me.ViewState("BaseContentSectionsTableControlRow_Rec") = Value
            End Set
        End Property
        Public Property DataSource() As ContentSectionsRecord
            Get
                Return Me._DataSource
            End Get
            Set(ByVal Value As ContentSectionsRecord)
                Me._DataSource = Value
            End Set
        End Property
        Private _DataSource As ContentSectionsRecord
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
            Set(ByVal Value As Integer)
                Me._TotalPages = Value
            End Set
        End Property
        Private _TotalPages As Integer

        Public Property PageIndex() As Integer
            Get
                Return Me._PageIndex
            End Get

            Set(ByVal Value As Integer)
                Me._PageIndex = Value
            End Set
        End Property
        Private _PageIndex As Integer

        Public Property DisplayLastPage() As Boolean
            Get
                Return Me._DisplayLastPage
            End Get
            Set(ByVal Value As Boolean)
                Me._DisplayLastPage = Value
            End Set
        End Property
        Private _DisplayLastPage As Boolean
        ' Basic Record Properties.


        ' Property for controls in the inherited class ContentSectionsTableControlRow
        Public ReadOnly Property ProjectID1() As System.Web.UI.WebControls.LinkButton
            Get
                ' Each access searches the child controls by ID; nothing is cached.
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "ProjectID1"), System.Web.UI.WebControls.LinkButton)
            End Get
        End Property
        Public ReadOnly Property SectionName() As System.Web.UI.WebControls.Literal
            Get
                Return CType(Utils.MiscUtils.FindControlRecursively(Me, "SectionName"), System.Web.UI.WebControls.Literal)
            End Get
        End Property

        ''' <summary>
        ''' A record lookup failure is swallowed, but a URL that holds any "{" then throws. A URL
        ''' without placeholders passes through with no record.
        ''' </summary>
        Public Overrides Function ModifyRedirectUrl(ByVal url As String, ByVal arg As String, ByVal bEncrypt As Boolean) As String
            Dim rec As ContentSectionsRecord = Nothing
            Try
                rec = Me.GetRecord()
            Catch
            End Try
            If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
                ' Localization.
                Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
            End If


            Return Me.ModifyRedirectUrl(url, arg, rec, bEncrypt)
        End Function

        ''' <summary>
        ''' Uses the bound DataSource first, then reloads by RecordUniqueId, and otherwise throws.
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
        ''' Hides Control.Page with a BaseApplicationPage cast, so hosting this row on any other
        ''' page type fails on access.
        ''' </summary>
        Public ReadOnly Property Page() As BaseApplicationPage
            Get
                Return CType(MyBase.Page, BaseApplicationPage)
            End Get
        End Property


    End Class

End Namespace
