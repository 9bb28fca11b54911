Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Web.UI.WebControls
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace UI.Controls.ShowProjectsPage

 

''' <summary>
''' Adds nothing of its own; all loading, binding and saving comes from
''' BaseContentSectionsTableControl.
''' </summary>
Public Class ContentSectionsTableControl
        Inherits BaseContentSectionsTableControl

' The BaseContentSectionsTableControl implements the LoadData, DataBind and other
' methods to load and display the data in a table control.
        

    End Class

End Namespace
