Imports BaseClasses
Imports BaseClasses.Client
Imports BaseClasses.Utils

Namespace UI

''' <summary>
''' The pager of a table control: four page buttons, the 1-based current page and the page size
''' (with the button that applies them), and the totals the table fills in.
''' </summary>
Public Interface IPagination
    ReadOnly Property FirstPage() As System.Web.UI.WebControls.ImageButton
    ReadOnly Property PreviousPage() As System.Web.UI.WebControls.ImageButton
    ReadOnly Property NextPage() As System.Web.UI.WebControls.ImageButton
    ReadOnly Property LastPage() As System.Web.UI.WebControls.ImageButton
    ReadOnly Property CurrentPage() As System.Web.UI.WebControls.TextBox
    ReadOnly Property PageSize() As System.Web.UI.WebControls.TextBox
    ReadOnly Property PageSizeButton() As System.Web.UI.WebControls.LinkButton
    ReadOnly Property TotalItems() As System.Web.UI.WebControls.Label
    ReadOnly Property TotalPages() As System.Web.UI.WebControls.Label
End Interface
End Namespace
