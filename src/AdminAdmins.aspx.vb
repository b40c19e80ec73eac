Imports System.Configuration

Partial Public Class AdminAdmins
    Inherits System.Web.UI.Page

    'page load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Master.SetHeader("Administrators")

        ' Any separator must come from the setting itself; a missing key leaves just the page
        ' name.
        Page.Header.Title = ConfigurationManager.AppSettings("title") & "Administrators"
    End Sub 'page load

    '**** Add New button ****
    Protected Sub btnAddNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNew.Click

        Response.Redirect("AdminAdmin.aspx")

    End Sub
    '**** end Add New button ****
End Class
