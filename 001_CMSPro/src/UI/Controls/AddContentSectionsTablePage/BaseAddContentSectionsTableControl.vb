' Gives the Add page's record control a focus step: on load it asks its page to focus the
' ContentOwner input, reaching the page through a typed Page property.
Namespace UI.Controls.AddContentSectionsTablePage

#Region "Section 1: This Namespace contains the Base User Interface Code for the Add form."

      #Region "BaseAddContentSectionsTableControl Class"
	
  

Public Class BaseAddContentSectionsTableControl
        Inherits AddContentSectionsTableControlRow

#Region "Event Handlers"

            Public Overridable Sub Control_Init(ByVal sender as System.Object, ByVal e as System.EventArgs) Handles MyBase.Init
            End Sub
            
            Public Overridable Sub Control_Load(ByVal sender as System.Object, ByVal e as System.EventArgs) Handles MyBase.Load

      	  ' No IsPostBack check guards this, so it runs on every load, postbacks included.
      	  Page.SetControlFocus("ContentOwner")
      	        End Sub

#End Region


#Region "Section 2: Do not modify this section."

        ''' <summary>
        ''' Hides the base Page with an AddContentSectionsPage-typed one; the CType throws if the
        ''' control sits on any other page type.
        ''' </summary>
        Public Overloads ReadOnly Property Page() As AddContentSectionsPage
            Get
                Return CType(MyBase.Page, AddContentSectionsPage)
            End Get
        End Property
	
#End Region

End Class

#End Region

#End Region
	
End Namespace
