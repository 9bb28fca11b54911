<%@ Control Inherits="CMSPro.UI.ThemeButton" %>
<asp:LinkButton id="Button" runat="server" CssClass="themeButton" />
