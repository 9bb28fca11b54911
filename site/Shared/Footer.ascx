<%@ Control Inherits="CMSPro.UI.Footer" %>
<div class="pageFooter">
  <asp:Literal id="Copyright" runat="server" Text="Copyright &copy; CMSPro. All rights reserved." />
</div>
