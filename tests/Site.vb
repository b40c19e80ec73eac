' Starts the site as ./start does, on a fresh database, and talks HTTP to it as a browser does.
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Four folders above the one holding the test assembly, where the start script is looked for.
    ''' </summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", ".."))
    ''' <summary>
    ''' A new file name for each Site, so every instance starts on a fresh database, which Dispose
    ''' deletes.
    ''' </summary>
    Public ReadOnly Database As String = Path.Combine(Path.GetTempPath(), "melrivo-" & Guid.NewGuid().ToString("N") & ".db")
    ReadOnly server As Process
    ''' <summary>
    ''' All instances use this same fixed address; HttpClient follows redirects by default, which
    ''' Get and Post rely on to report the URL landed on.
    ''' </summary>
    ReadOnly client As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}

    Public Sub New()
        Dim start As New ProcessStartInfo("bash", Path.Combine(Root, "start"))
        start.Environment("MELRIVO_DB") = Database
        server = Process.Start(start)
        Dim deadline As DateTime = DateTime.Now.AddMinutes(5)
        ' Polls once a second, for up to five minutes, until AdminPages.aspx answers with success;
        ' a refused connection surfaces from Result as an AggregateException and is retried.
        Do Until server.HasExited OrElse DateTime.Now > deadline
            Try
                If client.GetAsync("AdminPages.aspx").Result.IsSuccessStatusCode Then Return
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(1000)
        Loop
        ' Reached when the script exits or the deadline passes: the process tree is killed and the
        ' database removed before the throw.
        Dispose()
        Throw New Exception("The site did not start.")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree, not just bash, so servers started by the script
        ' go too.
        server.Kill(True)
        server.WaitForExit()
        File.Delete(Database)
    End Sub

    ' The URL landed on, after redirects, and the page.
    Public Function [Get](ByVal url As String) As (Url As String, Html As String)
        Return Answer(client.GetAsync(url).Result)
    End Function

    Public Function Post(ByVal page As (Url As String, Html As String), ByVal button As String, ByVal ParamArray fields As String()) As (Url As String, Html As String)
        ' Where the form has an upload, this sends an empty file part with an empty file name,
        ' typed application/octet-stream.
        Return Post(page, button, "", Nothing, "application/octet-stream", fields)
    End Function

    ' Posts the page's form back: its inputs and text areas, the fields (control ID, value, ...) and
    ' the clicked button; multipart, with the file, where the form has a file upload.
    Public Function Post(ByVal page As (Url As String, Html As String), ByVal button As String, ByVal fileName As String, ByVal file As Byte(),
                         ByVal contentType As String, ByVal ParamArray fields As String()) As (Url As String, Html As String)
        Dim values As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(page.Html, "<input [^>]*>")
            ' Submit and file inputs are left out; only the clicked button is added below, and the
            ' upload goes in its own part.
            If Not Regex.IsMatch(input.Value, "type=""(submit|file)""") Then values(Attribute(input.Value, "name")) = Attribute(input.Value, "value")
        Next
        For Each area As Match In Regex.Matches(page.Html, "<textarea [^>]*name=""([^""]*)""[^>]*>\r?\n?(.*?)</textarea>", RegexOptions.Singleline)
            values(area.Groups(1).Value) = WebUtility.HtmlDecode(area.Groups(2).Value)
        Next
        For i As Integer = 0 To fields.Length - 1 Step 2
            Dim id As String = "$" & fields(i)
            ' Each control ID matches the one posted name ending in "$" and the ID; Single throws
            ' when none or several match.
            values(values.Keys.Single(Function(name) name.EndsWith(id))) = fields(i + 1)
        Next
        ' The clicked button's full name is found the same way; its presence in the form is what
        ' makes ASP.NET raise its Click handler.
        values(Regex.Match(page.Html, "name=""([^""]*\$" & button & ")""").Groups(1).Value) = button
        If Not page.Html.Contains("multipart/form-data") Then Return Answer(client.PostAsync(page.Url, New FormUrlEncodedContent(values)).Result)

        Dim multipart As New MultipartFormDataContent
        For Each value In values
            multipart.Add(New StringContent(value.Value), value.Key)
        Next
        Dim upload As New ByteArrayContent(If(file, {}))
        upload.Headers.ContentType = New MediaTypeHeaderValue(contentType)
        upload.Headers.ContentDisposition = New ContentDispositionHeaderValue("form-data") With {
            .Name = """" & Attribute(Regex.Match(page.Html, "<input [^>]*type=""file""[^>]*>").Value, "name") & """",
            .FileName = """" & fileName & """"}
        multipart.Add(upload)
        Return Answer(client.PostAsync(page.Url, multipart).Result)
    End Function

    Public Function Bytes(ByVal url As String) As Byte()
        Return client.GetByteArrayAsync(url).Result
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(tag, "\b" & name & "=""([^""]*)""").Groups(1).Value)
    End Function

    Private Shared Function Answer(ByVal response As HttpResponseMessage) As (Url As String, Html As String)
        ' A status other than success throws; otherwise the path and query of the last request,
        ' after redirects, is returned with the body.
        response.EnsureSuccessStatusCode()
        Return (response.RequestMessage.RequestUri.PathAndQuery, response.Content.ReadAsStringAsync().Result)
    End Function
End Class
