Imports System.Web
Imports System.Web.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Configuration

Partial Public Class AdminPreOwns
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets the master page header and appends "Equipment" to the configured title setting to form
    ''' the browser title.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Master.SetHeader("Equipment")
        Page.Header.Title = ConfigurationManager.AppSettings.Item("title") & "Equipment"
    End Sub

    ''' <summary>
    ''' Opens AdminPreOwn.aspx with no query string, so that page receives no record id.
    ''' </summary>
    Protected Sub btnAddNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddNew.Click
        Response.Redirect("AdminPreOwn.aspx")
    End Sub
End Class
