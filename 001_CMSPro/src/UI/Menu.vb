Imports System.Web.UI.WebControls

Namespace UI

''' <summary>
''' The page menu (Shared/Menu.ascx): one link per child of the site map's root node. The site
''' map provider (MenuXmlSiteMapProvider) leaves out the nodes the user's roles do not allow.
''' </summary>
Public Class Menu
    Inherits BaseApplicationMenuControl
    Implements IMenu

    Public Overrides Property Visible() As Boolean Implements IMenu.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Dim items As System.Web.UI.Control = Me.FindControl("MenuItems")
        Dim root As System.Web.SiteMapNode = System.Web.SiteMap.RootNode
        If items Is Nothing OrElse root Is Nothing Then
            Return
        End If
        Dim current As System.Web.SiteMapNode = System.Web.SiteMap.CurrentNode
        ' The provider's GetChildNodes leaves out the nodes the user may not see (Mono's
        ' SiteMapNode.ChildNodes does not).
        For Each node As System.Web.SiteMapNode In root.Provider.GetChildNodes(root)
            Dim item As New System.Web.UI.HtmlControls.HtmlGenericControl("li")
            If current IsNot Nothing AndAlso (current Is node OrElse current.IsDescendantOf(node)) Then
                item.Attributes("class") = "selected"
            End If
            Dim link As New HyperLink()
            link.NavigateUrl = node.Url
            link.Text = System.Web.HttpUtility.HtmlEncode(node.Title)
            item.Controls.Add(link)
            items.Controls.Add(item)
        Next
    End Sub

End Class
End Namespace
