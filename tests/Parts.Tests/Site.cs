using System;
using System.Net.Http;
using System.Text.RegularExpressions;
using Xunit;

/// <summary>
/// Requests to the example site that test.sh serves on 127.0.0.1, port EXAMPLE_PORT (8080).
/// </summary>
static class Site
{
    static readonly HttpClient Client = new HttpClient { Timeout = TimeSpan.FromMinutes(3) };
    static readonly string Root = "http://127.0.0.1:" + (Environment.GetEnvironmentVariable("EXAMPLE_PORT") ?? "8080");

    public static string Get(string path)
    {
        return Send(new HttpRequestMessage(HttpMethod.Get, Root + path));
    }

    /// <summary>
    /// Posts a page back as a browser does, as multipart/form-data: its view state and event
    /// validation, the fields, and a file when one is given.
    /// </summary>
    public static string PostBack(string path, string page, (string Name, string Value)[] fields, (string Field, string Name, byte[] Data)? file = null)
    {
        var form = new MultipartFormDataContent();
        foreach (Match hidden in Regex.Matches(page, "name=\"(__VIEWSTATE|__EVENTVALIDATION)\" id=\"\\1\" value=\"([^\"]*)\""))
            form.Add(new StringContent(hidden.Groups[2].Value), "\"" + hidden.Groups[1].Value + "\"");
        foreach (var field in fields)
            form.Add(new StringContent(field.Value), "\"" + field.Name + "\"");
        if (file != null)
            form.Add(new ByteArrayContent(file.Value.Data), "\"" + file.Value.Field + "\"", "\"" + file.Value.Name + "\"");
        return Send(new HttpRequestMessage(HttpMethod.Post, Root + path) { Content = form });
    }

    static string Send(HttpRequestMessage request)
    {
        HttpResponseMessage response = Client.SendAsync(request).Result;
        string body = response.Content.ReadAsStringAsync().Result;
        Assert.True(response.IsSuccessStatusCode, body);
        return body;
    }
}
