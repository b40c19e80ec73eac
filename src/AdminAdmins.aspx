<%@ Page Language="VB" MasterPageFile="~/Admin.Master" AutoEventWireup="false" CodeBehind="AdminAdmins.aspx.vb" Inherits="MelriVo.AdminAdmins" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <p><asp:Button ID="btnAddNew" runat="server" Text="Add New" /></p>
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" AutoGenerateColumns="False">
        <Columns>
            <asp:HyperLinkField HeaderText="Name" DataTextField="fldName" DataNavigateUrlFields="fldID" DataNavigateUrlFormatString="AdminAdmin.aspx?id={0}" />
        </Columns>
    </asp:GridView>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:ConnectionString %>"
        SelectCommand="SELECT fldID, fldName FROM Admins ORDER BY fldName" />
</asp:Content>
