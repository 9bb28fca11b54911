Imports System.Web.UI

Namespace UI

    ''' <summary>
    ''' Base for record controls and table rows. Like BaseApplicationTableControl it is a plain
    ''' Control, not a naming container, so the IDs of its markup children stay page-wide.
    ''' The members the derived controls declare themselves (IsNewRecord, DataChanged, DataSource,
    ''' LoadData, SaveData, GetRecord, Page and so on) are deliberately not declared here.
    ''' </summary>
    Public Class BaseApplicationRecordControl
        Inherits System.Web.UI.Control

        ''' <summary>
        ''' Without a record there is nothing to fill placeholders from, so derived controls must
        ''' override this and pass their record to the overload below.
        ''' </summary>
        Public Overridable Function ModifyRedirectUrl(ByVal redirectUrl As String, _
            ByVal redirectArgument As String, ByVal bEncrypt As Boolean) As String
            Throw New System.Exception("This function should be implemented by inherited record control class.")
        End Function

        ''' <summary>
        ''' Replaces each {expression} in redirectUrl with the value of that expression on rec, by
        ''' the rules of BaseApplicationTableControl.ModifyRedirectUrl: {0}, {1} become the names
        ''' in redirectArgument; a token prefixed with another control's ID is left alone, one
        ''' prefixed with this control's ID is filled without the prefix; values are URL-encoded
        ''' unless NoUrlEncode:, and encrypted by the page when bEncrypt.
        ''' </summary>
        Public Overridable Function ModifyRedirectUrl(ByVal redirectUrl As String, _
            ByVal redirectArgument As String, _
            ByVal rec As BaseClasses.IRecord, ByVal bEncrypt As Boolean) As String

            ' The table control's implementation does the filling; it reads only ID (to match
            ' control prefixes) and Page (to encrypt), so a detached instance carrying this
            ' control's ID and page fills the tokens exactly as for this control.
            Dim tokenFiller As New BaseApplicationTableControl()
            tokenFiller.ID = Me.ID
            tokenFiller.Page = MyBase.Page
            Return tokenFiller.ModifyRedirectUrl(redirectUrl, redirectArgument, rec, bEncrypt)

        End Function

    End Class

End Namespace
