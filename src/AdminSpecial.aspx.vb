Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI

Public Class AdminSpecial
    Inherits Functions
    ''' <summary>
    ''' Virtual path where an upload is first saved as "&lt;id&gt;.tmp"; it is mapped to a physical
    ''' folder with Server.MapPath only inside btnSave_Click.
    ''' </summary>
    Dim sTempBase As String = "/Images/Temp"
    Dim sTempDirectory As String
    ''' <summary>
    ''' Virtual path mapped to the destination folder passed to ResizeImage for each special's
    ''' image.
    ''' </summary>
    Dim sAppBase As String = "/Images/special"
    Dim sAppDirectory As String
    ''' <summary>
    ''' Width value passed to ResizeImage for every uploaded image.
    ''' </summary>
    Dim iImageWidth As Int16 = 200

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A numeric id in the query string selects edit mode; a missing or non-numeric id selects
        ' add mode.
        Dim id As String = Trim(Request.QueryString("id"))
        If IsNumeric(id) Then
            Master.SetHeader("Edit This Equipment")
            Page.Header.Title = ConfigurationManager.AppSettings("title") & "Edit Equipment"
            ' Set on every request in edit mode, because btnSave_Click and btnDelete_Click both
            ' read the id from txtID, and a non-empty txtID makes save issue an UPDATE.
            txtID.Text = id
            ' Loading only on the first request stops the database values from overwriting what
            ' the user typed before the save postback.
            If Not Page.IsPostBack Then
                LoadMe(id)
                btnDelete.Attributes.Add("onclick", "return confirm('Confirm Delete Of This Equipment?');")
            End If
        Else
            Master.SetHeader("Add A New Equipment")
            Page.Header.Title = ConfigurationManager.AppSettings("title") & "Add Equipment"
            ' In add mode txtID stays empty, so a save inserts a new row.
            btnDelete.Visible = False
        End If

        txtName.Focus()
    End Sub

    Protected Sub LoadMe(ByVal id As Object)
        Dim sqlComNav As New SqlCommand
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)

        Try
            sqlComNav.CommandText = "SELECT * FROM Specials WHERE fldID = @ID"
            sqlComNav.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int)).Value = id
            sqlComNav.Connection = conn
            conn.Open()
            Dim objReader As SqlDataReader
            objReader = sqlComNav.ExecuteReader()

            ' If no row matches, the fields keep their current values while txtID still holds the
            ' id, so a later save runs an UPDATE that matches no row.
            If objReader.Read Then
                txtID.Text = id
                txtName.Text = objReader("fldName")
                oEdit1.Text = objReader("fldDescription")
                txtOrder.Text = objReader.Item("fldOrder")

            End If
        Catch ex As Exception
            ' Any failure, including a bad id value or a database error, is shown as the full
            ' exception text through the master page.
            Master.ShowMessage(ex.ToString())
        Finally
            conn.Close()
        End Try

    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim sqlComNav As New SqlCommand
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
        ' Holds the current id; for an insert it is replaced by the new identity, so the image
        ' file is named after the record just written.
        Dim Last_ID = txtID.Text
        Try
            If txtID.Text <> "" Then
                sqlComNav.CommandText = "UPDATE Specials SET fldName=@Name,fldDescription=@Desc,fldOrder=@Order WHERE fldID = @ID"
                sqlComNav.Parameters.Add(New SqlParameter("@ID", SqlDbType.BigInt)).Value = txtID.Text
            Else
                ' The batch ends with select scope_identity(), so ExecuteScalar below returns the
                ' identity of the row this INSERT created.
                sqlComNav.CommandText = "INSERT INTO Specials (fldName,fldDescription,fldOrder) VALUES(@Name,@Desc,@Order);select scope_identity();"
            End If

            sqlComNav.Parameters.Add(New SqlParameter("@Name", SqlDbType.VarChar)).Value = txtName.Text
            sqlComNav.Parameters.Add(New SqlParameter("@Desc", SqlDbType.VarChar)).Value = oEdit1.Text
            sqlComNav.Parameters.Add(New SqlParameter("@Order", SqlDbType.BigInt)).Value = txtOrder.Text
            sqlComNav.Connection = conn

            conn.Open()
            If txtID.Text <> "" Then
                sqlComNav.ExecuteNonQuery()
            Else
                Last_ID = sqlComNav.ExecuteScalar()
                ' Writing the new id back means a failure later in this method leaves the form in
                ' edit mode, so a retry updates instead of inserting a duplicate.
                txtID.Text = Last_ID
            End If

            sTempDirectory = Server.MapPath(sTempBase)
            sAppDirectory = Server.MapPath(sAppBase)

            Dim oFile As System.Web.HttpPostedFile = uplImage.PostedFile
            ' Trailing dots and spaces are stripped, so "test.aspx. " becomes "test.aspx" and the
            ' extension check below sees "aspx".
            Dim sFileName As String = System.IO.Path.GetFileName(oFile.FileName).TrimEnd("."c, " "c)
            ' Example: "Photo.JPG" gives "jpg"; with no dot, LastIndexOf returns -1, so the whole
            ' file name becomes the extension.
            Dim sFileExtension As String = sFileName.Substring(sFileName.LastIndexOf(".") + 1).ToLowerInvariant()
            ' Uploads typed application/octet-stream or application/xml, or carrying any listed
            ' extension, are skipped; the record is still saved and the redirect still happens.
            If Not ((oFile.ContentType.ToString() = "application/octet-stream") Or _
                    (oFile.ContentType.ToString() = "application/xml") Or _
                    (sFileExtension = "cgi") Or (sFileExtension = "pl") Or _
                    (sFileExtension = "asp") Or (sFileExtension = "aspx") Or _
                    (sFileExtension = "ashx") Or (sFileExtension = "asmx") Or _
                    (sFileExtension = "config") Or _
                    (sFileExtension = "php")) Then
                ' For record 42 the upload is saved as "42.tmp" in the temp folder, and that path,
                ' the image folder, the id, the width and True go to ResizeImage.
                oFile.SaveAs(sTempDirectory & "\" & Last_ID & ".tmp")
                ResizeImage(sTempDirectory & "\" & Last_ID & ".tmp", sAppDirectory, Last_ID, iImageWidth, True)
            End If
            oFile = Nothing
            ' Reached only when every earlier step succeeded; otherwise the Catch block shows the
            ' exception and the user stays on the form.
            Response.Redirect("AdminSpecials.aspx")
        Catch ex As Exception
            Master.ShowMessage(ex.ToString())
        Finally
            conn.Close()
        End Try

    End Sub

    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Response.Redirect("AdminSpecials.aspx")
    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim sqlComNav As New SqlCommand
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)

        Try
            sqlComNav.CommandText = "DELETE FROM Specials WHERE fldID = @ID"
            ' Uses the id kept in txtID by Page_Load; the button is hidden in add mode, so txtID
            ' is normally filled here.
            sqlComNav.Parameters.Add(New SqlParameter("@ID", SqlDbType.BigInt)).Value = txtID.Text
            sqlComNav.Connection = conn
            conn.Open()
            sqlComNav.ExecuteNonQuery()
            Response.Redirect("AdminSpecials.aspx")
        Catch ex As Exception
            Master.ShowMessage(ex.ToString())
        Finally
            conn.Close()
        End Try

    End Sub


End Class
