Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI

Public Class AdminSpecials
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sets the header through the master page and prefixes the configured site title to the
        ' browser title.
        Master.SetHeader("Specials")
        Page.Header.Title = ConfigurationManager.AppSettings("title") & "Specials"
    End Sub

    Protected Sub btnAddNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNew.Click
        ' Opening the editor without an id puts it in add mode.
        Response.Redirect("AdminSpecial.aspx")
    End Sub
End Class
