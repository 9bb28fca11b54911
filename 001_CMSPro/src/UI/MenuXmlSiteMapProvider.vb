#Region "Imports Namespaces"

Imports System
Imports System.Web
Imports System.Web.Caching
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.Configuration
Imports System.Security.Permissions

Imports BaseClasses.Utils

#End Region

Namespace UI
''' <summary>
''' Summary of MenuXmlSiteMapProvider.
''' </summary>
''' <remarks></remarks>
Public Class MenuXmlSiteMapProvider
    Inherits System.Web.XmlSiteMapProvider
        
    ''' <summary>
    ''' Returns true for any node with zero count Roles collection.
    ''' </summary>
    ''' <param name="context">The HttpContext object within which the current page is running.</param>
    ''' <param name="node">The SiteMapNode object for which to determine accessibility.</param>
    ''' <returns>True if the specified SiteMapNode is accessible to the user; otherwise, false.</returns>
    Public Overrides Function IsAccessibleToUser(context As System.Web.HttpContext, node As System.Web.SiteMapNode) As Boolean
        
        ' A node that lists no roles is shown to everyone, including anonymous users, and the role
        ' check below never runs for it.
        If (node.Roles.Count = 0) Then
            Return True
        End If
        
        ' Otherwise SecurityControls.IsUserInRole decides against the node's roles alone. The base
        ' provider's own access rule is not consulted.
        Return SecurityControls.IsUserInRole(context, node.Roles)
    End Function
    
End Class
End Namespace
