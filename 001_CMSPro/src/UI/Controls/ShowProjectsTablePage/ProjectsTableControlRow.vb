Option Strict Off
Imports System.Web
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports CMSPro.Business
Imports CMSPro.UI

Namespace UI.Controls.ShowProjectsTablePage

 
Public Class ProjectsTableControlRow
        Inherits CMSPro.UI.Controls.ShowProjectsTablePage.BaseProjectsTableControlRow
End Class

 
Public Class ProjectsTableControl
        Inherits CMSPro.UI.Controls.ShowProjectsTablePage.BaseProjectsTableControl
End Class

 
Public Class BaseProjectsTableControlRow
        Inherits CMSPro.UI.BaseApplicationRecordControl

		Protected Overridable Sub Control_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
			AddHandler Me.ProjectsRowDeleteButton.Click, AddressOf Me.ProjectsRowDeleteButton_Click

			AddHandler Me.ProjectsRowEditButton.Click, AddressOf Me.ProjectsRowEditButton_Click

			AddHandler Me.ProjectsRowViewButton.Click, AddressOf Me.ProjectsRowViewButton_Click

        End Sub

		Protected Overridable Sub Control_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
					Handles MyBase.Load
			'To customize, override this method in ProjectsTableControlRow.
			Me.Page.Authorize(Me.ProjectsRowDeleteButton, "1")
			' Returning false from confirm cancels the postback, so the delete only runs after the
			' user agrees.
			Me.ProjectsRowDeleteButton.Attributes.Add("onClick", "return (confirm('" + _
				Me.Page.GetResourceValue("DeleteRecordConfirm", "CMSPro") + "'));")

		End Sub

		Public Overridable Sub LoadData()
			' A missing or blank key gives an unsaved blank record, which DataBind then marks as
			' new because it is not created.
			If Not Me.RecordUniqueId  Is Nothing AndAlso _
					Me.RecordUniqueId.Trim <> "" Then
				Me.DataSource = BaseProjectsTable.GetRecord(Me.RecordUniqueId, True)
			Else
				Me.DataSource = New ProjectsRecord()

				
			End If
		End Sub

		Public Overrides Sub DataBind()
			'The DataBind method binds the user interface controls to the values
			'from the record that are to be displayed for this row. 
			'To customize the binding of data from the database record to the user interface controls
			'on the Web page, override the DataBind method in the ProjectsTableControlRow.
			' 
			' The first line of this method calls the DataBind method in the
			'base class (i.e. BaseProjectsTableControlRow.DataBind). This must be called
			'before any of your code. 
			' 
			'To Customize, override this method in ProjectsTableControlRow.
			MyBase.DataBind()

			'Make sure that the DataSource is initialized.
			If Me.DataSource Is Nothing Then
				Return
			End If


			' The checksum is captured only while it is empty. The value from the first bind, kept
			' in ViewState, survives later rebinds, so SaveData compares against the record as it
			' was first shown.
			If Not Me.DataSource.GetCheckSumValue() Is Nothing Then
                If Me.CheckSum Is Nothing OrElse Me.CheckSum.Trim = "" Then
                    Me.CheckSum = Me.DataSource.GetCheckSumValue().Value
                End If
			End If

            If Me.DataSource.ProjectNameSpecified Then

                Dim formattedValue As String = Me.DataSource.Format(BaseProjectsTable.ProjectName)

                ' Truncation counts characters of the HTML-encoded text, so an entity such as
                ' "&amp;" counts as five. A 120-character encoded name shows its first 100
                ' characters plus "...". A name of exactly 100 characters is shown whole.
                formattedValue = System.Web.HttpUtility.HtmlEncode(formattedValue)

                If Not formattedValue Is Nothing Then
                    Dim stringLength As Integer = formattedValue.Length
                    ' The result is capped at 100; only a longer encoded text is cut below.
                    If stringLength > 100 Then stringLength = 100

                    If Len(formattedValue) > 100 Then
                        formattedValue = NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, stringLength))
                        formattedValue = formattedValue + "..."
                    End If

                End If

                Me.ProjectName.Text = formattedValue

            Else
                ' When the field is not specified, the column's formatted default value is shown.
                Me.ProjectName.Text = BaseProjectsTable.ProjectName.Format(BaseProjectsTable.ProjectName.DefaultValue)
            End If

            ' If the value is Nothing or Empty, set to HTML Space so the HTML cell
            ' is displayed properly
            If Me.ProjectName.Text Is Nothing OrElse Me.ProjectName.Text.Trim = "" Then
                Me.ProjectName.Text = "&nbsp;"
            End If

            If Me.DataSource.ProjectURLSpecified Then

                Dim formattedValue As String = Me.DataSource.Format(BaseProjectsTable.ProjectURL)

                formattedValue = System.Web.HttpUtility.HtmlEncode(formattedValue)

                If Not formattedValue Is Nothing Then
                    Dim length As Integer

                    Dim maxLength As Integer = 100
                    length = formattedValue.Length
                    If length > 100 Then length = 100
                    Dim valueIsCut As Boolean = Len(formattedValue) > maxLength

                    If formattedValue.Length >= maxLength Then 
                        ' Long URLs become a link whose hover popup fetches the full ProjectURL
                        ' value by record ID. The ID sits inside a script string that is itself
                        ' evaluated later, so it passes through two levels of JavaScript string
                        ' escaping; each backslash is written as four, which ends up as one.
                        formattedValue = "<a OnClick = 'gPersist=true;' OnMouseOut='detailRolloverPopupClose();'OnMouseOver='SaveMousePosition(event); delayRolloverPopup(""PageMethods.GetRecordFieldValue(\""CMSPro.Business.ProjectsTable, App_Code\"",\""" & Me.DataSource.GetID.ToString().Replace("\", "\\\\") & "\"", \""ProjectURL\"", \""Project URL\"", false, 200, 300, true, PopupDisplayWindowCallBackWith20);"", 500);'>" & NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, length))
                        If valueIsCut Then
                            formattedValue = formattedValue + "...</a>"
                        Else
                            formattedValue = formattedValue + "</a>"
                        End If
                    ElseIf length = 100 Then 
                        formattedValue = NetUtils.EncodeStringForHtmlDisplay(formattedValue.Substring(0, length))
                        formattedValue = formattedValue + "..."
                    End If

                End If

                Me.ProjectURL.Text = formattedValue

            Else
                Me.ProjectURL.Text = BaseProjectsTable.ProjectURL.Format(BaseProjectsTable.ProjectURL.DefaultValue)
            End If

            ' If the value is Nothing or Empty, set to HTML Space so the HTML cell
            ' is displayed properly
            If Me.ProjectURL.Text Is Nothing OrElse Me.ProjectURL.Text.Trim = "" Then
                Me.ProjectURL.Text = "&nbsp;"
            End If

            Me.IsNewRecord = True
            If Me.DataSource.IsCreated Then
                Me.IsNewRecord = False
				' The key is kept as XML in ViewState; LoadData and Delete rebuild the record from
				' it on later postbacks.
				Me.RecordUniqueId = Me.DataSource.GetID.ToXmlString()
            End If
		End Sub

		Public Overridable Sub SaveData()
			' Load the data incase the record has been updated
			' after this row has been initialized
			Me.LoadData()

			' Call CheckConcurrency to see if the values has been updated after this row has
			' been initialized 
			If Not Me.DataSource.GetCheckSumValue() Is Nothing AndAlso Not Me.CheckSum Is Nothing AndAlso Me.CheckSum <> Me.DataSource.GetCheckSumValue().Value Then
				Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
			End If

			' Call Validate on every column
			Me.Validate

			GetUIData()

			' The record is saved only if a value changed. The flags on the parent table and this
			' row make PreRender reload and rebind.
			If Me.DataSource.IsAnyValueChanged Then
				Me.DataSource.Save
				CType(Utils.MiscUtils.GetParentControlObject(Me, "ProjectsTableControl"), ProjectsTableControl).DataChanged = True
				CType(Utils.MiscUtils.GetParentControlObject(Me, "ProjectsTableControl"), ProjectsTableControl).ResetData = True
			End If

			Me.DataChanged = True
			Me.ResetData = True
			' Clearing the checksum lets the next DataBind capture the checksum of the record just
			' saved.
			Me.CheckSum = ""
		End Sub

		Public Overridable Sub GetUIData()

            ' By default, we do not load any data from the user interface.
            ' The auto-generated code depends exclusively upon the databinder.
            ' Override this method in the ProjectsTableControlRow to put in your custom 
            ' logic.
		End Sub

		Public Overridable Function CreateWhereClause() As WhereClause
            'To customize, override this method in ProjectsTableControlRow.
			Return Nothing
		End Function

		Public Overridable Sub Validate()
			' To customize, override this method in ProjectsTableControlRow.
      
		End Sub

		Public Overridable Sub Delete()

			' A new record was never saved, so there is nothing to delete.
			If Me.IsNewRecord Then
				Return
			End If

			Dim pkValue As KeyValue = KeyValue.XmlToKey(RecordUniqueId)
			BaseProjectsTable.DeleteRecord(pkValue)

			CType(Utils.MiscUtils.GetParentControlObject(Me, "ProjectsTableControl"), ProjectsTableControl).DataChanged = True
			CType(Utils.MiscUtils.GetParentControlObject(Me, "ProjectsTableControl"), ProjectsTableControl).ResetData = True

		End Sub

		Private Sub Control_PreRender(sender As Object, e As System.EventArgs) Handles MyBase.PreRender
			Try
				DbUtils.StartTransaction
				' No rebind after an error, so the error alert is not followed by freshly reloaded
				' data. A rebind happens only on a page refresh or after data changed or was
				' reset.
				If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
					Me.LoadData
					Me.DataBind()
				End If
			Catch ex As Exception
				Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
			Finally
				' EndTransaction is in Finally, so the transaction is closed even when loading or
				' binding throws.
				DbUtils.EndTransaction
			End Try
		End Sub

		Protected Overrides Sub LoadViewState(ByVal savedState As Object)
			MyBase.LoadViewState(savedState)
		
			' IsNewRecord is kept as a string. When it is absent the property keeps its default of
			' true.
			Dim isNewRecordState As String = CType(ViewState("IsNewRecord"), String)
			If Not isNewRecordState Is Nothing AndAlso isNewRecordState.Trim <> "" Then
				Me.IsNewRecord = Boolean.Parse(isNewRecordState)
			End If
			
			Dim onEditStateCheckSum As String = CType(ViewState("CheckSum"), String)
			' A blank checksum is not restored, so CheckSum stays Nothing and DataBind captures a
			' new one.
			If Not onEditStateCheckSum Is Nothing AndAlso onEditStateCheckSum.Trim <> "" Then
				Me.CheckSum = onEditStateCheckSum
			End If
			
		End Sub
		
		Protected Overrides Function SaveViewState() As Object
		
			' These values are written before the base call so they are part of the state it
			' saves.
			ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
			ViewState("CheckSum") = Me.CheckSum
			Return MyBase.SaveViewState()
		End Function

		Public Overridable Sub ProjectsRowDeleteButton_Click(sender As Object, args As System.Web.UI.ImageClickEventArgs)
		
			Try 

				DbUtils.StartTransaction

				' A refreshed page resubmits the same postback, and skipping it keeps the delete
				' from running twice.
				If Not Me.Page.IsPageRefresh Then

					Me.Delete
				End If

				' Commit the Transaction
				
				Me.Page.CommitTransaction(sender)

			Catch ex As Exception

				' Cancel the transaction
		
				Me.Page.RollBackTransaction(sender)
				' This flag stops PreRender from reloading the row after the failed action.
				Me.Page.ErrorOnPage = True

				Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
			Finally
		
				DbUtils.EndTransaction
			End Try

		End Sub

		Public Overridable Sub ProjectsRowEditButton_Click(sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
			Dim url As String = "../Projects/EditProjectsPage.aspx?Projects={PK}"

			Dim shouldRedirect As Boolean = True
			Dim nextPageName As String = Nothing

	Dim targetMode As String = Nothing
	Dim formatType As String = Nothing

			Dim modeId As String = Nothing

			
			Try 
	
				DbUtils.StartTransaction

				
			' This fills the {PK} placeholder from the record. If no record is available it
			' throws, and the handler then neither redirects nor closes the window.
			url = Me.ModifyRedirectUrl(url, "",False)
			url = Me.Page.ModifyRedirectUrl(url, "",False)

				' Commit the Transaction 
		
				Me.Page.CommitTransaction(sender)
			 
			Catch ex As Exception

				' Cancel the transaction 
		
				Me.Page.RollBackTransaction(sender)
				shouldRedirect = False
				Me.Page.ErrorOnPage = True

				Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
			Finally
		
				DbUtils.EndTransaction
			End Try
			
			' The redirect stays outside the Try. Response.Redirect(url) ends the response by
			' throwing ThreadAbortException, which the Catch above would otherwise treat as a
			' failure and roll back.
			If shouldRedirect Then
					Me.Page.ShouldSaveControlsToSession = True
					Me.Page.Response.Redirect(url)
			
			ElseIf Not nextPageName Is Nothing AndAlso Not shouldRedirect Then

				Me.Page.ShouldSaveControlsToSession = True
				Me.Page.CloseWindow(True)
				
			End If

		End Sub
		
		Public Overridable Sub ProjectsRowViewButton_Click(sender As Object, ByVal args As System.Web.UI.ImageClickEventArgs)
			Dim url As String = "../Projects/ShowProjectsPage.aspx?Projects={PK}"

			Dim shouldRedirect As Boolean = True
			Dim nextPageName As String = Nothing

	Dim targetMode As String = Nothing
	Dim formatType As String = Nothing

			Dim modeId As String = Nothing

			
			Try 
	
				DbUtils.StartTransaction

				
			url = Me.ModifyRedirectUrl(url, "",False)
			url = Me.Page.ModifyRedirectUrl(url, "",False)

				' Commit the Transaction 
		
				Me.Page.CommitTransaction(sender)
			 
			Catch ex As Exception

				' Cancel the transaction 
		
				Me.Page.RollBackTransaction(sender)
				shouldRedirect = False
				Me.Page.ErrorOnPage = True

				Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
			Finally
		
				DbUtils.EndTransaction
			End Try
			
			' The redirect stays outside the Try for the same reason as in the edit handler.
			If shouldRedirect Then
					Me.Page.ShouldSaveControlsToSession = True
					Me.Page.Response.Redirect(url)
			
			ElseIf Not nextPageName Is Nothing AndAlso Not shouldRedirect Then

				Me.Page.ShouldSaveControlsToSession = True
				Me.Page.CloseWindow(True)
				
			End If

		End Sub
		
		' Create Getters and Setters for properties.


		Public Overridable Property IsNewRecord As Boolean = true

		Public Overridable Property DataChanged As Boolean = False

		Public Overridable Property ResetData As Boolean = False
        ''' <summary>
        ''' Uniquely identifies the Record related to this Control.
        ''' </summary>
        ''' <value></value>
        ''' <remarks>RecordUniqueId is can be persisted in ViewState, and so is available
        ''' across round-trips to the web server.</remarks>
        Public Property RecordUniqueId() As String
            Get
                ' Kept in ViewState, so the key survives postbacks without reloading the list.
                Return CType(Me.ViewState("BaseProjectsTableControlRow_Rec"), String)
            End Get
            Set(ByVal value As String)
                Me.ViewState("BaseProjectsTableControlRow_Rec") = value
            End Set
        End Property

		Public Property DataSource() As ProjectsRecord
			Get
				Return Me._DataSource
			End Get
			Set(ByVal value As ProjectsRecord)
				Me._DataSource = value
			End Set
		End Property
		Private _DataSource As ProjectsRecord

		Private _checkSum As String
		Public Overridable Property CheckSum() As String
			Get
				return(Me._checkSum)
			End Get
			Set
				Me._checkSum = Value
			End Set
		End Property

	
		Public Property TotalPages() As Integer
			Get
				Return Me._TotalPages
			End Get
			Set(value As Integer)
				Me._TotalPages = Value
			End Set
		End Property
		Private _TotalPages As Integer
	 
		Public Property PageIndex() As Integer
			Get
				Return Me._PageIndex
			End Get
			Set(value As Integer)
				Me._PageIndex = Value
			End Set
		End Property
		Private _PageIndex As Integer
	 
		Public Property DisplayLastPage() As Boolean
			Get
				Return Me._DisplayLastPage
			End Get
			Set(value As Boolean)
				Me._DisplayLastPage = Value
			End Set
		End Property
		Private _DisplayLastPage As Boolean
	
		Public ReadOnly Property ProjectName() As System.Web.UI.WebControls.Literal
			Get
				' The control is looked up by ID on every access.
				Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectName"), System.Web.UI.WebControls.Literal)
			End Get
		End Property

		Public ReadOnly Property ProjectsRowDeleteButton() As System.Web.UI.WebControls.ImageButton
			Get
				Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectsRowDeleteButton"), System.Web.UI.WebControls.ImageButton)
			End Get
		End Property

		Public ReadOnly Property ProjectsRowEditButton() As System.Web.UI.WebControls.ImageButton
			Get
				Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectsRowEditButton"), System.Web.UI.WebControls.ImageButton)
			End Get
		End Property

		Public ReadOnly Property ProjectsRowViewButton() As System.Web.UI.WebControls.ImageButton
			Get
				Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectsRowViewButton"), System.Web.UI.WebControls.ImageButton)
			End Get
		End Property

		Public ReadOnly Property ProjectURL() As System.Web.UI.WebControls.Literal
			Get
				Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectURL"), System.Web.UI.WebControls.Literal)
			End Get
		End Property

		
		Public Overrides Function ModifyRedirectUrl(url As String, arg As String, ByVal bEncrypt As Boolean) As String
		
			Dim rec As ProjectsRecord = Nothing
			
			' Any failure to get the record is ignored here. It only becomes an error below, when
			' the URL has placeholders that need the record.
			Try
			rec = GetRecord()
					Catch ex As Exception
			End Try
			
			If rec Is Nothing AndAlso url.IndexOf("{") >= 0 Then
				' Localization.
				Throw new Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
			End If
			
			return ModifyRedirectUrl (url, arg, rec, bEncrypt)
		End Function
		
		''' <summary>
		''' This returns the bound record first, or else loads it by RecordUniqueId. It throws when
		''' neither is available.
		''' </summary>
		Public Function GetRecord() As ProjectsRecord

			' There is no current record.  Either this is a new record, or the record hasn't been
			' loaded yet.  Attempt to load from the RecordUniqueId.
			If Not Me.DataSource Is Nothing Then
				Return Me.DataSource
			ElseIf Not Me.RecordUniqueId Is Nothing Then 
	
				Return BaseProjectsTable.GetRecord(Me.RecordUniqueId, True)
			Else
				Throw New Exception(Me.Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
			End If

		End Function

		Public ReadOnly Property Page() As CMSPro.UI.BaseApplicationPage
			Get
				Return CType(MyBase.Page, CMSPro.UI.BaseApplicationPage)
			End Get
		End Property

End Class

End Namespace
