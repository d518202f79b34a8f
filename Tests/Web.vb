Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' Talks to the running stack (./run.sh) as a browser does: GET a page, then post its form back
''' with __VIEWSTATE and __EVENTVALIDATION to press a button or a row link.
''' </summary>
Public Module Web

    Public Const Site As String = "http://127.0.0.1:8330"
    ''' <summary>Where the link settings of both web.config files point.</summary>
    Public Const Bills As String = "http://127.0.0.1:8330/session2027/bills/"

    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {.Timeout = TimeSpan.FromMinutes(5)}

    Public Function Request(path As String, Optional form As Dictionary(Of String, String) = Nothing) As HttpResponseMessage
        If form Is Nothing Then Return Client.GetAsync(Site & path).Result
        Return Client.PostAsync(Site & path, New FormUrlEncodedContent(form)).Result
    End Function

    ''' <summary>GETs a page that must answer 200 and returns its HTML.</summary>
    Public Function Html(path As String) As String
        Dim response = Request(path)
        Dim body = response.Content.ReadAsStringAsync().Result
        Assert.True(response.StatusCode = HttpStatusCode.OK, path & " answered " & response.StatusCode & ": " & body)
        Return body
    End Function

    ''' <summary>The page's form fields (hidden ones, text boxes, checked boxes) to post back.</summary>
    Public Function FormOf(page As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(page, "<input[^>]*>")
            Dim type = Regex.Match(input.Value, "type=""([^""]*)""").Groups(1).Value
            Dim name = WebUtility.HtmlDecode(Regex.Match(input.Value, "name=""([^""]*)""").Groups(1).Value)
            Dim value = WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
            If name <> "" AndAlso (type = "hidden" OrElse type = "text" OrElse (type = "checkbox" AndAlso input.Value.Contains("checked"))) Then
                form(name) = If(type = "checkbox", "on", value)
            End If
        Next
        Return form
    End Function

    ''' <summary>Posts the page back as if the submit button whose id ends with buttonId was pressed.</summary>
    Public Function Press(path As String, page As String, buttonId As String) As HttpResponseMessage
        Dim button = Regex.Match(page, "<input type=""submit"" name=""([^""]*" & buttonId & ")"" value=""([^""]*)""")
        Assert.True(button.Success, "no button " & buttonId)
        Dim form = FormOf(page)
        form(button.Groups(1).Value) = WebUtility.HtmlDecode(button.Groups(2).Value)
        Return Request(path, form)
    End Function

    ''' <summary>Posts the page back as a click on the index-th image button of its grid.</summary>
    Public Function ClickImage(path As String, page As String, index As Integer) As HttpResponseMessage
        Dim names = Regex.Matches(page, "<input type=""image"" name=""([^""]*)""")
        Dim form = FormOf(page)
        form(names(index).Groups(1).Value & ".x") = "1"
        form(names(index).Groups(1).Value & ".y") = "1"
        Return Request(path, form)
    End Function

    ''' <summary>Posts the page back through __doPostBack(target, argument), as a link button does.</summary>
    Public Function PostBack(path As String, page As String, target As String, Optional argument As String = "") As HttpResponseMessage
        Dim form = FormOf(page)
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = argument
        Return Request(path, form)
    End Function

    ''' <summary>Where a response redirects to.</summary>
    Public Function Location(response As HttpResponseMessage) As String
        Assert.True(response.StatusCode = HttpStatusCode.Found, "expected a redirect, got " & response.StatusCode & ": " & response.Content.ReadAsStringAsync().Result)
        Return response.Headers.Location.OriginalString
    End Function

    ''' <summary>A download's text, after checking its file name.</summary>
    Public Function Download(response As HttpResponseMessage, fileName As String) As String
        Dim body = response.Content.ReadAsStringAsync().Result
        Assert.True(response.StatusCode = HttpStatusCode.OK, body)
        Assert.Equal(fileName, response.Content.Headers.ContentDisposition.FileName)
        Return body
    End Function

    ''' <summary>The measure labels of a list page's rows, in order, joined with commas.</summary>
    Public Function Measures(page As String) As String
        Return String.Join(",", Regex.Matches(page, "class=""measure"">([^<]*)<").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>Checks a report page's frame: its title, the session title and the generated-on footer.</summary>
    Public Sub AssertReport(page As String, title As String)
        Assert.Contains(title, page)
        Assert.Contains("2027 Regular Session", page)
        Assert.Contains("This report was generated on ", page)
    End Sub

    ''' <summary>Checks a list page's frame and its measures in order, then clicks the index-th image of its grid and checks the file it redirects to.</summary>
    Public Sub AssertListOpensRowFile(path As String, title As String, list As String, image As Integer, file As String)
        Dim page = Html(path)
        AssertReport(page, title)
        Assert.Equal(list, Measures(page))
        Assert.Equal(Bills & file, Location(ClickImage(path, page, image)))
    End Sub

End Module
