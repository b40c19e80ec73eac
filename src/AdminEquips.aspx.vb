Imports System.Configuration

Partial Public Class AdminEquips
    Inherits System.Web.UI.Page

    'page load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Master.SetHeader("Equipment")

        ' Any separator must come from the setting itself; a missing key leaves just the page
        ' name.
        Page.Header.Title = ConfigurationManager.AppSettings("title") & "Equipment"
    End Sub 'page load

    '**** Add New button ****
    Protected Sub btnAddNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNew.Click

        Response.Redirect("AdminPreOwn.aspx")

    End Sub
    '**** end Add New button ****
End Class
