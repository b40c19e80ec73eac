<%@ Page Language="VB" MasterPageFile="~/Admin.Master" AutoEventWireup="false" CodeBehind="AdminEquips.aspx.vb" Inherits="MelriVo.AdminEquips" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <p><asp:Button ID="btnAddNew" runat="server" Text="Add New" /></p>
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" AutoGenerateColumns="False">
        <Columns>
            <asp:HyperLinkField HeaderText="Name" DataTextField="fldName" DataNavigateUrlFields="fldID" DataNavigateUrlFormatString="AdminPreOwn.aspx?id={0}" />
            <asp:BoundField HeaderText="Order" DataField="fldOrder" />
        </Columns>
    </asp:GridView>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:ConnectionString %>"
        SelectCommand="SELECT fldID, fldName, fldOrder FROM PreOwnedEquipment ORDER BY fldOrder" />
</asp:Content>
