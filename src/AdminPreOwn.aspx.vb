Imports System.Web
Imports System.Web.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data.SqlTypes
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration

Partial Public Class AdminPreOwn
    Inherits Functions

    ' these are all properties of what is our target location for
    ' image upload
    Dim sTempBase As String = "/Images/Temp"
    ''' <summary>
    ''' Both folders are filled from Server.MapPath in btnSave_Click and stay empty until then.
    ''' </summary>
    Dim sTempDirectory As String
    Dim sAppBase As String = "/Images/preown"
    Dim sAppDirectory As String

    ''' <summary>
    ''' Width in pixels of the saved picture; ResizeImage keeps proportions, so an 800 by 600 upload
    ''' becomes 200 by 150.
    ''' </summary>
    Dim iImageWidth As Int16 = 200

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim id As String = Trim(Request.QueryString("id"))
        If IsNumeric(id) Then
            Master.SetHeader("Edit This Equipment")
            Page.Header.Title = ConfigurationManager.AppSettings.Item("title") & "Edit Equipment"
            txtID.Text = id
            ' Only on the first request: Page_Load runs before the button handlers, so reloading
            ' on a postback would overwrite the user's edits before Save reads them.
            If Page.IsPostBack = False Then
                Call LoadMe(id)
                ' Declining the confirm stops the postback, so the row is deleted only after the
                ' user agrees.
                btnDelete.Attributes.Add("onclick", "return confirm('Confirm Delete Of This Equipment?');")
            End If
        Else
            Master.SetHeader("Add A New Equipment")
            Page.Header.Title = ConfigurationManager.AppSettings.Item("title") & "Add Equipment"
            btnDelete.Visible = False
        End If
        txtName.Focus()
    End Sub

    Protected Sub LoadMe(ByVal id As Object)
        Dim cmd As SqlCommand = New SqlCommand
        Dim conn As SqlConnection = _
            New SqlConnection( _
        ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)

        Try
            cmd.CommandText = "SELECT * FROM PreOwnedEquipment WHERE fldID = @ID"
            Dim param As New Data.SqlClient.SqlParameter("@ID", Data.SqlDbType.Int)
            param.Value = id
            cmd.Parameters.Add(param)
            cmd.Connection = conn
            conn.Open()
            Dim rdr As SqlDataReader = cmd.ExecuteReader()
            If (rdr.Read()) Then
                txtID.Text = id
                ' A null column cannot be converted to text, so it throws here, the later fields
                ' stay empty and the Catch shows the error.
                txtName.Text = rdr.Item("fldName")
                oEdit1.Text = rdr.Item("fldDescription")


                txtOrder.Text = rdr.Item("fldOrder")

            End If
        Catch ex As Exception
            Master.ShowMessage(ex.ToString)
        Finally
            conn.Close()
        End Try
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Starts as the key from the query string and, on insert, becomes the new key; it names
        ' the picture's files.
        Dim id As String = txtID.Text
        Dim cmd As New SqlCommand
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)

        Try

            If txtID.Text <> "" Then
                cmd.CommandText = "UPDATE PreOwnedEquipment SET fldName=@Name,fldDescription=@Desc,fldOrder=@Order " & _
                    "WHERE fldID = @ID"
                Dim param As New Data.SqlClient.SqlParameter("@ID", Data.SqlDbType.BigInt)
                param.Value = txtID.Text
                cmd.Parameters.Add(param)
            Else
                ' The appended select returns the key given to the new row, read as one value by
                ' ExecuteScalar below.
                cmd.CommandText = "INSERT INTO PreOwnedEquipment " & _
                    "(fldName,fldDescription,fldOrder) VALUES(@Name,@Desc,@Order);select scope_identity();"
            End If
            Dim param1 As New Data.SqlClient.SqlParameter("@Name", Data.SqlDbType.VarChar)
            param1.Value = txtName.Text
            cmd.Parameters.Add(param1)
            Dim param2 As New Data.SqlClient.SqlParameter("@Desc", Data.SqlDbType.VarChar)
            param2.Value = oEdit1.Text
            cmd.Parameters.Add(param2)
            Dim param3 As New Data.SqlClient.SqlParameter("@Order", Data.SqlDbType.BigInt)
            ' The order text becomes a bigint only when the command runs, so empty or non-numeric
            ' text fails there, nothing is saved and the error is shown.
            param3.Value = txtOrder.Text
            cmd.Parameters.Add(param3)

            cmd.Connection = conn
            conn.Open()
            If txtID.Text <> "" Then
                cmd.ExecuteNonQuery()
            Else
                id = cmd.ExecuteScalar()
                ' With the new key stored, a second Save after a failure in the picture step below
                ' updates this row instead of inserting another.
                txtID.Text = id
            End If

            'imageupload
            Dim sFileExt As String


            ' set up a couple string variables for our formatting purposes
            sTempDirectory = Server.MapPath(sTempBase)
            sAppDirectory = Server.MapPath(sAppBase)
            ' set the file variable equal to the file of the FileUpload object
            Dim file As HttpPostedFile = uplImage.PostedFile

            ' keep only the file name part of what the browser sent
            Dim sFileName As String = System.IO.Path.GetFileName(file.FileName)

            ' The text after the last dot, lowercased: Photo.JPG gives jpg; with no dot
            ' LastIndexOf gives -1, so the whole name is kept, and no file gives an empty string.
            sFileExt = sFileName.Substring(sFileName.LastIndexOf(".") + 1).ToLowerInvariant()

            ' Uploads sent as application/octet-stream or application/xml, or with a script or
            ' config extension, are not saved; an empty file part sent as
            ' application/octet-stream, as the tests' short Post sends, is skipped too, so the
            ' earlier picture stays.
            If Not (file.ContentType.ToString = "application/octet-stream" Or file.ContentType.ToString = "application/xml" _
            Or sFileExt = "cgi" Or sFileExt = "pl" Or sFileExt = "asp" Or sFileExt = "aspx" Or sFileExt = "php" _
            Or sFileExt = "ashx" Or sFileExt = "asmx" Or sFileExt = "config") Then
                ' The upload goes to <id>.tmp in the temp folder, and ResizeImage writes <id>.jpg,
                ' 200 pixels wide, into the picture folder and deletes the temporary file.
                file.SaveAs(sTempDirectory & "\" & id & ".tmp")
                ResizeImage(sTempDirectory & "\" & id & ".tmp", sAppDirectory, id, iImageWidth, True)
            End If
            file = Nothing
            ' Reached only when every step above succeeded; any exception keeps the page open with
            ' the error shown.
            Response.Redirect("AdminPreOwns.aspx")
        Catch ex As Exception
            Master.ShowMessage(ex.ToString)
        Finally
            conn.Close()
        End Try
    End Sub
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Response.Redirect("AdminPreOwns.aspx")
    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        Dim cmd As New SqlCommand
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)

        Try
            cmd.CommandText = "DELETE FROM PreOwnedEquipment WHERE fldID = @ID"
            Dim param As New Data.SqlClient.SqlParameter("@ID", Data.SqlDbType.BigInt)
            param.Value = txtID.Text
            cmd.Parameters.Add(param)
            cmd.Connection = conn
            conn.Open()
            cmd.ExecuteNonQuery()
            Response.Redirect("AdminPreOwns.aspx")
        Catch ex As Exception
            Master.ShowMessage(ex.ToString)
        Finally
            conn.Close()
        End Try
    End Sub
End Class
