Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web.UI
Imports Xunit

''' <summary>
''' Each test either calls the running example site through GetPage and PostBack and checks the
''' returned HTML, or renders a control on its own with Render, with no page or request around it.
''' </summary>
Public Class ControlesTests
    Private Const Page As String = "/Controles.aspx"
    ''' <summary>
    ''' Sent as the User-Agent header so the site returns its Internet Explorer markup; a request
    ''' without this header gets the other branch.
    ''' </summary>
    Private Const InternetExplorer As String = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)"
    Private Const Netscape As String = "Mozilla/4.78 [en] (Windows NT 5.0; U)"

    ''' <summary>
    ''' Reads the text inside the age control's result span; if the span is missing, the match fails
    ''' and the empty group value makes the equality assertion fail.
    ''' </summary>
    Private Shared Function Result(html As String) As String
        Return Regex.Match(html, "<span id=""age_lblResult"">([^<]*)</span>").Groups(1).Value
    End Function

    <Fact>
    Public Sub CalculoEdadGivesTheAgeInYearsMonthsAndDays()
        Dim today As Date = Date.Today
        ' Builds the expected age from the birth date 1990-03-20, subtracting day, month and year
        ' separately.
        Dim days As Integer = today.Day - 20, months As Integer = today.Month - 3, years As Integer = today.Year - 1990
        ' Borrows a month when the day goes negative, using the previous month's length; for
        ' example, day 10 gives -10, and a 30-day month turns that into 20 with one month fewer.
        ' AddMonths(-1) moves January back to the previous December.
        If days < 0 Then days += Date.DaysInMonth(today.AddMonths(-1).Year, today.AddMonths(-1).Month) : months -= 1
        ' Borrows a year in the same way when the month count goes negative.
        If months < 0 Then months += 12 : years -= 1
        ' The freshly fetched page supplies the view state and event validation, so the site
        ' accepts the post as a postback from the button.
        Dim html As String = PostBack(Page, GetPage(Page), "age$txtName", "Ana", "age$txtDOB", "1990-03-20", "age$btnResult", "Result")
        ' The 00 format pads each count to two digits, matching the label's text exactly.
        Assert.Equal(String.Format("Ana Su edad es: {0:00} year(s), {1:00} month(s) and {2:00} day(s)", years, months, days), Result(html))
    End Sub

    <Fact>
    Public Sub CalculoEdadRefusesTextThatIsNotADate()
        Dim html As String = PostBack(Page, GetPage(Page), "age$txtName", "Ana", "age$txtDOB", "yesterday", "age$btnResult", "Result")
        Assert.Equal("Incorrect Date.", Result(html))
    End Sub

    <Theory>
    <InlineData("daysofweek", "Lunes", "Lunrnes", "Not a day of the week")>
    <InlineData("email", "ana-maria+news@example.info", "ana@example", "Not an email address")>
    <InlineData("foldername", "Reports", "a/b", "Not a folder name")>
    <InlineData("hora", "9:30 PM", "25", "Not an hour")>
    <InlineData("hora", "14:30", "14:60", "Not an hour")>
    <InlineData("isbn", "ISBN 0-306-40615-2", "0-306-40615-2", "Not an ISBN")>
    <InlineData("intnumber", "(+39) 06-1234", "06-ABC", "Not an international number")>
    <InlineData("ipaddress", "127.0.0.1", "256.1.1.1", "Not an IP address")>
    <InlineData("limitdigits", "12345.67", "123456", "Not a number of up to five digits")>
    <InlineData("md5hash", "D41D8CD98F00B204E9800998ECF8427E", "g42d401df63ca381407de39d10d8f279", "Not an MD5 hash")>
    <InlineData("productkey", "ABCDE-12345-FGHJK-6789A-BCDEF", "ABCDE-12345-FGHJK-6789A-BCDE0", "Not a product key")>
    <InlineData("macaddress", "00:1A:2B:3C:4D:5E", "00-1A-2B-3C-4D-5E", "Not a MAC address")>
    <InlineData("password", "abc123", "abcdef", "Not a valid password")>
    <InlineData("validtime", "7:05", "24:00", "Not a time")>
    <InlineData("fiscalcode", "RSSMRA85T10A562S", "RSSMRA85T10A562", "Not an Italian fiscal code")>
    <InlineData("creditcard", "1234-5678-9012-3456", "1234-5678 9012-3456", "Not a credit card number")>
    Public Sub ValidatingBoxShowsItsMessageAfterItOnlyForAnInvalidValue(box As String, valid As String, invalid As String, message As String)
        ' Fetched once; both posts reuse the same view state, so each post starts from an unposted
        ' form.
        Dim html As String = GetPage(Page)
        ' The validator's span is expected to follow the input's self-closing tag directly, so the
        ' assertions anchor on that tag's end.
        Dim boxEnd As String = "id=""" & box & """ />"
        Assert.DoesNotContain(boxEnd & "<span", PostBack(Page, html, box, valid, "submit", "Submit"))
        ' An invalid value must render the red message right after the box, and the valid post
        ' above must render no span there at all.
        Assert.Contains(boxEnd & "<span style=""color:Red;"">" & message & "</span>", PostBack(Page, html, box, invalid, "submit", "Submit"))
    End Sub

    <Fact>
    Public Sub QuickTimePlayerCallsCreateIEMOVFromItsScriptResourceForInternetExplorer()
        Dim html As String = GetPage(Page, InternetExplorer)
        Assert.Contains("CreateIEMOV('quicktime', 'media/sample.mov', 200, 200,'',true, false, false, false, false);", html)
        ' The src attributes are HTML-encoded, so each one is decoded to a usable URL before its
        ' script resource is fetched.
        Dim scripts = From script As Match In Regex.Matches(html, "<script src=""(/WebResource\.axd[^""]*)""")
                      Select GetPage(WebUtility.HtmlDecode(script.Groups(1).Value))
        ' Passes when at least one fetched resource defines the function that the page calls
        ' above.
        Assert.Contains(scripts, Function(script) script.Contains("function CreateIEMOV(id, url, width, height, colour, autoplay, loop, cache, hidden, hideMenu)"))
    End Sub

    <Fact>
    Public Sub QuickTimePlayerWritesAnEmbedTagForOtherBrowsers()
        ' No User-Agent is sent here, which selects the EMBED branch.
        Assert.Contains("<EMBED  pluginspage='http://www.apple.com/quicktime/download/' enablejavascript = 'true' src='media/sample.mov' width='200' height='200' autoplay='true' loop='false' cache='false' kioskmode='false' />", GetPage(Page))
    End Sub

    <Fact>
    Public Sub QuickTimePlayerWithoutAMovieStopsRendering()
        Dim player As New Controles.QuickTimePlayer()
        ' Renders with no movie set, expecting the control to throw instead of writing markup.
        Assert.Throws(Of ArgumentNullException)(Sub() player.RenderControl(New HtmlTextWriter(New StringWriter())))
    End Sub

    <Fact>
    Public Sub RealMediaPlayerWritesAnObjectTagOrForNetscapeAnEmbedTag()
        ' The default request gets the OBJECT form; the exact CRLF between the last PARAM and the
        ' closing tag is part of the expected text.
        Assert.Contains("<PARAM name=""src"" value=""media/sample.rm"">" & vbCrLf & "</OBJECT>", GetPage(Page))
        Assert.Contains("<EMBED type=""video/vnd.rn-realvideo"" width=""320"" height=""240"" controls=""ImageWindow"" autostart=""true"" src=""media/sample.rm"">", GetPage(Page, Netscape))
    End Sub

    <Fact>
    Public Sub YoutubePlayerWritesAnObjectTagOrForNetscapeAnEmbedTag()
        Assert.Contains("<object width='320' height='240'> <param name='movie' value='http://www.youtube.com/watch?v=sample'></param>", GetPage(Page))
        Dim embed As String = GetPage(Page, Netscape)
        Assert.Contains("<EMBED src=""sample""", embed)
        Assert.Contains("type=""application/x-shockwave-flash"" width=""320"" height=""240"" movie=""sample"" URL=""sample"" enabled=""True""", embed)
    End Sub

    <Fact>
    Public Sub NumericTextBoxChecksKeysAndChangesWithItsScripts()
        Dim html As String = GetPage(Page)
        ' The arguments 2 and 0 are the allowed decimals and the replacement value that the script
        ' test below relies on.
        Assert.Contains("id=""numeric"" onkeypress=""javascript:TeclaDecimal();"" onchange=""javascript:ChequearNumero(this,2,0);""", html)
        Assert.Contains("function TeclaDecimal() {", html)
        Assert.Contains("function ChequearNumero(fieldName, decimals, mdefault) {", html)
    End Sub

    <Fact>
    Public Sub NumericTextBoxReplacesOnlyAValueThatIsNotANumberOrHasTooManyDecimals()
        Dim engine As New Jint.Engine()
        ' The lazy match takes the function text up to the first closing script tag, and Jint runs
        ' it without a browser.
        engine.Execute(Regex.Match(GetPage(Page), "function ChequearNumero[\s\S]*?(?=</script>)").Value)
        For Each value As String In {"1.15", "1.255", "1.2.3"}
            ' A plain object with a value property stands in for the field, since the function
            ' only reads and writes that property.
            engine.Execute("var field = {value: '" & value & "'}; ChequearNumero(field, 2, 0);")
            ' 1.15 has two decimals and stays; 1.255 has too many decimals and 1.2.3 is not a
            ' number, so both become the default 0. String() compares numbers and strings alike.
            Assert.Equal(If(value = "1.15", value, "0"), engine.Evaluate("String(field.value)").ToString())
        Next
    End Sub

    <Fact>
    Public Sub TextBoxCapitalUpperCasesOnChange()
        Assert.Contains("id=""capital"" onChange=""javascript:this.value=this.value.toUpperCase();""", GetPage(Page))
    End Sub

    <Fact>
    Public Sub TextBoxCapitalLowerCasesOrLeavesTheCase()
        Assert.Contains("onChange=""javascript:this.value=this.value.toLowerCase();""", Render(New Controles.TextBoxCapital() With {.EstiloLetra = Controles.TextBoxCapital.capitalizacion.Minuscula}))
        ' Without EstiloLetra set, no onChange attribute is written at all.
        Assert.DoesNotContain("onChange", Render(New Controles.TextBoxCapital()))
    End Sub

    ''' <summary>
    ''' Renders a control outside any page into a string.
    ''' </summary>
    Private Shared Function Render(control As Control) As String
        Dim text As New StringWriter()
        control.RenderControl(New HtmlTextWriter(text))
        Return text.ToString()
    End Function

    <Fact>
    Public Sub ConfirmButtonAsksForConfirmation()
        Assert.Contains("onclick=""return confirm(&#39;Delete this record?&#39;);"" id=""confirm""", GetPage(Page))
        Assert.Contains("confirm(&#39;It\u0027s gone?&#39;)", Render(New Controles.ConfirmButton() With {.getconfirmation = "It's gone?"}))
    End Sub

    <Fact>
    Public Sub GridDesPlazableWritesItsRowsInsideAScrollingBox()
        ' The tempered (?!</table>) token keeps the Spain and Madrid row inside the grid's own
        ' table, and that table must close inside the scrolling div.
        Assert.Matches("<div style='overflow:auto; Width:250px; Height:80px; ms_positioning=FlowLayout'><table[^>]*id=""grid""[^>]*>(?:(?!</table>)[\s\S])*<td>Spain</td><td>Madrid</td>[\s\S]*?</table></div>", GetPage(Page))
    End Sub

    <Theory>
    <InlineData("/Controles.aspx", "link", "<b>Back</b> to the list of pages")>
    <InlineData("/TextBoxToolTip.aspx", "tip", "<i>Your</i> name")>
    Public Sub ToolTipShowsItsHtmlInTheSharedTopicTipDiv(path As String, id As String, tip As String)
        Dim html As String = GetPage(path)
        ' The tip HTML is written unencoded into a hidden div whose id is the control's id.
        Assert.Contains("<div id='" & id & "' style='DISPLAY: none'>" & tip & "</div>", html)
        ' The mouse handlers pass that id to the shared TopicTip script.
        Assert.Contains("onmouseover=""TopicTipOn(this, &#39;" & id & "&#39;);"" onmouseout=""TopicTipOff();""", html)
        ' The script hides the tip 4000 ms after it is shown.
        Assert.Contains("tipOffTimeout = window.setTimeout('TopicTipOff()', 4000, 'JScript'); }", html)
        Assert.Contains("<div id='TopicTip' style='display: none;", html)
    End Sub

    <Fact>
    Public Sub ToolTipKeepsItsHtmlWithViewStateOff()
        ' With view state off, the tip set before rendering must still appear as raw HTML.
        Assert.Contains("none'><b>Back</b></div>", Render(New Controles.HyperLinkHtmlToolTip() With {.EnableViewState = False, .ToolTipHtmlText = "<b>Back</b>"}))
        Assert.Contains("none'><i>Your</i> name</div>", Render(New Controles.TextBoxToolTip() With {.EnableViewState = False, .ToolTipHtmlText = "<i>Your</i> name"}))
    End Sub
End Class
