''' <summary>
''' A browser-like client: keeps cookies, follows redirects, and posts a page's form back with
''' the values a browser would send (hidden fields, text, checked boxes, selected options).
''' </summary>
Public Class WebSession

    ''' <summary>
    ''' One container for every request of this session, so the sign-in cookie carries over. Each
    ''' WebSession acts as a separate browser.
    ''' </summary>
    Private ReadOnly _cookies As New CookieContainer()
    Private ReadOnly _baseUrl As String
    ''' <summary>
    ''' Html, Url and Status hold the last response. FieldName, FormValues, Submit and the click
    ''' methods all read them, so each call acts on the page loaded last.
    ''' </summary>
    Public Property Html As String = ""
    Public Property Url As Uri
    Public Property Status As Integer

    Public Sub New(ByVal baseUrl As String)
        _baseUrl = baseUrl
    End Sub

    Public Function [Get](ByVal path As String) As String
        ' path is resolved against the base URL, so "users/x.aspx" is taken from the site root.
        Return Send(CType(WebRequest.Create(New Uri(New Uri(_baseUrl), path)), HttpWebRequest), Nothing)
    End Function

    ''' <summary>Signs in through security/SignIn.aspx and returns the page it lands on.</summary>
    Public Function SignIn(ByVal userName As String, ByVal password As String) As String
        ' The sign-in page is loaded first so its form and hidden fields are present for Submit.
        [Get]("security/SignIn.aspx")
        Return Submit(FieldName("UserName"), userName, FieldName("Password"), password, FieldName("SignInButton"), "Sign in")
    End Function

    ''' <summary>The full name of the form field whose name ends with id (after "$" or alone).</summary>
    Public Function FieldName(ByVal id As String) As String
        ' Scans every name="..." attribute on the page and returns the first match. It throws when
        ' nothing matches, e.g. after landing on an error page.
        For Each m As Match In Regex.Matches(Html, "name=""([^""]*)""")
            Dim name As String = m.Groups(1).Value
            If name = id OrElse name.EndsWith("$" & id) Then Return name
        Next
        Throw New Exception("No field " & id & " on " & Url.ToString())
    End Function

    ''' <summary>All field names ending with id, in page order (e.g. one per table row).</summary>
    Public Function FieldNames(ByVal id As String) As List(Of String)
        Dim result As New List(Of String)
        For Each m As Match In Regex.Matches(Html, "name=""([^""]*)""")
            Dim name As String = m.Groups(1).Value
            ' Repeated names, such as those of a radio group, are kept once, in order of first
            ' appearance.
            If (name = id OrElse name.EndsWith("$" & id)) AndAlso Not result.Contains(name) Then result.Add(name)
        Next
        Return result
    End Function

    ''' <summary>The form's current values, as a browser would post them without a button.</summary>
    Public Function FormValues() As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        ' The pattern steps over quoted attribute values, so a ">" inside a value does not end the
        ' tag.
        For Each m As Match In Regex.Matches(Html, "<input\b(?:[^>""']|""[^""]*""|'[^']*')*>", RegexOptions.IgnoreCase)
            Dim a As Dictionary(Of String, String) = Attributes(m.Value)
            ' Unnamed and disabled inputs are not posted, as in a browser.
            If Not a.ContainsKey("name") OrElse a.ContainsKey("disabled") Then Continue For
            Dim type As String = If(a.ContainsKey("type"), a("type").ToLowerInvariant(), "text")
            Select Case type
                ' Buttons are left out, so only the button a caller names in Submit counts as
                ' clicked.
                Case "submit", "image", "button", "reset", "file"
                Case "checkbox", "radio"
                    ' Unchecked boxes send nothing, and a checked box without a value sends "on".
                    If a.ContainsKey("checked") Then values(a("name")) = If(a.ContainsKey("value"), a("value"), "on")
                Case Else
                    values(a("name")) = If(a.ContainsKey("value"), a("value"), "")
            End Select
        Next
        For Each m As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim a As Dictionary(Of String, String) = Attributes("<select " & m.Groups(1).Value & ">")
            If Not a.ContainsKey("name") Then Continue For
            Dim chosen As String = Nothing
            For Each o As Match In Regex.Matches(m.Groups(2).Value, "<option\b[^>]*>", RegexOptions.IgnoreCase)
                Dim oa As Dictionary(Of String, String) = Attributes(o.Value)
                ' The first option is the fallback until a selected one is found. For options a
                ' and b with b selected, b is posted. A select with no options posts nothing.
                If chosen Is Nothing OrElse oa.ContainsKey("selected") Then chosen = If(oa.ContainsKey("value"), oa("value"), "")
                If oa.ContainsKey("selected") Then Exit For
            Next
            If chosen IsNot Nothing Then values(a("name")) = chosen
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim a As Dictionary(Of String, String) = Attributes("<textarea " & m.Groups(1).Value & ">")
            ' Entities are decoded and one newline right after the opening tag is dropped, as an
            ' HTML parser does.
            If a.ContainsKey("name") Then values(a("name")) = Regex.Replace(WebUtility.HtmlDecode(m.Groups(2).Value), "^\r?\n", "")
        Next
        Return values
    End Function

    ''' <summary>
    ''' Posts the form back with the given name/value pairs on top of its current values. For an
    ''' ImageButton pass "name.x"; for a LinkButton pass "__EVENTTARGET" and its name.
    ''' </summary>
    Public Function Submit(ParamArray pairs() As String) As String
        Dim values As Dictionary(Of String, String) = FormValues()
        ' Pairs override form values. A trailing odd element is ignored, because the loop stops at
        ' Length - 2.
        For i As Integer = 0 To pairs.Length - 2 Step 2
            values(pairs(i)) = pairs(i + 1)
            ' A browser posts both coordinates of an image click, so "name.x" also gets "name.y" =
            ' "1".
            If pairs(i).EndsWith(".x") Then values(pairs(i).Substring(0, pairs(i).Length - 2) & ".y") = "1"
        Next
        Dim body As New Text.StringBuilder()
        For Each pair As KeyValuePair(Of String, String) In values
            If body.Length > 0 Then body.Append("&")
            ' Both names and values are percent-escaped, so each name appears once, in dictionary
            ' order.
            body.Append(Uri.EscapeDataString(pair.Key)).Append("=").Append(Uri.EscapeDataString(pair.Value))
        Next
        ' Posts to the form's action, resolved against the current URL.
        Return Post(FormAction(), "application/x-www-form-urlencoded", Text.Encoding.UTF8.GetBytes(body.ToString()))
    End Function

    ''' <summary>Clicks a LinkButton (a __doPostBack link) by the end of its name.</summary>
    Public Function ClickLink(ByVal id As String) As String
        ' WebForms markup writes the quotes of __doPostBack as &#39;, and the next line also
        ' accepts plain quotes. Group 1 is either a full name ending in "$" and id, or id alone.
        Dim m As Match = Regex.Match(Html, "__doPostBack\(&#39;([^&]*\$" & Regex.Escape(id) & "|" & Regex.Escape(id) & ")&#39;")
        If Not m.Success Then m = Regex.Match(Html, "__doPostBack\('([^']*\$" & Regex.Escape(id) & "|" & Regex.Escape(id) & ")'")
        If Not m.Success Then Throw New Exception("No link " & id & " on " & Url.ToString())
        Return Submit("__EVENTTARGET", m.Groups(1).Value, "__EVENTARGUMENT", "")
    End Function

    ''' <summary>Clicks an ImageButton by the end of its name.</summary>
    Public Function ClickImage(ByVal id As String) As String
        ' The button must be on the current page, because FieldName looks it up there.
        Return Submit(FieldName(id) & ".x", "1")
    End Function

    ''' <summary>Calls a page method (a Shared WebMethod) with a JSON body, as PageMethods does.</summary>
    Public Function PageMethod(ByVal pagePath As String, ByVal method As String, ByVal json As String) As String
        ' Page methods are addressed as page path, "/" and method name. The raw JSON reply is
        ' returned and also kept in Html.
        Return Post(New Uri(New Uri(_baseUrl), pagePath & "/" & method), "application/json; charset=utf-8", Text.Encoding.UTF8.GetBytes(json))
    End Function

    Public Function Post(ByVal target As Uri, ByVal contentType As String, ByVal body As Byte()) As String
        Dim request As HttpWebRequest = CType(WebRequest.Create(target), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = contentType
        Return Send(request, body)
    End Function

    Private Function FormAction() As Uri
        Dim m As Match = Regex.Match(Html, "<form\b[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase)
        ' The action is HTML-decoded, e.g. &amp; becomes &. Without a form action the current URL
        ' is used.
        Dim action As String = If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Url.ToString())
        Return New Uri(Url, action)
    End Function

    Private Function Send(ByVal request As HttpWebRequest, ByVal body As Byte()) As String
        request.CookieContainer = _cookies
        ' Redirects are followed, so Url ends up as the final address, which the tests check with
        ' EndsWith. The long timeout covers pages that compile on first use.
        request.AllowAutoRedirect = True
        request.Timeout = 120000
        If body IsNot Nothing Then
            ' ContentLength is set before the request stream is opened.
            request.ContentLength = body.Length
            Using s As Stream = request.GetRequestStream()
                s.Write(body, 0, body.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            Status = CInt(response.StatusCode)
            Url = response.ResponseUri
            Using reader As New StreamReader(response.GetResponseStream())
                Html = reader.ReadToEnd()
            End Using
        End Using
        Return Html
    End Function

    Private Shared Function Attributes(ByVal tag As String) As Dictionary(Of String, String)
        ' Keys ignore case, so NAME= and name= are found alike.
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ' Bare attributes such as checked, disabled or selected match with no value and are stored
        ' as "", so ContainsKey still finds them. The tag name itself also ends up as a key.
        For Each m As Match In Regex.Matches(tag, "([\w:$.-]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'))?")
            Dim value As String = If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value)
            result(m.Groups(1).Value) = WebUtility.HtmlDecode(value)
        Next
        Return result
    End Function

    ''' <summary>Posts the form back as multipart/form-data with one file (field fileId) on top of its
    ''' current values and the given pairs, as a browser does for a form with a file upload.</summary>
    Public Function SubmitFile(ByVal fileId As String, ByVal fileName As String, ByVal content As Byte(), ParamArray pairs() As String) As String
        Dim values As Dictionary(Of String, String) = FormValues()
        For i As Integer = 0 To pairs.Length - 2 Step 2
            ' Unlike Submit, no ".y" is added for an image field.
            values(pairs(i)) = pairs(i + 1)
        Next
        ' The random boundary is unlikely to occur in the field values or the file bytes.
        Dim boundary As String = "----cmspro" & Guid.NewGuid().ToString("N")
        Dim utf8 As Text.Encoding = Text.Encoding.UTF8
        Using body As New MemoryStream()
            For Each pair As KeyValuePair(Of String, String) In values
                ' Each field is one part, with its value written as UTF-8 text without escaping.
                Dim part As Byte() = utf8.GetBytes("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & pair.Key & """" & vbCrLf & vbCrLf & pair.Value & vbCrLf)
                body.Write(part, 0, part.Length)
            Next
            ' The file part goes last, under the full name FieldName finds for fileId on the
            ' current page.
            Dim head As Byte() = utf8.GetBytes("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & FieldName(fileId) & """; filename=""" & fileName & """" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
            body.Write(head, 0, head.Length)
            body.Write(content, 0, content.Length)
            ' The closing boundary ends in "--", which marks the end of the body.
            Dim tail As Byte() = utf8.GetBytes(vbCrLf & "--" & boundary & "--" & vbCrLf)
            body.Write(tail, 0, tail.Length)
            Return Post(FormAction(), "multipart/form-data; boundary=" & boundary, body.ToArray())
        End Using
    End Function

    ''' <summary>The Content-Type of the last GetBytes response.</summary>
    Public Property ContentType As String

    ''' <summary>GETs path and returns the response body as bytes (Status, Url and ContentType are set;
    ''' Html is not).</summary>
    Public Function GetBytes(ByVal path As String) As Byte()
        Dim request As HttpWebRequest = CType(WebRequest.Create(New Uri(New Uri(_baseUrl), path)), HttpWebRequest)
        ' Uses the session's cookies, so the download happens as the signed-in user. Redirect and
        ' timeout keep HttpWebRequest's defaults, and Html is left as it was, so Submit still acts
        ' on the last page.
        request.CookieContainer = _cookies
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            Status = CInt(response.StatusCode)
            Url = response.ResponseUri
            ContentType = response.ContentType
            Using body As New MemoryStream()
                ' The whole body is read into memory before being returned.
                response.GetResponseStream().CopyTo(body)
                Return body.ToArray()
            End Using
        End Using
    End Function

End Class
