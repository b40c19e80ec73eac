Imports System.Web
Imports System.Web.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data.SqlTypes
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration

Partial Public Class AdminPage
    Inherits Functions

    ''' <summary>
    ''' Only a numeric id in the query string opens the page; anything else, including a missing id,
    ''' sends the user back to the page list. The id is copied into txtID on every such request, so
    ''' btnSave_Click can read it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim id As String = Trim(Request.QueryString("id"))
        If IsNumeric(id) Then
            Master.SetHeader("Edit This Page")
            ' The configured title setting is used as a prefix, so a setting of "Site - " gives
            ' "Site - Edit Page".
            Page.Header.Title = ConfigurationManager.AppSettings.Item("title") & "Edit Page"
            txtID.Text = id
            ' Database values are loaded only on the first request, so that on postback the user's
            ' edits are not overwritten before btnSave_Click reads them.
            If Page.IsPostBack = False Then
                Call LoadMe(id)
            End If
        Else
            Response.Redirect("AdminPages.aspx")
        End If
        txtTitle.Focus()
    End Sub

    ''' <summary>
    ''' Fills the edit controls from the pages row whose fldID matches id, binding id as an Int
    ''' parameter rather than placing it in the SQL text. If no row matches, the controls keep their
    ''' current values.
    ''' </summary>
    Protected Sub LoadMe(ByVal id As Object)
        Dim cmd As SqlCommand = New SqlCommand
        Dim conn As SqlConnection = _
            New SqlConnection( _
        ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)

        Try
            cmd.CommandText = "SELECT * FROM pages WHERE fldID = @ID"
            Dim param As New Data.SqlClient.SqlParameter("@ID", Data.SqlDbType.Int)
            param.Value = id
            cmd.Parameters.Add(param)
            cmd.Connection = conn
            conn.Open()
            Dim rdr As SqlDataReader = cmd.ExecuteReader()
            ' Only the first returned row is used.
            If (rdr.Read()) Then
                txtID.Text = id
                lblName.Text = rdr.Item("fldName")
                txtTitle.Text = rdr.Item("fldTitle")
                txtHeader.Text = rdr.Item("fldHeader")
                oEdit1.Text = rdr.Item("fldContent")
                txtDesc.Text = rdr.Item("fldDescription")
                txtKeywords.Text = rdr.Item("fldKeywords")
            End If
        Catch ex As Exception
            ' Any failure while opening or reading is shown through the master page instead of
            ' being raised to the caller.
            Master.ShowMessage(ex.ToString)
        Finally
            ' Closing in Finally releases the connection whether or not the read succeeded.
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the form to the pages table and returns to the list on success; on failure the error
    ''' is shown and the user stays on the form.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim id As String = txtID.Text
        Dim cmd As New SqlCommand
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)

        Try

            ' A non-empty txtID selects an UPDATE of that row. An empty one selects an INSERT,
            ' which supplies no fldID value.
            If txtID.Text <> "" Then
                cmd.CommandText = "UPDATE pages SET fldName=@Name,fldTitle=@Title,fldHeader=@Header,fldContent=@Text," & _
                    "fldDescription=@Desc,fldKeywords=@Keywords " & _
                    "WHERE fldID = @ID"
                Dim param As New Data.SqlClient.SqlParameter("@ID", Data.SqlDbType.Int)
                param.Value = txtID.Text
                cmd.Parameters.Add(param)
            Else
                cmd.CommandText = "INSERT INTO pages " & _
                    "(fldName,fldTitle,fldHeader,fldContent,fldDescription,fldKeywords) VALUES(@Name,@Title,@Header,@Text,@Desc,@Keywords)"
            End If
            ' The name is taken from the label that LoadMe filled, not from an input box, so
            ' saving writes the stored name back unchanged.
            Dim param1 As New Data.SqlClient.SqlParameter("@Name", Data.SqlDbType.VarChar)
            param1.Value = lblName.Text
            cmd.Parameters.Add(param1)
            Dim param2 As New Data.SqlClient.SqlParameter("@Title", Data.SqlDbType.VarChar)
            param2.Value = txtTitle.Text
            cmd.Parameters.Add(param2)
            Dim param3 As New Data.SqlClient.SqlParameter("@Header", Data.SqlDbType.VarChar)
            param3.Value = txtHeader.Text
            cmd.Parameters.Add(param3)
            ' Content is bound with the Text type, unlike the VarChar type used for the other
            ' fields.
            Dim param4 As New Data.SqlClient.SqlParameter("@Text", Data.SqlDbType.Text)
            param4.Value = oEdit1.Text
            cmd.Parameters.Add(param4)
            Dim param5 As New Data.SqlClient.SqlParameter("@Desc", Data.SqlDbType.VarChar)
            param5.Value = txtDesc.Text
            cmd.Parameters.Add(param5)
            Dim param6 As New Data.SqlClient.SqlParameter("@Keywords", Data.SqlDbType.VarChar)
            param6.Value = txtKeywords.Text
            cmd.Parameters.Add(param6)

            cmd.Connection = conn
            conn.Open()
            cmd.ExecuteNonQuery()
            ' The redirect is reached only after ExecuteNonQuery returns without an exception.
            Response.Redirect("AdminPages.aspx")
        Catch ex As Exception
            Master.ShowMessage(ex.ToString)
        Finally
            conn.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Leaves without saving, so nothing on the form is written.
    ''' </summary>
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Response.Redirect("AdminPages.aspx")
    End Sub
End Class
