Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI

Public Class Specials
    Inherits Functions

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sqlComNav As New SqlCommand
        Dim sHTML As String
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
        sHTML = ""
        Try
            ' Fetches the editable header and content stored in the Pages table for the row named
            ' "Specials.aspx".
            sqlComNav.CommandText = "SELECT fldName,fldContent,fldHeader FROM Pages WHERE fldName=@PageName"
            sqlComNav.Parameters.Add(New SqlParameter("@PageName", SqlDbType.VarChar)).Value = "Specials.aspx"
            sqlComNav.Connection = conn
            conn.Open()
            Dim objReader As SqlDataReader
            objReader = sqlComNav.ExecuteReader()

            If objReader.Read Then
                ' Each label is replaced only when its column is non-empty, so the label's own
                ' text stays otherwise.
                If objReader.Item("fldHeader") <> "" Then
                    lblHeader.Text = objReader.Item("fldHeader")
                End If
                If objReader.Item("fldContent") <> "" Then
                    lblContent.Text = objReader.Item("fldContent")
                End If
            End If
        Catch ex As Exception
            ' Any database or read failure replaces the content with a fixed message.
            lblContent.Text = "This page could not be loaded."
        Finally
            conn.Close()

        End Try
        ' Runs outside the Try, so the title is set even when loading failed.
        SetTitle(GetPageName, "")

    End Sub
End Class
