<%@ Page Inherits="CMSPro.UI.Pages.SignIn" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="SignInControl" Src="SignInControl.ascx" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Sign in - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <CMSPro:SignInControl id="SignInControl" runat="server" />
  <CMSPro:Footer id="PageFooter" runat="server" />
</form>
</body>
</html>
