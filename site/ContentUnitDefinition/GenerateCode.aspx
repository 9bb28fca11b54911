<%@ Page Inherits="CMSPro.UI.GenerateCode" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="BaseClasses" Namespace="BaseClasses.Web.UI.WebControls" Assembly="BaseClasses" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Generate Code - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <BaseClasses:ScrollCoordinates id="ScrollCoordinates" runat="server" />
  <BaseClasses:BasePageSettings id="PageSettings" runat="server" />
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <h2>Generate Code</h2>
  <p><asp:Literal id="ltDemoMessage" runat="server" /></p>
  <p><asp:Literal id="ltIndexTitle" runat="server" /></p>
  <asp:TextBox id="txtIndexCode" runat="server" TextMode="MultiLine" ReadOnly="true" Rows="12" Columns="100" />
  <p><asp:Literal id="ltContentTitle" runat="server" /></p>
  <asp:TextBox id="txtContentCode" runat="server" TextMode="MultiLine" ReadOnly="true" Rows="12" Columns="100" />
  <p><asp:Literal id="ltCodeBehindTitle" runat="server" /></p>
  <asp:TextBox id="txtCodeBehindCode" runat="server" TextMode="MultiLine" ReadOnly="true" Rows="12" Columns="100" />
  <p><asp:Literal id="ltCodeBehindCTitle" runat="server" /></p>
  <asp:TextBox id="txtCodeBehindCodeC" runat="server" TextMode="MultiLine" ReadOnly="true" Rows="12" Columns="100" />
  <p><asp:Literal id="ltCodeBehindC2Title" runat="server" /></p>
  <asp:TextBox id="txtCodeBehindCodeC2" runat="server" TextMode="MultiLine" ReadOnly="true" Rows="12" Columns="100" />
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
