Namespace UI.Pages

  Partial Public Class ShowProjectsPage
    Inherits CMSPro.Business.ShowProjectsPage

  End Class

End Namespace
