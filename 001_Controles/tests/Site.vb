Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Requests to the example site that test.sh serves on 127.0.0.1, port EXAMPLE_PORT (8080).
''' </summary>
Friend Module Site
    Private ReadOnly Client As New HttpClient() With {.Timeout = TimeSpan.FromMinutes(3)}
    Private ReadOnly Root As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("EXAMPLE_PORT"), "8080")

    Friend Function GetPage(path As String, Optional userAgent As String = Nothing) As String
        Dim request As New HttpRequestMessage(HttpMethod.Get, Root & path)
        If userAgent IsNot Nothing Then request.Headers.TryAddWithoutValidation("User-Agent", userAgent)
        Return Send(request)
    End Function

    ''' <summary>
    ''' Posts a page back as a browser does: its view state and event validation, then the fields
    ''' given as name, value, name, value...
    ''' </summary>
    Friend Function PostBack(path As String, page As String, ParamArray fields As String()) As String
        Dim form As New List(Of KeyValuePair(Of String, String))
        For Each hidden As Match In Regex.Matches(page, "name=""(__VIEWSTATE|__EVENTVALIDATION)"" id=""\1"" value=""([^""]*)""")
            form.Add(New KeyValuePair(Of String, String)(hidden.Groups(1).Value, hidden.Groups(2).Value))
        Next
        For i As Integer = 0 To fields.Length - 1 Step 2
            form.Add(New KeyValuePair(Of String, String)(fields(i), fields(i + 1)))
        Next
        Return Send(New HttpRequestMessage(HttpMethod.Post, Root & path) With {.Content = New FormUrlEncodedContent(form)})
    End Function

    Private Function Send(request As HttpRequestMessage) As String
        Dim response As HttpResponseMessage = Client.SendAsync(request).Result
        Dim body As String = response.Content.ReadAsStringAsync().Result
        Assert.True(response.IsSuccessStatusCode, body)
        Return body
    End Function
End Module
