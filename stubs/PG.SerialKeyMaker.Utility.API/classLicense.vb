' Stand-in for PG.SerialKeyMaker.Utility.API.classLicense, written from its caller
' (002_CMSProUI/src/GenerateCode.aspx.vb). It is not the licence library: no key is ever valid
' here, so every check refuses.

Namespace PG.SerialKeyMaker.Utility.API

    ''' <summary>
    ''' Checks a serial number against the private key the product was built with.
    ''' </summary>
    Public Class classLicense

        ''' <summary>
        ''' privateKey is the product's key, log the log to write to (may be Nothing); refusing
        ''' needs neither.
        ''' </summary>
        Public Sub New(ByVal privateKey As String, ByVal log As classLogging)
        End Sub

        ''' <summary>
        ''' The result of checking serial. The stand-in knows no valid key, so the licence is never
        ''' currently valid, whatever the serial (also Nothing, when no serial is registered).
        ''' </summary>
        Public Function ValidateKey(ByVal serial As String) As classLicenseValidation
            Return New classLicenseValidation(False, False, Date.MinValue)
        End Function

    End Class

End Namespace
