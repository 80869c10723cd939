<%@ Page Language="C#" AutoEventWireup="false" Inherits="Biz.Browser" %>
<html>
<head>
  <title>Browser</title>
  <style type="text/css">div { margin: 2px 0; } .cap { font-size: smaller; color: #555; }</style>
</head>
<body>
  <form id="Form1" method="post" runat="server">
    <div><asp:Label ID="AboutLabel" runat="server" Text="About" /></div>
    <div><asp:Image ID="Image1" runat="server" /></div>
    <div><asp:Panel ID="Panel1" runat="server"></asp:Panel></div>
    <div><asp:HyperLink ID="HyperLink1" runat="server" Text="HyperLink1" NavigateUrl="#" /></div>
    <div><asp:Label ID="Label1" runat="server" /></div>
    <div><asp:Label ID="Label3" runat="server" /></div>
    <div><asp:Label ID="Label2" runat="server" /></div>
    <div><asp:Label ID="Label4" runat="server" /></div>
    <div><asp:Label ID="Label5" runat="server" /></div>
    <div><asp:Label ID="Label6" runat="server" /></div>
  </form>
</body>
</html>
