' Stand-in for the result type of PG.SerialKeyMaker.Utility.API.classLicense.ValidateKey, written
' from its caller (002_CMSProUI/src/GenerateCode.aspx.vb); the type name is the stand-in's own.

Namespace PG.SerialKeyMaker.Utility.API

    ''' <summary>
    ''' Whether a serial is valid now, whether it is a time-limited (demo) licence, and until when.
    ''' </summary>
    Public Class classLicenseValidation

        Private ReadOnly _isCurrentlyValid As Boolean
        Private ReadOnly _expires As Boolean
        Private ReadOnly _dateValidThrough As Date

        Public Sub New(ByVal isCurrentlyValid As Boolean, ByVal expires As Boolean, ByVal dateValidThrough As Date)
            _isCurrentlyValid = isCurrentlyValid
            _expires = expires
            _dateValidThrough = dateValidThrough
        End Sub

        Public ReadOnly Property IsCurrentlyValid() As Boolean
            Get
                Return _isCurrentlyValid
            End Get
        End Property

        Public ReadOnly Property Expires() As Boolean
            Get
                Return _expires
            End Get
        End Property

        Public ReadOnly Property DateValidThrough() As Date
            Get
                Return _dateValidThrough
            End Get
        End Property

    End Class

End Namespace
