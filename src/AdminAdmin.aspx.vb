''' <summary>
''' Adds, edits and deletes one row of the Admins table, chosen by a numeric id in the query string.
''' Page_Load picks the mode: with an id it copies it into txtID and fills the name on the first
''' request, and without one it hides Delete. btnSave_Click and btnDelete_Click read the key back
''' from txtID, so that text box carries the state between requests, and an empty txtID makes Save
''' insert instead of update. Each handler opens its own connection, closes it in Finally, shows any
''' error through the master page's ShowMessage and returns to AdminAdmins.aspx after its statement
''' ran.
''' </summary>
Public Class AdminAdmin
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing id gives an empty string here, which IsNumeric rejects, so the page opens in
        ' add mode.
        Dim id As String = Trim(Request.QueryString("id"))
        If IsNumeric(id) Then
            Master.SetHeader("Edit This Administrator")
            Page.Header.Title = ConfigurationManager.AppSettings("title") & "Edit Administrator"
            txtID.Text = id
            ' Page_Load runs before the button handlers, so reloading on a postback would replace
            ' the name the user typed before btnSave_Click saves it.
            If Not Page.IsPostBack Then
                LoadMe(id)
                ' When the user declines, confirm returns false and the browser sends no postback,
                ' so btnDelete_Click never runs.
                btnDelete.Attributes.Add("onclick", "return confirm('Confirm Delete Of This Administrator?');")
            End If
        Else
            Master.SetHeader("Add A New Administrator")
            Page.Header.Title = ConfigurationManager.AppSettings("title") & "Add Administrator"
            btnDelete.Visible = False
        End If

        txtName.Focus()
    End Sub

    Protected Sub LoadMe(ByVal id As Object)
        Dim sqlComNav As New SqlCommand
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)

        Try
            sqlComNav.CommandText = "SELECT * FROM Admins WHERE fldID = @ID"
            sqlComNav.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int)).Value = id
            sqlComNav.Connection = conn
            conn.Open()
            Dim objReader As SqlDataReader
            objReader = sqlComNav.ExecuteReader()

            ' With no matching row the name stays empty while txtID keeps the id, so a later Save
            ' runs an UPDATE that changes nothing.
            If objReader.Read Then
                txtID.Text = id
                txtName.Text = objReader("fldName")
            End If
        Catch ex As Exception
            Master.ShowMessage(ex.ToString())
        Finally
            conn.Close()
        End Try

    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim sqlComNav As New SqlCommand
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
        Try
            ' For ?id=3, txtID holds "3" and the row with fldID 3 is updated; without an id it is
            ' empty and a new row is inserted.
            If txtID.Text <> "" Then
                sqlComNav.CommandText = "UPDATE Admins SET fldName=@Name WHERE fldID = @ID"
                sqlComNav.Parameters.Add(New SqlParameter("@ID", SqlDbType.BigInt)).Value = txtID.Text
            Else
                sqlComNav.CommandText = "INSERT INTO Admins (fldName) VALUES(@Name)"
            End If

            sqlComNav.Parameters.Add(New SqlParameter("@Name", SqlDbType.VarChar)).Value = txtName.Text
            sqlComNav.Connection = conn

            conn.Open()
            sqlComNav.ExecuteNonQuery()
            Response.Redirect("AdminAdmins.aspx")
        Catch ex As Exception
            Master.ShowMessage(ex.ToString())
        Finally
            conn.Close()
        End Try

    End Sub

    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Response.Redirect("AdminAdmins.aspx")
    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim sqlComNav As New SqlCommand
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)

        Try
            sqlComNav.CommandText = "DELETE FROM Admins WHERE fldID = @ID"
            sqlComNav.Parameters.Add(New SqlParameter("@ID", SqlDbType.BigInt)).Value = txtID.Text
            sqlComNav.Connection = conn
            conn.Open()
            sqlComNav.ExecuteNonQuery()
            Response.Redirect("AdminAdmins.aspx")
        Catch ex As Exception
            Master.ShowMessage(ex.ToString())
        Finally
            conn.Close()
        End Try

    End Sub
End Class
