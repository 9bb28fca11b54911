Imports System.Web.UI.WebControls

Namespace UI

''' <summary>
''' The pager user control (Shared/Pagination.ascx) the table controls drive through IPagination.
''' The buttons and boxes are the .ascx children with the IDs of the interface members.
''' </summary>
Public Class Pagination
    Inherits System.Web.UI.UserControl
    Implements IPagination

    ''' <summary>
    ''' Each property looks its child up by ID on every call. A missing ID gives Nothing. A child of
    ''' another type makes CType throw, so the IDs and control types in the .ascx must match these
    ''' exactly.
    ''' </summary>
    Public ReadOnly Property FirstPage() As ImageButton Implements IPagination.FirstPage
        Get
            Return CType(Me.FindControl("FirstPage"), ImageButton)
        End Get
    End Property

    Public ReadOnly Property PreviousPage() As ImageButton Implements IPagination.PreviousPage
        Get
            Return CType(Me.FindControl("PreviousPage"), ImageButton)
        End Get
    End Property

    Public ReadOnly Property NextPage() As ImageButton Implements IPagination.NextPage
        Get
            Return CType(Me.FindControl("NextPage"), ImageButton)
        End Get
    End Property

    Public ReadOnly Property LastPage() As ImageButton Implements IPagination.LastPage
        Get
            Return CType(Me.FindControl("LastPage"), ImageButton)
        End Get
    End Property

    ''' <summary>
    ''' CurrentPage and PageSize are TextBoxes, so their values come back as text typed by the user,
    ''' not as numbers.
    ''' </summary>
    Public ReadOnly Property CurrentPage() As TextBox Implements IPagination.CurrentPage
        Get
            Return CType(Me.FindControl("CurrentPage"), TextBox)
        End Get
    End Property

    Public ReadOnly Property PageSize() As TextBox Implements IPagination.PageSize
        Get
            Return CType(Me.FindControl("PageSize"), TextBox)
        End Get
    End Property

    Public ReadOnly Property PageSizeButton() As LinkButton Implements IPagination.PageSizeButton
        Get
            Return CType(Me.FindControl("PageSizeButton"), LinkButton)
        End Get
    End Property

    ''' <summary>
    ''' TotalItems and TotalPages are Labels, so they only display. Unlike the TextBoxes, their text
    ''' is not part of the posted form.
    ''' </summary>
    Public ReadOnly Property TotalItems() As Label Implements IPagination.TotalItems
        Get
            Return CType(Me.FindControl("TotalItems"), Label)
        End Get
    End Property

    Public ReadOnly Property TotalPages() As Label Implements IPagination.TotalPages
        Get
            Return CType(Me.FindControl("TotalPages"), Label)
        End Get
    End Property

End Class
End Namespace
