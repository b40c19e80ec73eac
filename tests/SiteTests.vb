' The jobs of the site's pages, worked over HTTP against the started site.
Public Class SiteTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' The one started site that xunit shares across every test in this class, so the tests see
    ''' each other's database rows and files.
    ''' </summary>
    ReadOnly site As Site

    Public Sub New(ByVal site As Site)
        Me.site = site
    End Sub

    ' The Pages admin and the public Specials page; a database error shown on a page.
    <Fact>
    Public Sub SavingTheSpecialsRowChangesWhatSpecialsShows()
        ' Scrapes the admin list for the link whose text is Specials.aspx and captures the numeric
        ' id in its query string; the value is empty if no such row appears.
        Dim id As String = Regex.Match(site.Get("AdminPages.aspx").Html, "AdminPage\.aspx\?id=(\d+)"">Specials\.aspx<").Groups(1).Value
        ' Post presses the named button on an already fetched page and sends the following name
        ' and value pairs; oEdit1 carries the page body as HTML.
        Dim saved = site.Post(site.Get("AdminPage.aspx?id=" & id), "btnSave", "txtTitle", "Spring offers", "txtHeader", "This spring",
                              "txtDesc", "Offers on ploughs", "oEdit1", "<p>Ploughs at half price</p>")
        ' A successful save redirects back to the Pages list, which then shows the new title in
        ' its own cell.
        Assert.Equal("/AdminPages.aspx", saved.Url)
        Assert.Contains("<td>Spring offers</td>", saved.Html)

        Dim specials As String = site.Get("Specials.aspx").Html
        ' The page title is the site prefix followed by the saved title, with any whitespace
        ' around it allowed.
        Assert.Matches("<title>\s*MelriVo - Spring offers\s*</title>", specials)
        Assert.Contains(">This spring</span>", specials)
        Assert.Contains("<p>Ploughs at half price</p>", specials)
        Assert.Contains("<meta name=""description"" content=""Offers on ploughs""", specials)
    End Sub

    <Fact>
    Public Sub AnIdThatIsNotANumberLandsOnTheList()
        ' A non-numeric id sends the browser back to the list instead of opening the editor.
        Assert.Equal("/AdminPages.aspx", site.Get("AdminPage.aspx?id=abc").Url)
    End Sub

    ' The admin pages show it and stay; the public page shows no details.
    <Fact>
    Public Sub AStatementThatTheDatabaseRejectsShowsItsMessage()
        ' Both editors are loaded while the schema is still intact, so their forms can be posted
        ' after the tables are renamed.
        Dim page = site.Get("AdminPage.aspx?id=1"), equipment = site.Get("AdminPreOwn.aspx?id=1")
        ' Renaming two tables and one column makes the site's later queries fail, each with a
        ' SQLite error naming the missing object.
        Sqlite("ALTER TABLE Admins RENAME TO Admins2; ALTER TABLE PreOwnedEquipment RENAME TO PreOwned2; ALTER TABLE Pages RENAME COLUMN fldContent TO fldContent2")
        Try
            ' The apostrophes in the message arrive HTML-encoded as &#39;.
            Assert.Contains("SqlException (0x80131904): SQLite Error 1: &#39;no such table: Admins&#39;", site.Get("AdminAdmin.aspx?id=1").Html)
            Assert.Contains("no such column: fldContent", site.Post(page, "btnSave").Html)
            Assert.Contains("no such table: PreOwnedEquipment", site.Post(equipment, "btnDelete").Html)
            Dim specials As String = site.Get("Specials.aspx").Html
            Assert.Contains("This page could not be loaded.", specials)
            ' The public page shows a generic notice and no exception text.
            Assert.DoesNotContain("Exception", specials)
        Finally
            ' The names are restored even when an assertion fails, because the shared site and
            ' database serve the other tests.
            Sqlite("ALTER TABLE Admins2 RENAME TO Admins; ALTER TABLE PreOwned2 RENAME TO PreOwnedEquipment; ALTER TABLE Pages RENAME COLUMN fldContent2 TO fldContent")
        End Try
    End Sub

    Private Sub Sqlite(ByVal sql As String)
        ' Runs the sqlite3 command-line tool on the site's database file and waits for it to exit,
        ' so the schema change is finished before the next request.
        Process.Start("sqlite3", {site.Database, sql}).WaitForExit()
    End Sub

    ' The editors of equipment, specials and administrators, and the equipment list of another version.
    <Theory>
    <InlineData("AdminPreOwns.aspx", "AdminPreOwn.aspx", "preown")>
    <InlineData("AdminSpecials.aspx", "AdminSpecial.aspx", "special")>
    Public Sub AnItemIsAddedWithItsPictureEditedAndDeleted(ByVal list As String, ByVal editor As String, ByVal folder As String)
        ' Add New opens an empty editor, and Save then uploads a 400 by 100 bitmap, given as file
        ' name, bytes and content type, along with the fields.
        Dim added = site.Post(site.Post(site.Get(list), "btnAddNew"), "btnSave", "plough.bmp", Bitmap(400, 100), "image/bmp",
                              "txtName", "Plough", "txtOrder", "5", "oEdit1", "<b>Strong</b>")
        Assert.Equal("/" & list, added.Url)
        Dim id As String = Regex.Match(added.Html, editor & "\?id=(\d+)"">Plough<").Groups(1).Value
        Dim picture As String = Path.Combine(Site.Root, "src", "Images", folder, id & ".jpg")
        ' The stored picture is a JPEG 200 pixels wide, half the width of the 400-pixel upload.
        Assert.Equal(200, JpegWidth(site.Bytes("Images/" & folder & "/" & id & ".jpg")))
        ' A non-numeric order value makes the save show a FormatException on the page.
        Assert.Contains("FormatException", site.Post(site.Get(editor), "btnSave", "txtName", "Roller", "txtOrder", "five").Html)
        ' The uploaded bitmap is not left in the Temp folder under its browser name.
        Assert.False(File.Exists(Path.Combine(Site.Root, "src", "Images", "Temp", "plough.bmp")))

        Dim page = site.Get(editor & "?id=" & id)
        ' The saved body is shown HTML-encoded inside the editor's textarea.
        Assert.Contains("&lt;b&gt;Strong&lt;/b&gt;</textarea>", page.Html)
        Dim edited = site.Post(page, "btnSave", "txtName", "Deep plough")
        Assert.Contains(editor & "?id=" & id & """>Deep plough<", edited.Html)
        ' Saving without a new upload keeps the existing picture file.
        Assert.True(File.Exists(picture))

        Dim deleted = site.Post(site.Get(editor & "?id=" & id), "btnDelete")
        Assert.Equal("/" & list, deleted.Url)
        Assert.DoesNotContain(editor & "?id=" & id & """", deleted.Html)
        ' The test removes the picture itself, so no image is left behind after the run.
        File.Delete(picture)
    End Sub

    <Fact>
    Public Sub AnAspxSentAsThePictureIsNotSaved()
        Dim added = site.Post(site.Get("AdminPreOwn.aspx"), "btnSave", "harrow.aspx", Encoding.ASCII.GetBytes("<%@ Page %>"), "text/plain",
                              "txtName", "Harrow", "txtOrder", "6")
        Dim id As String = Regex.Match(added.Html, "AdminPreOwn\.aspx\?id=(\d+)"">Harrow<").Groups(1).Value
        ' The item is still added even though its .aspx file was refused as a picture.
        Assert.NotEqual("", id)
        Assert.False(File.Exists(Path.Combine(Site.Root, "src", "Images", "Temp", "harrow.aspx")))
        Assert.False(File.Exists(Path.Combine(Site.Root, "src", "Images", "preown", id & ".jpg")))

        ' A file that is no picture: the error is shown, the file keeps no name of the browser's, and a
        ' second Save does not add the item again.
        Dim failed = site.Post(site.Get("AdminPreOwn.aspx"), "btnSave", "prices.htm", Encoding.ASCII.GetBytes("<p>Prices</p>"), "text/html",
                               "txtName", "Roller", "txtOrder", "7")
        ' A failed upload leaves the browser on the editor instead of redirecting.
        Assert.Equal("/AdminPreOwn.aspx", failed.Url)
        Assert.False(File.Exists(Path.Combine(Site.Root, "src", "Images", "Temp", "prices.htm")))
        ' Saving the failed form again must produce exactly one Roller row in the list, not two.
        Dim ids = Regex.Matches(site.Post(failed, "btnSave").Html, "AdminPreOwn\.aspx\?id=(\d+)"">Roller<")
        Assert.Single(ids)
        ' The rejected upload is kept in Temp as the item id plus .tmp, and the test deletes it.
        File.Delete(Path.Combine(Site.Root, "src", "Images", "Temp", ids(0).Groups(1).Value & ".tmp"))
    End Sub

    <Fact>
    Public Sub AnAdministratorIsAddedRenamedAndDeleted()
        Dim added = site.Post(site.Post(site.Get("AdminAdmins.aspx"), "btnAddNew"), "btnSave", "txtName", "Alice")
        Dim id As String = Regex.Match(added.Html, "AdminAdmin\.aspx\?id=(\d+)"">Alice<").Groups(1).Value
        Assert.NotEqual("", id)
        Dim renamed = site.Post(site.Get("AdminAdmin.aspx?id=" & id), "btnSave", "txtName", "Alicia")
        Assert.Contains("AdminAdmin.aspx?id=" & id & """>Alicia<", renamed.Html)
        Dim deleted = site.Post(site.Get("AdminAdmin.aspx?id=" & id), "btnDelete")
        Assert.Equal("/AdminAdmins.aspx", deleted.Url)
        Assert.DoesNotContain("AdminAdmin.aspx?id=" & id & """", deleted.Html)
    End Sub

    <Fact>
    Public Sub AddNewOnTheOtherVersionsEquipmentListOpensTheEquipmentEditor()
        ' Add New on this equipment list redirects to the equipment editor.
        Assert.Equal("/AdminPreOwn.aspx", site.Post(site.Get("AdminEquips.aspx"), "btnAddNew").Url)
    End Sub

    ' A 24-bit BMP of one colour.
    Private Shared Function Bitmap(ByVal width As Integer, ByVal height As Integer) As Byte()
        Dim data As New MemoryStream
        Dim writer As New BinaryWriter(data)
        writer.Write(Encoding.ASCII.GetBytes("BM"))
        ' The ints written here are the file size, the reserved bytes, the pixel offset, the
        ' info-header size, the width and the height; for 400 by 100 the size is 54 + 120000 =
        ' 120054.
        For Each value As Integer In {54 + width * height * 3, 0, 54, 40, width, height}
            writer.Write(value)
        Next
        writer.Write(CShort(1))
        writer.Write(CShort(24))
        ' The six remaining info-header ints are zero, including compression and the resolutions.
        writer.Write(New Byte(23) {})
        ' Each pixel is three bytes with no row padding, which works here because a 400-pixel row
        ' is 1200 bytes, a multiple of four.
        For i As Integer = 1 To width * height
            writer.Write(New Byte() {200, 120, 40})
        Next
        Return data.ToArray()
    End Function

    ' The width in the JPEG's start-of-frame marker.
    Private Shared Function JpegWidth(ByVal jpeg As Byte()) As Integer
        ' The scan starts after the two-byte start marker and stops nine bytes before the end, so
        ' i + 8 stays in range.
        For i As Integer = 2 To jpeg.Length - 9
            ' The marker is baseline or progressive, and its width is big-endian at offsets 7 and
            ' 8; for example, bytes 0 and 200 give 200.
            If jpeg(i) = &HFF AndAlso (jpeg(i + 1) = &HC0 OrElse jpeg(i + 1) = &HC2) Then Return jpeg(i + 7) * 256 + jpeg(i + 8)
        Next
        ' Zero means no such marker was found.
        Return 0
    End Function
End Class
