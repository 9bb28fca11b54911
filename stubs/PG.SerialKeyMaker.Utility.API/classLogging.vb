' Stand-in for PG.SerialKeyMaker.Utility.API.classLogging, written from its caller
' (002_CMSProUI/src/GenerateCode.aspx.vb), which only declares a field of this type (never
' assigned) and hands it to classLicense. No member is called on it.

Namespace PG.SerialKeyMaker.Utility.API

    ''' <summary>
    ''' The log a classLicense writes to.
    ''' </summary>
    Public Class classLogging
    End Class

End Namespace
