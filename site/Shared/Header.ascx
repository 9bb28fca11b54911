<%@ Control Inherits="CMSPro.UI.Header" %>
<div class="pageHeader">
  <asp:HyperLink id="SiteTitle" runat="server" CssClass="siteTitle" NavigateUrl="~/Default.aspx" Text="CMSPro" />
  <span class="signedInUser">
    <asp:Literal id="SignedInUser" runat="server" />
    <asp:LinkButton id="SignOut" runat="server" CausesValidation="false" Text="Sign out" />
  </span>
</div>
