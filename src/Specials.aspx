<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="Specials.aspx.vb" Inherits="MelriVo.Specials" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title></title>
</head>
<body>
    <h1><asp:Label ID="lblHeader" runat="server" /></h1>
    <asp:Label ID="lblContent" runat="server" />
    <asp:Repeater ID="Repeater1" runat="server" DataSourceID="SqlDataSource1">
        <ItemTemplate>
            <h2><%# Eval("fldName") %></h2>
            <img src="Images/special/<%# Eval("fldID") %>.jpg" alt="<%# Eval("fldName") %>" />
            <%# Eval("fldDescription") %>
        </ItemTemplate>
    </asp:Repeater>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:ConnectionString %>"
        SelectCommand="SELECT fldID, fldName, fldDescription FROM Specials ORDER BY fldOrder" />
</body>
</html>
