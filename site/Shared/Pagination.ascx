<%@ Control Inherits="CMSPro.UI.Pagination" %>
<span class="pagination">
  <asp:ImageButton id="FirstPage" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/first.png" AlternateText="&laquo;" ToolTip="First page" />
  <asp:ImageButton id="PreviousPage" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/previous.png" AlternateText="&lsaquo;" ToolTip="Previous page" />
  Page <asp:TextBox id="CurrentPage" runat="server" Columns="3" MaxLength="6" />
  of <asp:Label id="TotalPages" runat="server" />
  <asp:ImageButton id="NextPage" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/next.png" AlternateText="&rsaquo;" ToolTip="Next page" />
  <asp:ImageButton id="LastPage" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/last.png" AlternateText="&raquo;" ToolTip="Last page" />
  &nbsp;
  <asp:TextBox id="PageSize" runat="server" Columns="3" MaxLength="4" /> per page
  <asp:LinkButton id="PageSizeButton" runat="server" CausesValidation="false" Text="Go" ToolTip="Go to this page with this page size" />
  &nbsp;
  <asp:Label id="TotalItems" runat="server" /> items
</span>
