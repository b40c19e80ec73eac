<%@ Page Language="VB" MasterPageFile="~/Admin.Master" AutoEventWireup="false" CodeBehind="AdminPage.aspx.vb" Inherits="MelriVo.AdminPage" %>
<%@ Register Assembly="InnovaStudio" Namespace="InnovaStudio" TagPrefix="editor" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <p>Page: <asp:Label ID="lblName" runat="server" /></p>
    <p>Title: <asp:TextBox ID="txtTitle" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtTitle" ErrorMessage="Title is required" /></p>
    <p>Header: <asp:TextBox ID="txtHeader" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtHeader" ErrorMessage="Header is required" /></p>
    <p>Description: <asp:TextBox ID="txtDesc" runat="server" /></p>
    <p>Keywords: <asp:TextBox ID="txtKeywords" runat="server" /></p>
    <editor:WYSIWYGEditor ID="oEdit1" runat="server" Rows="15" Columns="80" />
    <p><asp:Button ID="btnSave" runat="server" Text="Save" />
        <asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" /></p>
    <asp:TextBox ID="txtID" runat="server" Visible="false" />
</asp:Content>
