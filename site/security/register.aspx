<%@ Page Inherits="CMSPro.UI.Pages.Register" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="ThemeButton" Src="../Shared/ThemeButton.ascx" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Register - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <h2>Register CMSPro</h2>
  <p>Generating code needs a registered licence. Enter the serial number you received.</p>
  <p>
    <asp:Label id="SerialLabel" runat="server" AssociatedControlID="Serial" Text="Serial number" />
    <asp:TextBox id="Serial" runat="server" Columns="40" MaxLength="200" />
    <CMSPro:ThemeButton id="RegisterButton" runat="server" Text="Register" />
  </p>
  <p><asp:Literal id="Message" runat="server" /></p>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
