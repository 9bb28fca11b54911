' Stand-in for Sample.Web.UI.Compatibility.ValidationSummary, written from its callers (the
' ValidationSummary1 field of GenerateCode.aspx.designer.vb and the pages, which set HeaderText).
' The ASP.NET ValidationSummary it derives from does all the work.

Namespace Sample.Web.UI.Compatibility

    Public Class ValidationSummary
        Inherits System.Web.UI.WebControls.ValidationSummary
    End Class

End Namespace
