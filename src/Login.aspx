<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Login" %>
<html>
<head><title>Biz - Login</title></head>
<body>
<form id="Form1" runat="server">
<h2>Biz Help Desk</h2>
<div>Login ID <asp:TextBox ID="LoginID" runat="server" /></div>
<div>Password <asp:TextBox ID="Password" TextMode="Password" runat="server" /></div>
<div><asp:Button ID="LoginButton" Text="Login" runat="server" /></div>
<asp:Literal ID="ErrorMessage" runat="server" EnableViewState="False" />
</form>
</body>
</html>
