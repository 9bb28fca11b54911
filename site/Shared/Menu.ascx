<%@ Control Inherits="CMSPro.UI.Menu" %>
<ul class="menu">
  <asp:PlaceHolder id="MenuItems" runat="server" />
</ul>
