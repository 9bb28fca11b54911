Imports Microsoft.VisualBasic
Namespace UI.Controls.ShowContentSectionsTablePage
Public Class ContentSectionsTableControlRow
	Inherits BaseContentSectionsTableControlRow
	' The BaseContentSectionsTableControlRow implements the DataBinding and Saving logic
	' for the ContentSectionsTableControlRow control.

End Class

Public Class ContentSectionsTableControl
	Inherits BaseContentSectionsTableControl

	Public Sub New()
	End Sub

    Public Overrides Function CreateWhereClause() As BaseClasses.Data.WhereClause
		' This CreateWhereClause is used for loading the data.
		' The CreateWhereClause function of the BaseContentSectionsTableControl
		' returns the value of the ClientWhereClause property

		'       If you want to add additional where clauses to the ClientWhereClause
		' then use the following code:
		'  Dim wc As WhereClause = MyBase.CreateWhereClause ()
		'  Add your where clauses to wc...
		'  Return wc
		Dim wc As BaseClasses.Data.WhereClause = MyBase.CreateWhereClause()
		
		' The base clause may be Nothing, so start an empty one before adding the filters below.
		If IsNothing(wc) Then
  			wc = New BaseClasses.Data.WhereClause()
  		End If  
  		' Rows are always limited to the session's default project. DefaultProjectID must be in
  		' the session, because ToString on a missing value throws.
  		wc.iAND(Business.ContentSectionsTable.ProjectID, BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, CType(System.Web.HttpContext.Current.Session("DefaultProjectID"),String).ToString())
  		' Users whose role ends in "4" see only the sections they own.
  		If Right(Page.SystemUtils.GetUserRole,1)="4" Then
  			wc.iAND(Business.ContentSectionsTable.ContentOwner, BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, Page.SystemUtils.GetUserID())
  		End If
		Return wc
	End Function
End Class

End Namespace
