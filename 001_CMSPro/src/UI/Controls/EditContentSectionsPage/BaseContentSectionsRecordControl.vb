#Region "Namespaces"

Imports System
Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Web.UI.WebControls
Imports System.Collections
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports AjaxControlToolkit

Imports CMSPro.Business
Imports CMSPro.UI
Imports CMSPro.UI.Controls.EditContentSectionsPage

#End Region

Namespace UI.Controls.EditContentSectionsPage


'
' Base control class for the ContentSectionsRecordControl control.
'
Public Class BaseContentSectionsRecordControl
	Inherits BaseApplicationRecordControl

#Region "Section 1: Do not modify this section."

	Protected Overridable Sub Control_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
		Dim qs As System.Web.UI.AttributeCollection
		Dim url As String

		' Setup the add record links and the dropdown events.
		qs = Me.ContentOwnerAddRecordLink.Attributes
		url = qs("RedirectUrl")
		qs("RedirectUrl") = url & "?Target=" & Me.ContentOwner.UniqueID & "&DFKA=fullname"
		' Returning false from the script keeps the button from posting back. The popup URL
		' carries the drop-down's UniqueID as Target.
		Me.ContentOwnerAddRecordLink.Attributes("onClick") = "window.open('" & Me.ContentOwnerAddRecordLink.Attributes("RedirectUrl") & "','_blank', 'width=900, height=700, resizable, scrollbars, modal=yes'); return false;"
		AddHandler ContentOwnerAddRecordLink.Click, AddressOf ContentOwnerAddRecordLink_Click
		qs = Me.ProjectIDAddRecordLink.Attributes
		url = qs("RedirectUrl")
		qs("RedirectUrl") = url & "?Target=" & Me.ProjectID.UniqueID & "&DFKA=ProjectName"
		Me.ProjectIDAddRecordLink.Attributes("onClick") = "window.open('" & Me.ProjectIDAddRecordLink.Attributes("RedirectUrl") & "','_blank', 'width=900, height=700, resizable, scrollbars, modal=yes'); return false;"
		AddHandler ProjectIDAddRecordLink.Click, AddressOf ProjectIDAddRecordLink_Click
		AddHandler ContentOwner.SelectedIndexChanged, AddressOf ContentOwner_SelectedIndexChanged

	End Sub

#End Region



#Region "Section 2: Do not modify this section."

	Protected Overridable Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

	End Sub

#End Region



#Region "Loading Data"

	Public Overridable Sub LoadData()
		' The Page should set the RecordUniqueId property before calling LoadData.
		' RecordUniqueId is specified in the URL of the page that is calling this page, and is used to 
		' retrieve the pre-selected record from ContentSections table.
		If ((Not (Me.RecordUniqueId) Is Nothing) AndAlso (Not (Me.RecordUniqueId.Trim = ""))) Then
			' A key set by the page takes precedence, and the query string is then not read.
			DataSource = ContentSectionsTable.GetRecord(Me.RecordUniqueId, True)
			Return

		End If

		' If the code has reached this point, this means that no information has been passed 
		' from the previous page either thru the query parameters or thru session.  
		' So now this page operates stand-alone.
		'
		' The RecordControl will have a where clause to use.
		Dim wc As WhereClause = CreateWhereClause

		' Make sure there is a where clause.
		If (wc Is Nothing OrElse Not wc.RunQuery) Then
			' If no where clause is available, display a new empty record.
			DataSource = New ContentSectionsRecord()
			Return
		End If

		' At most two records are fetched and only the first is used. Getting none raises an
		' error.
		Dim recList() As ContentSectionsRecord = ContentSectionsTable.GetRecords(wc, Nothing, 0, 2)
		If (recList.Length = 0) Then
			Throw New Exception(Page.GetResourceValue("Err:NoRecRetrieved", "CMSPro"))
		End If

		' Retrieve record again, but specify the values for the columns used in the query.
		' This seems redundant, however, the extra columns are needed in case the data 
		' on this control is saved to the session.
		'

		DataSource = ContentSectionsTable.GetRecord(recList(0).GetID.ToXmlString, True)
	End Sub

	Public Overrides Sub DataBind()
		' The DataBind method binds the user interface controls to the values from the DataSource.
		MyBase.DataBind()

		' Make sure that the DataSource is initialized.
		If DataSource Is Nothing Then
			Return
		End If

		Dim fvalue As String
		Dim flen As Integer
		' For each field, check to see if a value is specified.  If a value is specified,  
		' then format the value for display.  If no value is specified, use the default value (formatted).

		If (Not DataSource.GetCheckSumValue Is Nothing) Then
			' The checksum is only set when empty. The value captured on display survives
			' postbacks through view state, until a reload in PreRender clears it.
			If (Me.CheckSum Is Nothing OrElse (Me.CheckSum.Trim = "")) Then
				Me.CheckSum = DataSource.GetCheckSumValue.Value
			End If
		End If

		' ContentOwner
		If DataSource.ContentOwnerSpecified Then

			' At most 100 users are listed.
			Me.PopulateContentOwnerDropDownList(DataSource.ContentOwner.ToString(), 100)

		Else

			If Not DataSource.IsCreated Then

				' A new record shows the column default. A stored record without an owner shows no
				' owner selected.
				Me.PopulateContentOwnerDropDownList(CType(ContentSectionsTable.ContentOwner, BaseColumn).DefaultValue, 100)

			Else

				Me.PopulateContentOwnerDropDownList(Nothing, 100)

			End If

		End If


		' ProjectID
		If DataSource.ProjectIDSpecified Then

			fvalue = DataSource.Format(ContentSectionsTable.ProjectID)
			' Format this text for display.
			fvalue = System.Web.HttpUtility.HtmlEncode(fvalue)
			If fvalue IsNot Nothing Then
				flen = fvalue.Length
				If flen > 100 Then		' Display atmost 100 characters only.
					flen = 100
				End If
				' Only text longer than 100 characters is cut and gets "..."; text of exactly 100
				' is shown whole. The length counted is that of the HTML-encoded text, where "&"
				' already takes 5 characters.
				If Len(fvalue) > 100 Then
					fvalue = NetUtils.EncodeStringForHtmlDisplay(fvalue.Substring(0, flen))
					fvalue = fvalue & "..."
				End If
			End If
			Me.ProjectID.Text = fvalue

		Else

			Me.ProjectID.Text = CType(ContentSectionsTable.ProjectID, BaseColumn).Format(CType(ContentSectionsTable.ProjectID, BaseColumn).DefaultValue)

		End If


		' SectionName
		If DataSource.SectionNameSpecified Then

			fvalue = DataSource.Format(ContentSectionsTable.SectionName)

			Me.SectionName.Text = fvalue

		Else

			Me.SectionName.Text = CType(ContentSectionsTable.SectionName, BaseColumn).Format(CType(ContentSectionsTable.SectionName, BaseColumn).DefaultValue)

		End If

		' A record that already exists in storage clears IsNewRecord and stores its key. Later
		' postbacks reload it by that key in LoadData, and Delete uses the same key.
		Me.IsNewRecord = True
		If (DataSource.IsCreated) Then
			Me.IsNewRecord = False

			Me.RecordUniqueId = DataSource.GetID.ToXmlString()
		End If

	End Sub

#End Region

#Region "Saving Data"

	' This region has the Save, Validate, and GetUIData methods.

	Public Overridable Sub SaveData()
		' Reloading first puts the current stored row, with its current checksum, into DataSource.
		' The comparison and the save below both work on that fresh copy.
		Me.LoadData()

		' The checksum captured when the record was shown is compared with the one just
		' reloaded. A mismatch means the stored row changed since then, so the save stops before
		' any field is copied. The check is skipped when either checksum is Nothing.
		If Not DataSource.GetCheckSumValue Is Nothing AndAlso Not Me.CheckSum Is Nothing AndAlso (Me.CheckSum <> DataSource.GetCheckSumValue.Value) Then
			Throw New Exception(Page.GetResourceValue("Err:RecChangedByOtherUser", "CMSPro"))
		End If

		Me.Validate
		Me.GetUIData


		' Nothing is written when no field changed, but the flags below are still set so PreRender
		' reloads and rebinds.
		If DataSource.IsAnyValueChanged Then
			DataSource.Save()
		End If

		Me.DataChanged = True
		Me.ResetData = True


		' Clearing the checksum lets the reload in PreRender pick up the saved record's new
		' checksum. Otherwise the next save would compare against the old value and fail.
		Me.CheckSum = ""
	End Sub


	''' <summary>
	''' Only the owner and the section name are read back. ProjectID is a Literal and is never
	''' written to the record here.
	''' </summary>
	Public Overridable Sub GetUIData()

		DataSource.Parse(MiscUtils.GetValueSelectedPageRequest(ContentOwner), CType(ContentSectionsTable.ContentOwner, BaseColumn))
		DataSource.Parse(Me.SectionName.Text, CType(ContentSectionsTable.SectionName, BaseColumn))

	End Sub

	Public Overridable Function CreateWhereClause() As WhereClause

		' The inner filter on the shared table instance is cleared so an earlier filter does not
		' narrow this lookup.
		ContentSectionsTable.Instance.InnerFilter = Nothing
		Dim wc As WhereClause = New WhereClause()

		' ContentSectionID
		Dim pkValue As String = Me.Page.Request.QueryString("ContentSections")
		If (pkValue Is Nothing OrElse pkValue.Trim = "") Then
			Throw New Exception(Page.GetResourceValue("Err:UrlParamMissing", "CMSPro").Replace("{URL}", "ContentSections"))
		End If

		' The raw parameter value is also kept in session under "SelectedID".
		HttpContext.Current.Session("SelectedID") = pkValue

		' The parameter may be an XML-encoded key or a plain ID value. Both end up as an equality
		' test on ContentSectionID.
		If KeyValue.IsXmlKey(pkValue) Then
			Dim pkValueKey As KeyValue = KeyValue.XmlToKey(pkValue)
			wc.iAND(ContentSectionsTable.ContentSectionID, BaseFilter.ComparisonOperator.EqualsTo, pkValueKey.GetColumnValue(ContentSectionsTable.ContentSectionID).ToString())
		Else
			wc.iAND(ContentSectionsTable.ContentSectionID, BaseFilter.ComparisonOperator.EqualsTo, pkValue)
		End If

		Return wc

	End Function

	''' <summary>
	''' This overload always returns an empty where clause, and none of its arguments narrow it.
	''' </summary>
	Public Overridable Function CreateWhereClause(searchText As String, fromSearchControl As String, AutoTypeAheadSearch As String, AutoTypeAheadWordSeparators As String) As WhereClause
		ContentSectionsTable.Instance.InnerFilter = Nothing
		Dim wc As WhereClause = New WhereClause()

		Dim appRelativeVirtualPath As String = CStr(HttpContext.Current.Session("AppRelatvieVirtualPath"))

		Return wc

	End Function

	Public Overridable Function FormatSuggestions(prefixText As String, resultItem As String, columnLength As Int32, AutoTypeAheadDisplayFoundText As String, autoTypeAheadSearch As String, AutoTypeAheadWordSeparators As String, resultList As ArrayList) As Boolean
		Dim replaceWordStartIndex As Integer = StringUtils.InvariantLCase(resultItem).IndexOf(StringUtils.InvariantLCase(prefixText))
		Dim result As String = ""
		Dim isWordMatch As Boolean = False
		Dim returnValue As Boolean = False
		' In word-start mode, a match not at index 0 counts only when it follows a match of
		' AutoTypeAheadWordSeparators. replaceWordStartIndex then moves to that match.
		If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("wordsstartingwithsearchstring") And replaceWordStartIndex <> 0 Then
			Dim wordStartRegex As Regex = New Regex(AutoTypeAheadWordSeparators & System.Text.RegularExpressions.Regex.Escape(prefixText), RegexOptions.IgnoreCase)
			If wordStartRegex.IsMatch(resultItem) Then
				replaceWordStartIndex = wordStartRegex.Match(resultItem).Index
				isWordMatch = True
			End If
			If resultItem.Chars(replaceWordStartIndex).ToString() <> " " Then
				Dim wordRunRegex As Regex = New Regex("\S*" & AutoTypeAheadWordSeparators & System.Text.RegularExpressions.Regex.Escape(prefixText), RegexOptions.IgnoreCase)
				If wordRunRegex.IsMatch(resultItem) Then
					replaceWordStartIndex = wordRunRegex.Match(resultItem).Index
					isWordMatch = True
				End If
			End If
		End If
		' Items not matched at the start, at a word start or in anywhere mode add nothing, and the
		' function returns False.
		If (replaceWordStartIndex = 0) Or (isWordMatch) Or StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then

			Dim endIndex, beginIndex, startIndex As Integer

			If StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atbeginningofmatchedstring") Then
				Dim regexWordStart As Regex = New Regex("\S*" & System.Text.RegularExpressions.Regex.Escape(prefixText), RegexOptions.IgnoreCase)
				If StringUtils.InvariantLCase(autoTypeAheadSearch).Equals("anywhereinstring") Then
					If regexWordStart.IsMatch(resultItem) Then
						replaceWordStartIndex = regexWordStart.Match(resultItem).Index
						isWordMatch = True
					End If
				End If
				If Len(resultItem) - replaceWordStartIndex <= columnLength Then
					If replaceWordStartIndex = 0 Then
						result = resultItem
					Else
						result = "..." & resultItem.Substring(replaceWordStartIndex, Len(resultItem) - replaceWordStartIndex)
					End If
				Else
					If replaceWordStartIndex = 0 Then
						result = resultItem.Substring(replaceWordStartIndex, columnLength - 3) & "..."
					Else
						' Example: "Annual Report Summary" with prefix "rep" and columnLength 10
						' matches at index 7 with 14 characters left. The result is "..." plus 4
						' characters plus "...", giving "...Repo...", 10 characters in all.
						result = "..." & resultItem.Substring(replaceWordStartIndex, columnLength - 6) & "..."
					End If
				End If
			ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("inmiddleofmatchedstring") Then
				' VB "/" divides as Double and the conversion to Integer rounds half to even, so a
				' columnLength of 11 or 13 both give 6.
				Dim halfColumnLength As Integer = columnLength / 2

				If Len(resultItem) <= columnLength Then
					result = resultItem
				ElseIf (replaceWordStartIndex + Len(prefixText)) = columnLength Then
					result = resultItem.Substring(0, columnLength) & "..."
				ElseIf (Len(resultItem) - replaceWordStartIndex) < halfColumnLength Then
					result = "..." & resultItem.Substring(Len(resultItem) - columnLength, columnLength)
				ElseIf replaceWordStartIndex <= halfColumnLength Then
					result = resultItem.Substring(0, columnLength) & "..."
				Else
					result = "..." & resultItem.Substring(replaceWordStartIndex - halfColumnLength, columnLength) & "..."
				End If

			ElseIf StringUtils.InvariantLCase(AutoTypeAheadDisplayFoundText).Equals("atendofmatchedstring") Then
				' The shown text ends at the first whitespace after the matched text, or at the end
				' of the item, so the matched word is shown whole.
				Dim regexWordStart1 As Regex = New Regex("\s", RegexOptions.IgnoreCase)
				If (regexWordStart1.IsMatch(resultItem, replaceWordStartIndex + Len(prefixText))) Then
					replaceWordStartIndex = regexWordStart1.Match(resultItem, replaceWordStartIndex + Len(prefixText)).Index
				Else
					replaceWordStartIndex = resultItem.Length
				End If
				If replaceWordStartIndex > Len(resultItem) Then
					replaceWordStartIndex = Len(resultItem)
				End If

				If replaceWordStartIndex <= columnLength Then
					If replaceWordStartIndex = Len(resultItem) Then
						result = resultItem.Substring(0, replaceWordStartIndex)
					Else
						result = resultItem.Substring(0, replaceWordStartIndex) & "..."
					End If
				Else
					If replaceWordStartIndex = Len(resultItem) Then
						result = "..." & resultItem.Substring(replaceWordStartIndex - (columnLength - 3), (columnLength - 3))
					Else
						result = "..." & resultItem.Substring(replaceWordStartIndex - (columnLength - 6), (columnLength - 6)) & "..."
					End If
				End If
			End If
			startIndex = result.IndexOf(prefixText, StringComparison.InvariantCultureIgnoreCase)

			' The following two regular expressions match Return Key in various languages in .NET
			Dim regEx As Regex = New Regex("(" + vbCrLf + "|" + vbLf + ")", RegexOptions.IgnoreCase)
			' if the resultString is having a Line possition of \r\n then take a substring of result string from beginning to \r\n or if \n present to \n
			endIndex = -1

			' Only the line holding the match is kept. Text from the first line break after it is
			' cut off, and a trailing "..." marker is kept.
			If (regEx.IsMatch(result, startIndex)) Then
				endIndex = regEx.Match(result, startIndex).Index
			End If

			If (endIndex > -1) Then
				If (result.EndsWith("...")) Then
					result = result.Substring(0, endIndex) + "..."
				Else
					result = result.Substring(0, endIndex)
				End If
			End If

			Dim regEx1 As Regex = New Regex("(" + vbCrLf + "|" + vbLf + ")", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)

			' if the resultString is having a line break before the match, take the substring after it
			beginIndex = -1
			' Scanning right to left from the match finds the nearest line break before it. Text
			' up to and including that break is removed, and a leading "..." is kept.
			If (regEx1.IsMatch(result, startIndex)) Then
				beginIndex = regEx1.Match(result, startIndex).Index
			End If

			If (beginIndex > -1) Then
				If (result.StartsWith("...")) Then
					result = "..." + result.Substring(beginIndex + regEx1.Match(result, startIndex).Length)
				Else
					result = result.Substring(beginIndex + regEx1.Match(result, startIndex).Length)
				End If
			End If

			If result IsNot Nothing Then
				' Duplicates are not added again. True is returned only when a new entry was
				' added.
				If Not resultList.Contains(result) Then
					resultList.Add(result)
					returnValue = True
				End If
			End If
		End If
		Return returnValue
	End Function


#End Region



#Region "Validating"

	Public Overridable Sub Validate()

	End Sub

#End Region

#Region "Deleting Data"

	Public Overridable Sub Delete()
		' A new record has nothing stored, so there is nothing to delete. The key comes from
		' RecordUniqueId, which DataBind sets.
		If Me.IsNewRecord Then
			Return
		End If

		Dim pkValue As KeyValue = KeyValue.XmlToKey(RecordUniqueId)

		ContentSectionsTable.DeleteRecord(pkValue)

	End Sub

#End Region

#Region "Rendering"

	Private Sub Control_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
		Try
			DbUtils.StartTransaction
			' After an error the reload is skipped, so the user's entries stay on the page. Any
			' exception here becomes a script alert, and the transaction is ended in every case.
			If Not Me.Page.ErrorOnPage AndAlso (Me.Page.IsPageRefresh OrElse Me.DataChanged OrElse Me.ResetData) Then
				' The reload shows the stored record, so its checksum is taken again.
				Me.CheckSum = ""
				' Re-load the data and update the web page if necessary.
				Me.LoadData()
				Me.DataBind()
			End If
		Catch ex As Exception
			Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
		Finally
			DbUtils.EndTransaction
		End Try
	End Sub

	Protected Overrides Sub LoadViewState(ByVal savedState As Object)
		MyBase.LoadViewState(savedState)
		Dim isNewRecordStr As String = CStr(Me.ViewState("IsNewRecord"))
		' Empty stored strings are skipped. That leaves IsNewRecord at its default and CheckSum at
		' Nothing, which turns off the check in SaveData.
		If isNewRecordStr IsNot Nothing AndAlso isNewRecordStr.Trim <> "" Then
			Me.IsNewRecord = Boolean.Parse(isNewRecordStr)
		End If
		Dim checkSumStr As String = CStr(Me.ViewState("CheckSum"))
		If checkSumStr IsNot Nothing AndAlso checkSumStr.Trim <> "" Then
			Me.CheckSum = checkSumStr
		End If
	End Sub

	Protected Overrides Function SaveViewState() As Object
		Me.ViewState("IsNewRecord") = Me.IsNewRecord.ToString()
		Me.ViewState("CheckSum") = Me.CheckSum
		Return MyBase.SaveViewState()
	End Function

#End Region

#Region "Setting Properties"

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
	''' <summary>
	''' Kept in view state so the record key survives postbacks.
	''' </summary>
	Public Property RecordUniqueId() As String
		Get
			Return CType(ViewState("BaseContentSectionsRecordControl_Rec"), String)
		End Get
		Set(ByVal value As String)
			ViewState("BaseContentSectionsRecordControl_Rec") = value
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
#End Region

#Region "Member Variables"

	' To customize, override this value in ContentSectionsRecordControl.vb.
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

#End Region

#Region "Controls"

	Public ReadOnly Property ContentOwner() As System.Web.UI.WebControls.DropDownList
		Get
			Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwner"), System.Web.UI.WebControls.DropDownList)
		End Get
	End Property


	Public ReadOnly Property ContentOwnerAddRecordLink() As System.Web.UI.WebControls.ImageButton
		Get
			Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwnerAddRecordLink"), System.Web.UI.WebControls.ImageButton)
		End Get
	End Property


	Public ReadOnly Property ContentOwnerLabel() As System.Web.UI.WebControls.Literal
		Get
			Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentOwnerLabel"), System.Web.UI.WebControls.Literal)
		End Get
	End Property


	Public ReadOnly Property ContentSectionsTitle() As System.Web.UI.WebControls.Literal
		Get
			Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ContentSectionsTitle"), System.Web.UI.WebControls.Literal)
		End Get
	End Property


	Public ReadOnly Property ProjectID() As System.Web.UI.WebControls.Literal
		Get
			Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectID"), System.Web.UI.WebControls.Literal)
		End Get
	End Property


	Public ReadOnly Property ProjectIDAddRecordLink() As System.Web.UI.WebControls.ImageButton
		Get
			Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDAddRecordLink"), System.Web.UI.WebControls.ImageButton)
		End Get
	End Property


	Public ReadOnly Property ProjectIDLabel() As System.Web.UI.WebControls.Literal
		Get
			Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "ProjectIDLabel"), System.Web.UI.WebControls.Literal)
		End Get
	End Property


	Public ReadOnly Property SectionName() As System.Web.UI.WebControls.TextBox
		Get
			Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "SectionName"), System.Web.UI.WebControls.TextBox)
		End Get
	End Property


	Public ReadOnly Property SectionNameLabel() As System.Web.UI.WebControls.Literal
		Get
			Return CType(BaseClasses.Utils.MiscUtils.FindControlRecursively(Me, "SectionNameLabel"), System.Web.UI.WebControls.Literal)
		End Get
	End Property


#End Region

#Region "Helper Properties"

	Public Overrides Function ModifyRedirectUrl(url As String, arg As String, bEncrypt As Boolean) As String
		Dim rec As ContentSectionsRecord = Nothing
		Try
			rec = Me.GetRecord

		Catch vEx As Exception

		End Try
		' Errors reading the record are ignored here. They only matter when the URL holds "{"
		' placeholders that need record values.
		If (rec Is Nothing AndAlso url.IndexOf("{") >= 0) Then
			' Localization.
			Throw New Exception(Page.GetResourceValue("Err:RecDataSrcNotInitialized", "CMSPro"))
		End If
		Return ModifyRedirectUrl(url, arg, rec, bEncrypt)
	End Function

	''' <summary>
	''' Returns the loaded record first, then a fresh read by RecordUniqueId, and throws when
	''' neither is available.
	''' </summary>
	Public Function GetRecord() As ContentSectionsRecord
		If Not Me.DataSource Is Nothing Then
			Return Me.DataSource
		End If

		If Not Me.RecordUniqueId Is Nothing Then
			Return ContentSectionsTable.GetRecord(Me.RecordUniqueId, True)
		End If

		Throw New Exception(Page.GetResourceValue("Err:RetrieveRec", "CMSPro"))
	End Function

	Public ReadOnly Property Page() As BaseApplicationPage
		Get
			Return CType(MyBase.Page, BaseApplicationPage)
		End Get
	End Property

#End Region

#Region "Populate Dropdown Methods"

	'Creates a where clause for the dropdown. By default the clause returned will include all items.
	'When overriding this function you have the option of including additional/fewer items.
	Public Overridable Function CreateWhereClause_ContentOwnerDropDownList() As WhereClause


		Dim wc As WhereClause = New WhereClause()

		Return wc

	End Function

	Protected Overridable Sub PopulateContentOwnerDropDownList(ByVal selectedValue As String, ByVal maxItems As Integer)

		' Setup the WHERE clause.
		Dim wc As WhereClause = Me.CreateWhereClause_ContentOwnerDropDownList()

		' Setup the OrderBy clause.
		Dim orderBy As OrderBy = New OrderBy(False, True)
		' Sorting by full name means the item cap keeps the first users alphabetically.
		orderBy.Add(BaseUsersTable.fullname, OrderByItem.OrderDir.Asc)

		Me.ContentOwner.Items.Clear()

		Dim itemValue As String
		Dim itemText As String
		Dim li As ListItem
		' Retrieve the records and set the display text and field value.
		Dim recList() As UsersRecord = BaseUsersTable.GetRecords(wc, orderBy, 0, maxItems)
		Dim rec As UsersRecord
		For Each rec In recList
			itemValue = Nothing
			itemText = Nothing
			' A user without UserId0 still adds an item, with Nothing as both text and value.
			If rec.UserId0Specified Then
				itemValue = rec.UserId0.ToString()

				itemText = rec.Format(BaseUsersTable.fullname)
			End If

			li = New ListItem(itemText, itemValue)
			Me.ContentOwner.Items.Add(li)
		Next

		' Set the selected value if specified.

		If ((selectedValue IsNot Nothing) AndAlso selectedValue.Trim() <> "") Then
			If Not MiscUtils.SetSelectedValue(Me.ContentOwner, selectedValue) Then
				If Not MiscUtils.SetSelectedValue(Me.ContentOwner, CType(ContentSectionsTable.ContentOwner, BaseColumn).Format(selectedValue)) Then
					Dim val As String = CType(ContentSectionsTable.ContentOwner, BaseColumn).Format(selectedValue)
					Dim item As ListItem = New ListItem(val, selectedValue)
					item.Selected = True
					' If the stored owner is not among the users listed, it is added at the top so
					' the current value still appears and stays selected.
					Me.ContentOwner.Items.Insert(0, item)
				End If
			End If
		End If
		' The prompt entry is inserted last at index 0, so it always sits above any inserted
		' owner.
		Me.ContentOwner.Items.Insert(0, New ListItem(Page.GetResourceValue("Txt:PleaseSelect", "CMSPro"), "--PLEASE_SELECT--"))
	End Sub


#End Region

#Region "AddRecord Link Functions"

	' This function contains the button logic for adding a related user record.
	Public Overridable Sub ContentOwnerAddRecordLink_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)

		Dim redirUrl As String = "../users/AddUsersPage.aspx"
		Dim success As Boolean = True
		Dim action As String = Nothing

		Try
			DbUtils.StartTransaction

			redirUrl = Me.ModifyRedirectUrl(redirUrl, "", False)
			redirUrl = Me.Page.ModifyRedirectUrl(redirUrl, "", False)

			Me.Page.CommitTransaction(sender)
		Catch ex As Exception
			Me.Page.RollBackTransaction(sender)
			success = False
			Me.Page.ErrorOnPage = True
			' Localization.
			Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
		Finally
			DbUtils.EndTransaction
		End Try

		' The redirect sits outside the Try, so the ThreadAbortException that Response.Redirect
		' raises to end the response is not caught as an error or rolled back.
		If (success) Then
			' Redirect to another page.
			Me.Page.ShouldSaveControlsToSession = True
			Me.Page.Response.Redirect(redirUrl)
			' No more processing will be done on this page.
			' No other event handlers will be called.
		ElseIf Not (action Is Nothing) AndAlso Not success Then
			Me.Page.ShouldSaveControlsToSession = True
			Me.Page.CloseWindow(True)
			' No more processing will be done on this page.
			' No other event handlers will be called.
		End If

	End Sub


	' This function contains the button logic for adding a related project record.
	Public Overridable Sub ProjectIDAddRecordLink_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)

		Dim redirUrl As String = "../Projects/AddProjectsPage.aspx"
		Dim success As Boolean = True
		Dim action As String = Nothing

		Try
			DbUtils.StartTransaction

			redirUrl = Me.ModifyRedirectUrl(redirUrl, "", False)
			redirUrl = Me.Page.ModifyRedirectUrl(redirUrl, "", False)

			Me.Page.CommitTransaction(sender)
		Catch ex As Exception
			Me.Page.RollBackTransaction(sender)
			success = False
			Me.Page.ErrorOnPage = True
			' Localization.
			Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
		Finally
			DbUtils.EndTransaction
		End Try

		' The redirect is outside the Try for the same reason as the owner link:
		' Response.Redirect's abort must not reach the Catch.
		If (success) Then
			' Redirect to another page.
			Me.Page.ShouldSaveControlsToSession = True
			Me.Page.Response.Redirect(redirUrl)
			' No more processing will be done on this page.
			' No other event handlers will be called.
		ElseIf Not (action Is Nothing) AndAlso Not success Then
			Me.Page.ShouldSaveControlsToSession = True
			Me.Page.CloseWindow(True)
			' No more processing will be done on this page.
			' No other event handlers will be called.
		End If

	End Sub


#End Region

#Region "Dropdown Events"

	Protected Overridable Sub ContentOwner_SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs)
		Dim selectedValue As String = MiscUtils.GetValueSelectedPageRequest(Me.ContentOwner)
		If ((selectedValue IsNot Nothing) AndAlso selectedValue.Trim() <> "") Then
			' Re-selects the posted owner, adding it at the top if the list does not hold it, the
			' same way as when the list is filled.
			If Not MiscUtils.SetSelectedValue(Me.ContentOwner, selectedValue) Then
				If Not MiscUtils.SetSelectedValue(Me.ContentOwner, CType(ContentSectionsTable.ContentOwner, BaseColumn).Format(selectedValue)) Then
					Dim val As String = CType(ContentSectionsTable.ContentOwner, BaseColumn).Format(selectedValue)
					Dim item As ListItem = New ListItem(val, selectedValue)
					item.Selected = True
					Me.ContentOwner.Items.Insert(0, item)
				End If
			End If
		End If
	End Sub

#End Region

End Class

End Namespace
