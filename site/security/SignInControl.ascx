<%@ Control Inherits="CMSPro.UI.Controls.SignIn_Control.SignInControl" %>
<div class="signin">
  <h2>Sign in</h2>
  <table>
    <tr><td><asp:Label runat="server" AssociatedControlID="UserName" Text="User name" /></td>
        <td><asp:TextBox runat="server" id="UserName" /></td></tr>
    <tr><td><asp:Label runat="server" AssociatedControlID="Password" Text="Password" /></td>
        <td><asp:TextBox runat="server" id="Password" TextMode="Password" /></td></tr>
    <tr><td></td><td><asp:Button runat="server" id="SignInButton" Text="Sign in" /></td></tr>
  </table>
  <asp:Label runat="server" id="Message" CssClass="error" EnableViewState="false" />
</div>
