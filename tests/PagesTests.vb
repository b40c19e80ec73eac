' The Pages admin, the public Specials page, and a database error shown on a page.
<Collection("Site")>
Public Class PagesTests
    ReadOnly site As Site

    Public Sub New(ByVal site As Site)
        Me.site = site
    End Sub

    <Fact>
    Public Sub SavingTheSpecialsRowChangesWhatSpecialsShows()
        Dim id As String = Regex.Match(site.Get("AdminPages.aspx").Html, "AdminPage\.aspx\?id=(\d+)"">Specials\.aspx<").Groups(1).Value
        Dim saved = site.Post(site.Get("AdminPage.aspx?id=" & id), "btnSave", "txtTitle", "Spring offers", "txtHeader", "This spring",
                              "txtDesc", "Offers on ploughs", "oEdit1", "<p>Ploughs at half price</p>")
        Assert.Equal("/AdminPages.aspx", saved.Url)
        Assert.Contains("<td>Spring offers</td>", saved.Html)

        Dim specials As String = site.Get("Specials.aspx").Html
        Assert.Matches("<title>\s*MelriVo - Spring offers\s*</title>", specials)
        Assert.Contains(">This spring</span>", specials)
        Assert.Contains("<p>Ploughs at half price</p>", specials)
        Assert.Contains("<meta name=""description"" content=""Offers on ploughs""", specials)
    End Sub

    <Fact>
    Public Sub AnIdThatIsNotANumberLandsOnTheList()
        Assert.Equal("/AdminPages.aspx", site.Get("AdminPage.aspx?id=abc").Url)
    End Sub

    <Fact>
    Public Sub AStatementThatTheDatabaseRejectsShowsItsMessage()
        Sqlite("ALTER TABLE Admins RENAME TO Admins2")
        Try
            Assert.Contains("SqlException (0x80131904): SQLite Error 1: &#39;no such table: Admins&#39;", site.Get("AdminAdmin.aspx?id=1").Html)
        Finally
            Sqlite("ALTER TABLE Admins2 RENAME TO Admins")
        End Try
    End Sub

    Private Sub Sqlite(ByVal sql As String)
        Process.Start("sqlite3", {site.Database, sql}).WaitForExit()
    End Sub
End Class
