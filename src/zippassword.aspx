<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="zippassword.aspx.vb" Inherits="zippassword" %>
<html>
<body>
<form id="form1" runat="server">
Zip password: <asp:TextBox ID="ZipPassword" runat="server" TextMode="Password" />
<asp:Button ID="OKButton" runat="server" Text="OK" />
</form>
</body>
</html>
