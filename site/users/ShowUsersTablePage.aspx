<%@ Page Inherits="CMSPro.UI.Pages.ShowUsersTablePage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Pagination" Src="../Shared/Pagination.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="ThemeButton" Src="../Shared/ThemeButton.ascx" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.ShowUsersTablePage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Users - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:UsersTableControl runat="server" id="UsersTableControl">
    <h1><asp:Literal id="UsersTitle" runat="server" Text="Users" /></h1>
    <p class="searchArea">
      <asp:TextBox id="UsersSearchArea" runat="server" Columns="40" ToolTip="Search full name and user name" />
      <script type="text/javascript">CMSProAutoComplete("UsersSearchArea", "GetAutoCompletionList_UsersSearchArea", 10);</script>
      <CMSPro:ThemeButton id="UsersSearchButton" runat="server" Text="Search" />
    </p>
    <p class="tableButtons">
      <asp:ImageButton id="UsersNewButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/new.png" AlternateText="New" ToolTip="Add a user" />
      <asp:ImageButton id="UsersDeleteButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/delete.png" AlternateText="Delete selected" ToolTip="Delete the checked users" />
    </p>
    <table class="recordTable">
      <tr>
        <th><asp:CheckBox id="UsersToggleAll" runat="server" ToolTip="Check or uncheck all" onclick="cmsproToggleAll(this, 'UsersRecordRowSelection');" /></th>
        <th></th>
        <th><asp:LinkButton id="emailLabel1" runat="server" CausesValidation="false" Text="Email" /></th>
        <th><asp:LinkButton id="fullnameLabel" runat="server" CausesValidation="false" Text="Full Name" /></th>
        <th><asp:LinkButton id="usernameLabel1" runat="server" CausesValidation="false" Text="User Name" /></th>
      </tr>
      <asp:Repeater id="UsersTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:UsersTableControlRow runat="server" id="UsersTableControlRow">
      <tr>
        <td><asp:CheckBox id="UsersRecordRowSelection" runat="server" /></td>
        <td class="rowButtons">
          <asp:ImageButton id="UsersRowViewButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/view.png" AlternateText="View" ToolTip="View this user" />
          <asp:ImageButton id="UsersRowEditButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/edit.png" AlternateText="Edit" ToolTip="Edit this user" />
          <asp:ImageButton id="UsersRowDeleteButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/delete.png" AlternateText="Delete" ToolTip="Delete this user" />
        </td>
        <td><asp:Literal id="email" runat="server" /></td>
        <td><asp:Literal id="fullname" runat="server" /></td>
        <td><asp:Literal id="UserName1" runat="server" /></td>
      </tr>
        </Ctl:UsersTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
    <p><asp:Label id="UsersTotalItems" runat="server" /> users</p>
    <CMSPro:Pagination id="UsersPagination" runat="server" />
  </Ctl:UsersTableControl>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
