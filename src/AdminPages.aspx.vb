Imports System.Web
Imports System.Web.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Configuration

Partial Public Class AdminPages
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets the master page header and builds the browser title by appending "Pages" to the
    ''' configured title setting; nothing else happens on load.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Master.SetHeader("Pages")
        Page.Header.Title = ConfigurationManager.AppSettings.Item("title") & "Pages"
    End Sub

End Class
