' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Base of the application's menu control and the two page-level helper controls.

Namespace BaseClasses.Web.UI

    ''' <summary>Base of the generated menu user control (all behaviour is in the subclass).</summary>
    Public Class BaseMenuControl
        Inherits UserControl

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

End Namespace

Namespace BaseClasses.Web.UI.WebControls

    ''' <summary>Keeps the page's scroll position across postbacks (hidden field + script).</summary>
    Public Class ScrollCoordinates
        Inherits Control

        Private Const FieldName As String = "__SCROLLCOORDINATES"

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Dim cs As ClientScriptManager = Page.ClientScript
            Dim posted As String = Page.Request.Form(FieldName)
            cs.RegisterHiddenField(FieldName, If(posted, "0,0"))
            cs.RegisterStartupScript(GetType(ScrollCoordinates), FieldName, _
                "(function(){var f=document.getElementsByName('" & FieldName & "')[0];if(!f)return;" & _
                "var p=f.value.split(',');window.scrollTo(parseInt(p[0])||0,parseInt(p[1])||0);" & _
                "window.addEventListener('scroll',function(){f.value=(window.pageXOffset||0)+','+(window.pageYOffset||0);});})();", True)
        End Sub
    End Class

    ''' <summary>Page-settings placeholder control; renders nothing.</summary>
    Public Class BasePageSettings
        Inherits Control

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        End Sub
    End Class

End Namespace
