<%@ Page Language="VB" MasterPageFile="~/Admin.Master" AutoEventWireup="false" CodeBehind="AdminAdmin.aspx.vb" Inherits="MelriVo.AdminAdmin" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <p>Name: <asp:TextBox ID="txtName" runat="server" />
        <asp:RequiredFieldValidator ID="vldName" runat="server" ControlToValidate="txtName" ErrorMessage="Name is required" /></p>
    <p><asp:Button ID="btnSave" runat="server" Text="Save" />
        <asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" />
        <asp:Button ID="btnDelete" runat="server" Text="Delete" CausesValidation="false" /></p>
    <asp:TextBox ID="txtID" runat="server" Visible="false" />
</asp:Content>
