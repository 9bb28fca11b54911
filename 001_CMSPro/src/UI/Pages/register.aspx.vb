Namespace UI.Pages

''' <summary>
''' security/register.aspx: takes a licence serial number and stores it where
''' GenerateCode.ReadSerialNumber reads it (HKLM, through Microsoft.Win32.Registry). Open to
''' everyone, as GenerateCode sends every visitor without a valid licence here.
''' </summary>
Partial Public Class Register
    Inherits BaseApplicationPage

    ' The key and value name GenerateCode.ReadSerialNumber passes to GetRegValue.
    Private Const SerialKeyName As String = "SOFTWARE\Logical Developers\Logical CMS\1.1"
    Private Const SerialValueName As String = "Serial"

    Protected WithEvents Serial As System.Web.UI.WebControls.TextBox
    Protected WithEvents RegisterButton As CMSPro.UI.ThemeButton
    Protected WithEvents Message As System.Web.UI.WebControls.Literal
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    Public Overrides Function GetAuthorizedRoles() As String
        Return ""
    End Function

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' The handler goes on the LinkButton inside the ThemeButton, which raises no Click of its
        ' own. Attaching it in Init puts it in place before postback events are raised.
        AddHandler RegisterButton.Button.Click, AddressOf RegisterButton_Click
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            ' This is set only on the first request, because the ValidationSummary keeps
            ' HeaderText in view state across postbacks.
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
        End If
    End Sub

    Private Sub RegisterButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Trimming makes input of only spaces count as empty, and keeps surrounding spaces out of
        ' the stored serial.
        Dim serialNumber As String = Me.Serial.Text.Trim()
        If serialNumber = "" Then
            Me.Message.Text = "Please enter a serial number."
            Return
        End If
        Try
            ' CreateSubKey opens the key, or creates it with any missing parents. Writing under
            ' HKLM needs registry write rights for the process; without them this throws, and the
            ' Catch below reports it. Using closes the key handle.
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(SerialKeyName)
                ' A string value is stored as REG_SZ and replaces any serial stored earlier.
                key.SetValue(SerialValueName, serialNumber)
            End Using
            Me.Message.Text = "The serial number has been stored."
        Catch ex As Exception
            ' A Literal writes its text into the page as it stands, so the exception message is
            ' HTML-encoded first.
            Me.Message.Text = "The serial number could not be stored: " & System.Web.HttpUtility.HtmlEncode(ex.Message)
        End Try
    End Sub

End Class

End Namespace
