<%@ Page Language="VB" MasterPageFile="~/Admin.Master" AutoEventWireup="false" CodeBehind="AdminPreOwn.aspx.vb" Inherits="MelriVo.AdminPreOwn" %>
<%@ Register Assembly="InnovaStudio" Namespace="InnovaStudio" TagPrefix="editor" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <p>Name: <asp:TextBox ID="txtName" runat="server" />
        <asp:RequiredFieldValidator ID="vldName" runat="server" ControlToValidate="txtName" ErrorMessage="Name is required" /></p>
    <p>Order: <asp:TextBox ID="txtOrder" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtOrder" ErrorMessage="Order is required" /></p>
    <p>Picture: <asp:FileUpload ID="uplImage" runat="server" /></p>
    <editor:WYSIWYGEditor ID="oEdit1" runat="server" Rows="15" Columns="80" />
    <p><asp:Button ID="btnSave" runat="server" Text="Save" />
        <asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" />
        <asp:Button ID="btnDelete" runat="server" Text="Delete" CausesValidation="false" /></p>
    <asp:TextBox ID="txtID" runat="server" Visible="false" />
</asp:Content>
