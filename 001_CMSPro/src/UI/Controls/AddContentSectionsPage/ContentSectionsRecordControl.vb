#Region "Imports statements"

Option Strict On
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Web.UI.WebControls
Imports CMSPro.Business
Imports CMSPro.Data
Imports System.Web.UI.HtmlControls

#End Region

Namespace UI.Controls.AddContentSectionsPage

''' <summary>
''' Loading, binding and saving come from BaseContentSectionsRecordControl, so any override added
''' here changes how this page's record panel behaves.
''' </summary>
Public Class ContentSectionsRecordControl
	Inherits BaseContentSectionsRecordControl
        ' The BaseContentSectionsRecordControl implements the LoadData, DataBind and other
		' methods to load and display the data in a record control.

        ' This is the ideal place to add your code customizations. For example, you can override the LoadData, 
		' CreateWhereClause, DataBind, SaveData, GetUIData, and Validate methods.
    

End Class

End Namespace
