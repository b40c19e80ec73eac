<%@ Page Language="VB" MasterPageFile="~/Admin.Master" AutoEventWireup="false" CodeBehind="AdminPages.aspx.vb" Inherits="MelriVo.AdminPages" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" AutoGenerateColumns="False">
        <Columns>
            <asp:HyperLinkField HeaderText="Name" DataTextField="fldName" DataNavigateUrlFields="fldID" DataNavigateUrlFormatString="AdminPage.aspx?id={0}" />
            <asp:BoundField HeaderText="Title" DataField="fldTitle" />
        </Columns>
    </asp:GridView>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:ConnectionString %>"
        SelectCommand="SELECT fldID, fldName, fldTitle FROM Pages ORDER BY fldName" />
</asp:Content>
