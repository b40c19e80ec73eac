' The base page of the site's pages: the page's name as Pages holds it, its title and meta tags
' from Pages, and the resizing of uploaded pictures.
Public Class Functions
    Inherits System.Web.UI.Page

    Public Function GetPageName() As String
        Return Path.GetFileName(Request.Path)
    End Function

    Public Sub SetTitle(ByVal pageName As String, ByVal text As String)
        Dim sqlComNav As New SqlCommand
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
        Dim title As String = ""

        Try
            sqlComNav.CommandText = "SELECT fldTitle,fldDescription,fldKeywords FROM Pages WHERE fldName=@PageName"
            sqlComNav.Parameters.Add(New SqlParameter("@PageName", SqlDbType.VarChar)).Value = pageName
            sqlComNav.Connection = conn
            conn.Open()
            Dim objReader As SqlDataReader = sqlComNav.ExecuteReader()
            If objReader.Read Then
                title = objReader("fldTitle")
                AddMeta("description", objReader("fldDescription"))
                AddMeta("keywords", objReader("fldKeywords"))
            End If
        Finally
            conn.Close()
        End Try
        Page.Header.Title = ConfigurationManager.AppSettings("title") & title & text
    End Sub

    Private Sub AddMeta(ByVal name As String, ByVal content As String)
        Dim meta As New HtmlMeta
        meta.Name = name
        meta.Content = content
        Page.Header.Controls.Add(meta)
    End Sub

    ' Scales the picture at sourcePath to the width, keeping its proportions, and saves it as
    ' <id>.jpg in targetFolder; deleteSource removes the uploaded original. The files are opened
    ' through FileStream, whose paths MONO_IOMAP maps, as System.Drawing's own file calls are not.
    Public Sub ResizeImage(ByVal sourcePath As String, ByVal targetFolder As String, ByVal id As String, ByVal width As Integer, ByVal deleteSource As Boolean)
        Using input As New FileStream(sourcePath, FileMode.Open, FileAccess.Read), source As Image = Image.FromStream(input)
            Dim height As Integer = Math.Max(1, CInt(source.Height * width / source.Width))
            Using target As New Bitmap(width, height), g As Graphics = Graphics.FromImage(target), output As New FileStream(targetFolder & "\" & id & ".jpg", FileMode.Create)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.DrawImage(source, 0, 0, width, height)
                target.Save(output, ImageFormat.Jpeg)
            End Using
        End Using
        If deleteSource Then File.Delete(sourcePath)
    End Sub
End Class
