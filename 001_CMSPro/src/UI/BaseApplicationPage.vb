Imports System.Web.UI
Imports Utils = BaseClasses.Utils

Namespace UI

    ''' <summary>
    ''' Base of every page: the per-request flags the record and table controls read, transaction
    ''' commit and roll back, redirect URL token filling across the page's controls, resource texts
    ''' and the role checks against the signed-in user.
    ''' The signed-in user is Session("UserID") (the Users.UserID as a string) and his role ids are
    ''' Session("RoleIDs") (a String array of UserRoles.RoleID values), both set by the sign-in.
    ''' </summary>
    Public Class BaseApplicationPage
        Inherits System.Web.UI.Page

        ''' <summary>
        ''' Role list token for "any signed-in user". GetAuthorizedRoles returns it by default; a
        ''' role list is a ';'-separated list of UserRoles.RoleID values and may contain this token.
        ''' An empty role list means everyone, signed in or not.
        ''' </summary>
        Public Const NOT_ANONYMOUS As String = "NOT_ANONYMOUS"

        Private Const SIGN_IN_URL As String = "~/security/SignIn.aspx"

        ' Name of the hidden field that carries the page's refresh ticket, and the session key of
        ' the tickets handed out and not yet posted back.
        Private Const REFRESH_TICKET_FIELD As String = "__CMSPRO_TICKET"
        Private Const REFRESH_TICKETS_KEY As String = "CMSPro.UI.BaseApplicationPage.OpenTickets"
        Private Const MAX_OPEN_TICKETS As Integer = 100

        Private _errorOnPage As Boolean = False
        Private _shouldSaveControlsToSession As Boolean = False
        Private _isPageRefresh As Nullable(Of Boolean)
        Private _modifyRedirectUrlInProgress As Boolean = False
        Private _systemUtils As CurrentUserUtils

        ' Key of Encrypt; made once per application domain.
        Private Shared _encryptionKey As Byte()
        Private Shared ReadOnly _encryptionKeyLock As New Object()

        ''' <summary>
        ''' Set when a handler has reported an error, so the controls keep what the user posted
        ''' instead of reloading.
        ''' </summary>
        Public Property ErrorOnPage() As Boolean
            Get
                Return _errorOnPage
            End Get
            Set(ByVal value As Boolean)
                _errorOnPage = value
            End Set
        End Property

        ''' <summary>
        ''' Set before a redirect: the table and menu controls then keep their state in the session
        ''' when they unload.
        ''' </summary>
        Public Property ShouldSaveControlsToSession() As Boolean
            Get
                Return _shouldSaveControlsToSession
            End Get
            Set(ByVal value As Boolean)
                _shouldSaveControlsToSession = value
            End Set
        End Property

        ''' <summary>
        ''' True when this postback sends again a form that was already posted once (F5, or Back
        ''' and submit). Each rendered form carries a new ticket that the session remembers; the
        ''' first postback of a ticket uses it up, a later one finds it gone.
        ''' </summary>
        Public ReadOnly Property IsPageRefresh() As Boolean
            Get
                If Not _isPageRefresh.HasValue Then
                    _isPageRefresh = Me.UseRefreshTicket()
                End If
                Return _isPageRefresh.Value
            End Get
        End Property

        Private Function UseRefreshTicket() As Boolean
            If Not Me.IsPostBack Then
                Return False
            End If
            Dim tickets As System.Collections.Generic.List(Of String) = Me.GetOpenTickets()
            Dim ticket As String = Me.Request.Form(REFRESH_TICKET_FIELD)
            If tickets Is Nothing OrElse String.IsNullOrEmpty(ticket) Then
                Return False
            End If
            SyncLock tickets
                If tickets.Remove(ticket) Then
                    Return False
                End If
            End SyncLock
            Return True
        End Function

        Private Function GetOpenTickets() As System.Collections.Generic.List(Of String)
            Dim session As System.Web.SessionState.HttpSessionState = Me.CurrentSession()
            If session Is Nothing Then
                Return Nothing
            End If
            Dim tickets As System.Collections.Generic.List(Of String) = _
                TryCast(session(REFRESH_TICKETS_KEY), System.Collections.Generic.List(Of String))
            If tickets Is Nothing Then
                tickets = New System.Collections.Generic.List(Of String)()
                session(REFRESH_TICKETS_KEY) = tickets
            End If
            Return tickets
        End Function

        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            ' The ticket of this postback is used up now, whether or not a handler asks.
            Dim refresh As Boolean = Me.IsPageRefresh
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            Dim refresh As Boolean = Me.IsPageRefresh
            Dim tickets As System.Collections.Generic.List(Of String) = Me.GetOpenTickets()
            If tickets IsNot Nothing Then
                Dim ticket As String = System.Guid.NewGuid().ToString("N")
                SyncLock tickets
                    tickets.Add(ticket)
                    If tickets.Count > MAX_OPEN_TICKETS Then
                        tickets.RemoveRange(0, tickets.Count - MAX_OPEN_TICKETS)
                    End If
                End SyncLock
                Me.ClientScript.RegisterHiddenField(REFRESH_TICKET_FIELD, ticket)
            End If
            MyBase.OnPreRender(e)
        End Sub

        ''' <summary>
        ''' Commits the transaction that DbUtils.StartTransaction opened for this request.
        ''' Shadows the CommitTransaction event of Page.
        ''' </summary>
        Public Shadows Sub CommitTransaction(ByVal sender As Object)
            Utils.DbUtils.CommitTransaction()
        End Sub

        ''' <summary>
        ''' Rolls back the transaction that DbUtils.StartTransaction opened for this request.
        ''' </summary>
        Public Sub RollBackTransaction(ByVal sender As Object)
            Utils.DbUtils.RollBackTransaction()
        End Sub

        ''' <summary>
        ''' Closes the browser window the page runs in (a popup). With setFocus, the window that
        ''' opened it gets the focus back.
        ''' </summary>
        Public Sub CloseWindow(ByVal setFocus As Boolean)
            Dim script As String = ""
            If setFocus Then
                script &= "if (window.opener && !window.opener.closed) { window.opener.focus(); }"
            End If
            script &= "window.close();"
            Me.ClientScript.RegisterStartupScript(GetType(BaseApplicationPage), "CloseWindow", script, True)
        End Sub

        ''' <summary>
        ''' Fills the {...} tokens of a redirect URL from the page's record and table controls, by
        ''' the rules of BaseApplicationMenuControl.ModifyRedirectUrl: {0}, {1} become the names in
        ''' redirectArgument; controls named by a {ControlID:...} token go first, in token order;
        ''' then the other controls in tree order, each getting the URL as the previous one left it.
        ''' </summary>
        Public Overridable Function ModifyRedirectUrl(ByVal redirectUrl As String, ByVal redirectArgument As String, ByVal bEncrypt As Boolean) As String

            Dim currentRedirectUrl, currentRedirectArgument As String

            ' A re-entrant call gets Nothing; every return path below clears the flag.
            If _modifyRedirectUrlInProgress Then
                Return Nothing
            End If
            _modifyRedirectUrlInProgress = True

            currentRedirectUrl = redirectUrl
            currentRedirectArgument = redirectArgument

            If currentRedirectUrl Is Nothing OrElse currentRedirectUrl.Trim() = "" Then
                _modifyRedirectUrlInProgress = False
                Return ""
            End If

            If currentRedirectUrl.IndexOf("{"c) < 0 Then
                _modifyRedirectUrlInProgress = False
                Return currentRedirectUrl
            End If

            If Len(redirectArgument) > 0 Then
                Dim i As Integer
                Dim argArray As String() = Split(redirectArgument, ",")
                For i = 0 To argArray.Length - 1
                    currentRedirectUrl = currentRedirectUrl.Replace("{" + i.ToString + "}", "{" + argArray(i) + "}")
                Next
                currentRedirectArgument = ""
            End If

            Dim arrList As New System.Collections.ArrayList()
            GetAllRecordAndTableControls(Me, arrList)

            If arrList.Count = 0 Then
                _modifyRedirectUrlInProgress = False
                Return currentRedirectUrl
            End If

            ' Record and table controls are no naming containers, so a control placed directly in
            ' the form has UniqueID = ID; rows inside a repeater do not, and run in tree order.
            Dim ht As New System.Collections.Hashtable()
            For Each ctl As System.Web.UI.Control In arrList
                ht(ctl.UniqueID) = ctl
            Next

            Dim foundControlsList As New System.Collections.ArrayList()
            Dim iOpenBracePos As Integer
            Dim iCloseBracePos As Integer
            Dim currentRefColumn As String
            Dim codeRefString As String = currentRedirectUrl
            Dim ctlInstanceName As String

            Do While codeRefString.IndexOf("{"c) > 0 And codeRefString.IndexOf("}"c) > 0 And codeRefString.IndexOf("{"c) < codeRefString.IndexOf("}"c)
                iOpenBracePos = codeRefString.IndexOf("{"c)
                iCloseBracePos = codeRefString.IndexOf("}"c)
                currentRefColumn = codeRefString.Substring(iOpenBracePos + 1, iCloseBracePos - iOpenBracePos - 1)
                codeRefString = codeRefString.Substring(iCloseBracePos + 1)

                ctlInstanceName = Nothing
                If currentRefColumn.IndexOf(":") > 0 Then
                    ctlInstanceName = currentRefColumn.Substring(0, currentRefColumn.IndexOf(":"))
                End If

                If Not (IsNothing(ctlInstanceName)) AndAlso ctlInstanceName.Length > 0 _
                   AndAlso Utils.StringUtils.InvariantLCase(ctlInstanceName) <> Utils.StringUtils.InvariantLCase("NoUrlEncode:") _
                   AndAlso Not (BaseClasses.Data.BaseRecord.IsKnownExpressionPrefix(ctlInstanceName)) _
                   AndAlso (ht.Contains(ctlInstanceName) _
                   And Not foundControlsList.Contains(ctlInstanceName)) Then
                    foundControlsList.Add(ctlInstanceName)
                End If
            Loop

            Try
                For Each controlID As String In foundControlsList
                    currentRedirectUrl = ModifyRedirectUrlOfControl(CType(ht(controlID), System.Web.UI.Control), _
                        currentRedirectUrl, currentRedirectArgument, bEncrypt)
                Next

                For Each ctl2 As System.Web.UI.Control In arrList
                    If foundControlsList.IndexOf(ctl2.UniqueID) < 0 Then
                        currentRedirectUrl = ModifyRedirectUrlOfControl(ctl2, currentRedirectUrl, currentRedirectArgument, bEncrypt)
                    End If
                Next
            Finally
                _modifyRedirectUrlInProgress = False
            End Try
            Return currentRedirectUrl

        End Function

        Private Shared Function ModifyRedirectUrlOfControl(ByVal ctl As System.Web.UI.Control, ByVal url As String, _
            ByVal arg As String, ByVal bEncrypt As Boolean) As String
            If TypeOf ctl Is BaseApplicationRecordControl Then
                Return CType(ctl, BaseApplicationRecordControl).ModifyRedirectUrl(url, arg, bEncrypt)
            ElseIf TypeOf ctl Is BaseApplicationTableControl Then
                Return CType(ctl, BaseApplicationTableControl).ModifyRedirectUrl(url, arg, bEncrypt)
            End If
            Return url
        End Function

        ' Adds ctl and its descendants that are record or table controls, parents first.
        Private Shared Sub GetAllRecordAndTableControls(ByVal ctl As System.Web.UI.Control, ByVal controlList As System.Collections.ArrayList)
            If ctl Is Nothing Then
                Return
            End If
            If TypeOf ctl Is BaseApplicationRecordControl OrElse TypeOf ctl Is BaseApplicationTableControl Then
                controlList.Add(ctl)
            End If
            For Each c As System.Web.UI.Control In ctl.Controls
                GetAllRecordAndTableControls(c, controlList)
            Next
        End Sub

        ''' <summary>
        ''' The text of key in App_GlobalResources/appName.resx, or "" when there is none.
        ''' </summary>
        Public Function GetResourceValue(ByVal key As String, ByVal appName As String) As String
            Try
                Dim ret As Object = GetGlobalResourceObject(appName, key)
                If Not ret Is Nothing Then
                    Return ret.ToString()
                End If
            Catch
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Hides ctl unless the signed-in user has one of the ';'-separated roles. Nothing to do
        ''' without a control or without roles.
        ''' </summary>
        Public Sub Authorize(ByVal ctl As System.Web.UI.Control, ByVal roles As String)
            If ctl Is Nothing OrElse roles Is Nothing OrElse roles.Trim() = "" Then
                Return
            End If
            If Not Me.IsUserInAnyRole(roles) Then
                ctl.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Page-level check. Empty roles let everyone in. Otherwise a visitor who is not signed in
        ''' goes to the sign-in page, which sends him back here; a signed-in user without one of the
        ''' roles gets an access-denied message instead of the page.
        ''' </summary>
        Public Sub Authorize(ByVal roles As String)
            If roles Is Nothing OrElse roles.Trim() = "" Then
                Return
            End If
            If Me.SystemUtils.GetUserID() = "" Then
                Me.Response.Redirect(Me.ResolveUrl(SIGN_IN_URL) & "?RedirectUrl=" & _
                    System.Web.HttpUtility.UrlEncode(Me.Request.RawUrl))
                Return
            End If
            If Not Me.IsUserInAnyRole(roles) Then
                Me.Response.Clear()
                Me.Response.StatusCode = 403
                Me.Response.ContentType = "text/html"
                Me.Response.Write("<html><head><title>Access denied</title></head><body>" & _
                    "<p>You are not allowed to open this page.</p>" & _
                    "<p><a href=""" & System.Web.HttpUtility.HtmlAttributeEncode(Me.ResolveUrl(SIGN_IN_URL) & _
                        "?RedirectUrl=" & System.Web.HttpUtility.UrlEncode(Me.Request.RawUrl)) & _
                    """>Sign in as another user</a></p></body></html>")
                Me.Response.End()
            End If
        End Sub

        ''' <summary>
        ''' The roles allowed on the page, in the form Authorize(roles) takes. The default,
        ''' NOT_ANONYMOUS, lets in any signed-in user; pages open to everyone (sign-in) return "".
        ''' </summary>
        Public Overridable Function GetAuthorizedRoles() As String
            Return NOT_ANONYMOUS
        End Function

        ' True when the signed-in user has one of the ';'-separated roles. NOT_ANONYMOUS stands
        ' for any signed-in user.
        Private Function IsUserInAnyRole(ByVal roles As String) As Boolean
            If Me.SystemUtils.GetUserID() = "" Then
                Return False
            End If
            Dim userRoles As String() = Me.SystemUtils.GetUserRoleIDs()
            For Each role As String In roles.Split(";"c)
                role = role.Trim()
                If role = NOT_ANONYMOUS Then
                    Return True
                End If
                If role <> "" AndAlso System.Array.IndexOf(userRoles, role) >= 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Meant to fetch in one query the display values of the records that column refers to.
        ''' Here it does nothing: record.Format(column) then reads each display value itself.
        ''' </summary>
        Public Sub PregetDfkaRecords(ByVal column As BaseClasses.Data.BaseColumn, ByVal records As BaseClasses.Data.BaseRecord())
        End Sub

        ''' <summary>
        ''' The full text of a long value for the rollover popup, as GenerateCode's
        ''' GetRecordFieldValue_Base gives it: the pages' GetRecordFieldValue page methods call it.
        ''' </summary>
        Public Shared Function GetRecordFieldValue_Base(ByVal tableName As String, ByVal recordID As String, ByVal columnName As String, ByVal title As String, ByVal persist As Boolean, ByVal popupWindowHeight As Integer, ByVal popupWindowWidth As Integer, ByVal popupWindowScrollBar As Boolean) As Object()
            Dim fieldValue As String = Utils.MiscUtils.GetFieldData(tableName, recordID, columnName)
            fieldValue = Utils.NetUtils.EncodeStringForHtmlDisplay(fieldValue)
            Return New Object() {title, fieldValue, persist, popupWindowWidth, popupWindowHeight, popupWindowScrollBar, Nothing}
        End Function

        Public Function FindControlRecursively(ByVal id As String) As System.Web.UI.Control
            Return Utils.MiscUtils.FindControlRecursively(Me, id)
        End Function

        ''' <summary>
        ''' Encrypts a query-string value (AES with a key made per application run) into URL-safe
        ''' text.
        ''' </summary>
        Public Function Encrypt(ByVal value As String) As String
            If value Is Nothing Then
                Return Nothing
            End If
            Using aes As System.Security.Cryptography.Aes = System.Security.Cryptography.Aes.Create()
                aes.Key = GetEncryptionKey()
                aes.GenerateIV()
                Using encryptor As System.Security.Cryptography.ICryptoTransform = aes.CreateEncryptor()
                    Dim plain As Byte() = System.Text.Encoding.UTF8.GetBytes(value)
                    Dim cipher As Byte() = encryptor.TransformFinalBlock(plain, 0, plain.Length)
                    Dim result(aes.IV.Length + cipher.Length - 1) As Byte
                    aes.IV.CopyTo(result, 0)
                    cipher.CopyTo(result, aes.IV.Length)
                    Return System.Web.HttpServerUtility.UrlTokenEncode(result)
                End Using
            End Using
        End Function

        Private Shared Function GetEncryptionKey() As Byte()
            SyncLock _encryptionKeyLock
                If _encryptionKey Is Nothing Then
                    Dim key(31) As Byte
                    Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
                        rng.GetBytes(key)
                    End Using
                    _encryptionKey = key
                End If
                Return _encryptionKey
            End SyncLock
        End Function

        ''' <summary>
        ''' The signed-in user's id and roles.
        ''' </summary>
        Public ReadOnly Property SystemUtils() As CurrentUserUtils
            Get
                If _systemUtils Is Nothing Then
                    _systemUtils = New CurrentUserUtils()
                End If
                Return _systemUtils
            End Get
        End Property

        Private Shared Function CurrentSession() As System.Web.SessionState.HttpSessionState
            If System.Web.HttpContext.Current Is Nothing Then
                Return Nothing
            End If
            Return System.Web.HttpContext.Current.Session
        End Function

        ''' <summary>
        ''' Reads the signed-in user from the session: Session("UserID") and Session("RoleIDs").
        ''' </summary>
        Public Class CurrentUserUtils

            ''' <summary>
            ''' The Users.UserID of the signed-in user, or "" when nobody is signed in.
            ''' </summary>
            Public Function GetUserID() As String
                Dim session As System.Web.SessionState.HttpSessionState = CurrentSession()
                If session Is Nothing OrElse session("UserID") Is Nothing Then
                    Return ""
                End If
                Return session("UserID").ToString()
            End Function

            ''' <summary>
            ''' The user's role ids joined by ';', highest id first, so the last character is the
            ''' last digit of the user's lowest (strongest) role id: "4" only for a user whose
            ''' roles are all 4, e.g. "4", while a user with roles 1 and 4 gets "4;1".
            ''' </summary>
            Public Function GetUserRole() As String
                Dim roleIds As New System.Collections.Generic.List(Of String)(GetUserRoleIDs())
                roleIds.Sort(AddressOf CompareRoleIdsDescending)
                Return String.Join(";", roleIds.ToArray())
            End Function

            ''' <summary>
            ''' The signed-in user's UserRoles.RoleID values; empty when nobody is signed in.
            ''' </summary>
            Public Function GetUserRoleIDs() As String()
                Dim session As System.Web.SessionState.HttpSessionState = CurrentSession()
                If session Is Nothing OrElse GetUserID() = "" Then
                    Return New String() {}
                End If
                Dim value As Object = session("RoleIDs")
                If TypeOf value Is String() Then
                    Return CType(value, String())
                ElseIf TypeOf value Is String Then
                    Return CStr(value).Split(New Char() {";"c}, System.StringSplitOptions.RemoveEmptyEntries)
                End If
                Return New String() {}
            End Function

            Private Shared Function CompareRoleIdsDescending(ByVal x As String, ByVal y As String) As Integer
                Dim ix, iy As Integer
                If Integer.TryParse(x, ix) AndAlso Integer.TryParse(y, iy) Then
                    Return iy.CompareTo(ix)
                End If
                Return String.CompareOrdinal(y, x)
            End Function

        End Class

    End Class

End Namespace
