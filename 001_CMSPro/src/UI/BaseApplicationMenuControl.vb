Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses
Imports System
Imports System.Collections
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Utils


Namespace UI
''' <summary>
''' Base for menus, giving them token replacement in redirect URLs and per-page session storage.
''' </summary>
Public Class BaseApplicationMenuControl
	Inherits BaseClasses.Web.UI.BaseMenuControl

	' This variable keeps track of whether we are currently modifying
	' the redirect URL
	Private _modifyRedirectUrlInProgress As Boolean = False

	' This function allows us to automatically obtain values
	' from the current record or the first
	Public Overridable Function ModifyRedirectUrl(ByVal redirectUrl As String, ByVal redirectArgument As String, ByVal bEncrypt As Boolean) As String

		Dim currentRedirectUrl, currentRedirectArgument As String

		' ensure that no endless loop
		If _modifyRedirectUrlInProgress Then
			' Re-entrant calls get Nothing rather than the URL. Every return path below clears the
			' flag.
			Return Nothing
		End If

		' set the flag
		_modifyRedirectUrlInProgress = True

		currentRedirectUrl = redirectUrl
		currentRedirectArgument = redirectArgument

		' Return "" is the current redirectUrl is null or empty
		If currentRedirectUrl Is Nothing OrElse currentRedirectUrl.Trim() = "" Then
			_modifyRedirectUrlInProgress = False
			' A null or blank URL yields "" rather than Nothing.
			Return ""
		End If

		' No more work to do if the URL not does contain replacer tokens
		If currentRedirectUrl.IndexOf("{"c) < 0 Then
			_modifyRedirectUrlInProgress = False
			' Without a '{' there are no tokens, so the URL returns unchanged without looking up
			' any controls.
			Return currentRedirectUrl
		End If

        ' Positional arguments become named tokens. For example, "ID,Name" turns "{0}" into "{ID}"
        ' and "{1}" into "{Name}". Items are not trimmed, so "ID, Name" gives "{ Name}".
        If Len(redirectArgument) > 0 Then
            Dim i As Integer
            Dim argArray As String() = Split(redirectArgument, ",")
            For i = 0 To argArray.Length - 1
                currentRedirectUrl = currentRedirectUrl.Replace("{" + i.ToString + "}", "{" + argArray(i) + "}")
            Next
            ' Cleared so the controls called below do not apply the arguments a second time.
            currentRedirectArgument = ""
        End If

		' obtain a list of all record and table controls
		Dim arrList As ArrayList = GetAllRecordAndTableControls()

		' Return redirectUrl if no record or table controls found
		If arrList.Count = 0 Then
			_modifyRedirectUrlInProgress = False
			Return currentRedirectUrl
		End If

		' get the keys for the primary record controls
		Dim ht As New Hashtable()
		Dim ctl As System.Web.UI.Control
		For Each ctl In arrList
			' Keyed by UniqueID, so a token prefix must equal a control's full UniqueID to be
			' matched.
			ht.Add(ctl.UniqueID, ctl)
		Next

		' Process controls referred to with the "control's ID:column" format.
		' This is done to give priority to controls referred to by their ID.
		Dim foundControlsList As ArrayList = New ArrayList()

		Dim iOpenBracePos As Integer
		Dim iCloseBracePos As Integer
		Dim currentRefColumn As String
		Dim codeRefString As String = currentRedirectUrl
        Dim ctlInstanceName As String

        ' Each pass takes the first {...} pair and continues after its closing brace. For example,
        ' "{Ctl1:ID}&x={Name}" yields "Ctl1:ID" and then "Name".
        Do While codeRefString.IndexOf("{"c) > 0 And codeRefString.IndexOf("}"c) > 0 And codeRefString.IndexOf("{"c) < codeRefString.IndexOf("}"c)
            iOpenBracePos = codeRefString.IndexOf("{"c)
            iCloseBracePos = codeRefString.IndexOf("}"c)
            currentRefColumn = codeRefString.Substring(iOpenBracePos + 1, iCloseBracePos - iOpenBracePos - 1)
            codeRefString = codeRefString.Substring(iCloseBracePos + 1)

            ctlInstanceName = Nothing
            ' The prefix is the text before the first colon. A token starting with ':' has no
            ' prefix.
            If currentRefColumn.IndexOf(":") > 0 Then
                ctlInstanceName = currentRefColumn.Substring(0, currentRefColumn.IndexOf(":"))
            End If

            ' Expression prefixes and names that are not controls on this menu are ignored, and
            ' each control is listed once.
            If Not (IsNothing(ctlInstanceName)) AndAlso ctlInstanceName.Length > 0 _
               AndAlso StringUtils.InvariantLCase(ctlInstanceName) <> StringUtils.InvariantLCase("NoUrlEncode:") _
               AndAlso Not (BaseClasses.Data.BaseRecord.IsKnownExpressionPrefix(ctlInstanceName)) _
               AndAlso (ht.Contains(ctlInstanceName) _
               And Not foundControlsList.Contains(ctlInstanceName)) Then
                foundControlsList.Add(ctlInstanceName)
            End If
        Loop

		' Loop through all the controls on the Menu and for each corresponding control call ModifyRedirectUrl
		For Each controlID As String In foundControlsList
			' Controls named in the URL run first, in token order, so they fill their tokens
			' before any other control sees the URL.
			Dim ctl1 As System.Web.UI.Control = CType(ht(controlID), System.Web.UI.Control)
			If Not IsNothing(ctl1) Then
				If TypeOf ctl1 Is BaseApplicationRecordControl Then
					currentRedirectUrl = CType(ctl1, BaseApplicationRecordControl).ModifyRedirectUrl( _
						currentRedirectUrl, currentRedirectArgument, bEncrypt)
				ElseIf TypeOf ctl1 Is BaseApplicationTableControl Then
					currentRedirectUrl = CType(ctl1, BaseApplicationTableControl).ModifyRedirectUrl( _
						currentRedirectUrl, currentRedirectArgument, bEncrypt)
				End If
			End If
		Next

		' Loop through all the controls on the Menu and for each corresponding control call ModifyRedirectUrl  
        For Each ctl2 As System.Web.UI.Control In arrList
            ' The remaining controls then run in tree order, each receiving the URL as changed by
            ' the previous one.
            If foundControlsList.IndexOf(ctl2.UniqueID) < 0 Then
                If TypeOf ctl2 Is BaseApplicationRecordControl Then
                    currentRedirectUrl = CType(ctl2, BaseApplicationRecordControl).ModifyRedirectUrl( _
                        currentRedirectUrl, currentRedirectArgument, bEncrypt)
                ElseIf TypeOf ctl2 Is BaseApplicationTableControl Then
                    currentRedirectUrl = CType(ctl2, BaseApplicationTableControl).ModifyRedirectUrl( _
                        currentRedirectUrl, currentRedirectArgument, bEncrypt)
                End If
            End If
        Next
        _modifyRedirectUrlInProgress = False
		Return currentRedirectUrl

	End Function ' ModifyRedirectUrl 

	' Return an ArrayList containing all the Base Record Controls on this Menu.
	Private Function GetAllRecordAndTableControls() As ArrayList
		Dim controlList As New ArrayList()

		' Includes nested controls at any depth, not only direct children.
		GetAllRecordAndTableControls(Me, controlList)
		Return controlList
	End Function 'GetAllRecordAndTableControls

	' Update the controlList by adding all the Record Controls to it.
	Private Sub GetAllRecordAndTableControls(ByVal ctl As System.Web.UI.Control, ByVal controlList As ArrayList)
		If ctl Is Nothing Then
			Return
		End If
		' Preorder: a matching control is added before its descendants, and its children are still
		' searched.
		If TypeOf ctl Is BaseApplicationRecordControl OrElse TypeOf ctl Is BaseApplicationTableControl Then
			controlList.Add(ctl)
		End If
		Dim c As System.Web.UI.Control
		For Each c In ctl.Controls
			GetAllRecordAndTableControls(c, controlList)
		Next
	End Sub 'GetAllRecordAndTableControls
	
	' Saves the controls to the session.
	Protected Sub Control_SaveControls_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Unload
		' Only save control values on unload if we are supposed to...
		If CType(Me.Page, BaseApplicationPage).ShouldSaveControlsToSession Then
			SaveControlsToSession()
		End If
	End Sub
	''' <summary>
	''' Empty hook; subclasses store their values here.
	''' </summary>
	Protected Overridable Sub SaveControlsToSession()
	End Sub
	' Clears the children of the passed control from session (recursively)
	Protected Sub Control_ClearControls_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.PreRender
		' PreRender runs before Unload, so values are cleared first and then saved again when the
		' page asks for saving.
		ClearControlsFromSession()
	End Sub 'Control_ClearControls_PreRender

	Protected Overridable Sub ClearControlsFromSession()
	End Sub 'ClearControlsFromSession

	Public Sub SaveToSession(ByVal control As System.Web.UI.Control, ByVal value As String)
		SaveToSession(control.UniqueID, value)
	End Sub

	Public Function GetFromSession(ByVal control As System.Web.UI.Control, ByVal defaultValue As String) As String
		Return GetFromSession(control.UniqueID, defaultValue)
	End Function
	Public Function GetFromSession(ByVal control As System.Web.UI.Control) As String
		Return GetFromSession(control.UniqueID, Nothing)
	End Function

	Public Sub RemoveFromSession(ByVal control As System.Web.UI.Control)
		RemoveFromSession(control.UniqueID)
	End Sub

	Public Function InSession(ByVal control As System.Web.UI.Control) As Boolean
		Return InSession(control.UniqueID)
	End Function

	Public Sub SaveToSession(ByVal control As System.Web.UI.Control, ByVal variable As String, ByVal value As String)
		' The variable is appended with no separator, so "Menu1$Txt" & "Sort" gives
		' "Menu1$TxtSort".
		SaveToSession(control.UniqueID & variable, value)
	End Sub

	Public Function GetFromSession(ByVal control As System.Web.UI.Control, ByVal variable As String, ByVal defaultValue As String) As String
		Return GetFromSession(control.UniqueID & variable, defaultValue)
	End Function
	Public Sub RemoveFromSession(ByVal control As System.Web.UI.Control, ByVal variable As String)
		RemoveFromSession(control.UniqueID & variable)
	End Sub
	Public Function InSession(ByVal control As System.Web.UI.Control, ByVal variable As String) As Boolean
		Return InSession(control.UniqueID & variable)
	End Function


	Public Sub SaveToSession(ByVal name As String, ByVal value As String)
		Page.Session(GetValueKey(name)) = value
	End Sub
	Public Function GetFromSession(ByVal name As String, ByVal defaultValue As String) As String
		Dim sesVal As String
		sesVal = CType(Page.Session(GetValueKey(name)), String)
		' A blank stored value is treated as absent. InSession still reports such a value as
		' present.
		If sesVal Is Nothing OrElse sesVal.Trim() = "" Then
			sesVal = defaultValue
		End If
		Return sesVal
	End Function
	Public Function GetFromSession(ByVal name As String) As String
		Return GetFromSession(name, Nothing)
	End Function

	Public Sub RemoveFromSession(ByVal name As String)
		Page.Session.Remove(GetValueKey(name))
	End Sub
	Public Function InSession(ByVal name As String) As Boolean
		Return Page.Session(GetValueKey(name)) IsNot Nothing
	End Function

	Public Function GetValueKey(ByVal name As String) As String
		' The key joins session ID, page path and name, so the same control on another page gets a
		' separate value.
		Return Page.Session.SessionID & Page.AppRelativeVirtualPath & name
	End Function


	Public Function GetResourceValue(ByVal keyVal As String, ByVal appName As String) As String
		Try
			' appName is the global resource class key. A missing key or any exception yields "".
			Dim ret As Object = GetGlobalResourceObject(appName, keyVal)
			If Not ret Is Nothing Then
				Return ret.ToString()
			Else
				Return ""
			End If
		Catch
			Return ""
		End Try
	End Function


	Public Sub New()
		MyBase.New()
	End Sub

End Class


End Namespace
