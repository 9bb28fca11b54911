Imports System.Web.UI.WebControls

Namespace UI

''' <summary>
''' A themed link button (Shared/ThemeButton.ascx) wrapping the LinkButton "Button". Its caption
''' comes from the Text attribute in the page markup.
''' </summary>
Public Class ThemeButton
    Inherits System.Web.UI.UserControl
    Implements IThemeButton

    Private _text As String

    Public ReadOnly Property Button() As LinkButton Implements IThemeButton.Button
        Get
            Return CType(Me.FindControl("Button"), LinkButton)
        End Get
    End Property

    Public Overrides Property Visible() As Boolean Implements IThemeButton.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' The caption of the button. A value set before the button exists is applied in Init.
    ''' </summary>
    Public Property Text() As String
        Get
            If Me.Button IsNot Nothing Then
                Return Me.Button.Text
            End If
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
            If Me.Button IsNot Nothing Then
                Me.Button.Text = value
            End If
        End Set
    End Property

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        If _text IsNot Nothing AndAlso Me.Button IsNot Nothing Then
            Me.Button.Text = _text
        End If
        MyBase.OnInit(e)
    End Sub

End Class
End Namespace
