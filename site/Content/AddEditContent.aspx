<%@ Page Inherits="CMSPro.UI.Pages.AddEditContent" AutoEventWireup="false" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="ThemeButton" Src="../Shared/ThemeButton.ascx" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Edit content - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server" enctype="multipart/form-data">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <h1><asp:Literal id="ContentTitle" runat="server" Text="Edit content" /></h1>
  <asp:PlaceHolder id="StoryList" runat="server" />
  <asp:Literal id="StoryTitle" runat="server" />
  <asp:PlaceHolder id="ContentFields" runat="server" />
  <p>
    <CMSPro:ThemeButton id="SaveButton" runat="server" Text="Save" />
    <CMSPro:ThemeButton id="CancelButton" runat="server" Text="Cancel" />
  </p>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
