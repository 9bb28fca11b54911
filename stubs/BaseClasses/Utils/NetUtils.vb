' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).

Namespace BaseClasses.Utils

    Public Class NetUtils

        ''' <summary>HTML-encodes text for display; line breaks become &lt;br/&gt;.</summary>
        Public Shared Function EncodeStringForHtmlDisplay(ByVal s As String) As String
            If s Is Nothing Then Return ""
            ' Its callers encode the value first: decoding before encoding leaves that as it is.
            Dim encoded As String = HttpUtility.HtmlEncode(HttpUtility.HtmlDecode(s))
            Return encoded.Replace(vbCrLf, "<br/>").Replace(vbLf, "<br/>").Replace(vbCr, "<br/>")
        End Function
    End Class

End Namespace
