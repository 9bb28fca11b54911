Namespace UI.Pages

''' <summary>
''' ContentSections/EditContentSectionsPage.aspx?ContentSections=key: changes a section's name and
''' owner. Save stores them and Cancel drops them; both go back to the page the user came from
''' (the section list or the section's view), or to the section list.
''' </summary>
Partial Public Class EditContentSectionsPage
    Inherits BaseApplicationPage

    ''' <summary>
    ''' Used by ReturnUrl when no usable referrer was recorded.
    ''' </summary>
    Private Const LIST_URL As String = "../ContentSections/ShowContentSectionsTablePage.aspx"

    Protected WithEvents ContentSectionsRecordControl As CMSPro.UI.Controls.EditContentSectionsPage.ContentSectionsRecordControl
    Protected WithEvents SaveButton As CMSPro.UI.ThemeButton
    Protected WithEvents CancelButton As CMSPro.UI.ThemeButton
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    Protected Overridable Sub Page_InitializeEventHandlers(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        AddHandler Me.SaveButton.Button.Click, AddressOf SaveButton_Click
        AddHandler Me.CancelButton.Button.Click, AddressOf CancelButton_Click
        ' Lets Cancel leave even when the required fields are empty.
        Me.CancelButton.Button.CausesValidation = False
    End Sub

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Authorize(Me.GetAuthorizedRoles())
        If Not Me.IsPostBack Then
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
            ' Where Save and Cancel return to: the referring page of this site.
            Dim referrer As Uri = Me.Request.UrlReferrer
            ' Only a referrer with the same Authority (host and port) and a different path is
            ' kept, so Save never returns to this page itself or to another site; coming from
            ' ShowContentSectionsPage.aspx?ContentSections=7 stores that path with its query.
            If referrer IsNot Nothing AndAlso referrer.Authority = Me.Request.Url.Authority _
               AndAlso referrer.AbsolutePath <> Me.Request.Url.AbsolutePath Then
                ' Kept in view state because on a postback UrlReferrer is this page, not the one
                ' the user came from.
                Me.ViewState("ReturnUrl") = referrer.PathAndQuery
            End If
            ' keepInput is False on the first load, since there are no entries to keep yet.
            LoadData(False)
        ElseIf Me.Request("__EVENTTARGET") = "ChildWindowPostBack" Then
            ' A user was added in the popup: refill the owner list, keeping what was entered.
            LoadData(True)
        End If
    End Sub

    ''' <summary>
    ''' With keepInput the posted entries are read back after the reload, so a refreshed owner list
    ''' does not wipe the name being typed.
    ''' </summary>
    Public Sub LoadData(ByVal keepInput As Boolean)
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            Me.ContentSectionsRecordControl.LoadData()
            If keepInput Then Me.ContentSectionsRecordControl.GetUIData()
            Me.DataBind()
        Catch ex As Exception
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
    End Sub

    Public Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.IsValid Then
            Return
        End If
        Try
            BaseClasses.Utils.DbUtils.StartTransaction()
            ' A refresh of the posted page skips the save, but the user is still redirected.
            If Not Me.IsPageRefresh Then
                Me.ContentSectionsRecordControl.SaveData()
            End If
            Me.CommitTransaction(sender)
        Catch ex As Exception
            Me.RollBackTransaction(sender)
            Me.ErrorOnPage = True
            BaseClasses.Utils.MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            ' Returns without redirecting, so the page shows the alert with the entries intact.
            Return
        Finally
            BaseClasses.Utils.DbUtils.EndTransaction()
        End Try
        ' Both buttons use ReturnUrl, which falls back to the section list.
        Me.Response.Redirect(Me.ReturnUrl)
    End Sub

    Public Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Response.Redirect(Me.ReturnUrl)
    End Sub

    Private ReadOnly Property ReturnUrl() As String
        Get
            Dim url As String = CStr(Me.ViewState("ReturnUrl"))
            ' A missing key gives Nothing through CStr; a missing or empty value falls back to the
            ' list.
            If url Is Nothing OrElse url = "" Then
                Return LIST_URL
            End If
            Return url
        End Get
    End Property

End Class

End Namespace
