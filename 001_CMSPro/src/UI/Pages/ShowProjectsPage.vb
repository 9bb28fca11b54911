Namespace Business

''' <summary>
''' Page logic of Projects/ShowProjectsPage.aspx, whose code-behind UI.Pages.ShowProjectsPage
''' adds nothing.
''' </summary>
Public Class ShowProjectsPage
    Inherits CMSPro.UI.BaseApplicationPage

End Class

End Namespace
