' Writes a media player for videourl inside the control's own tag. It uses an OBJECT element, or
' an EMBED element for browsers whose type starts with the tested prefix. Size, controls and
' autostart come from private fields that nothing outside the class can change.
Imports System
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Text

Public Class RealMediaPlayer
    Inherits System.Web.UI.WebControls.WebControl

    ''' <summary>
    ''' Width and height are kept as strings and go into the markup exactly as given.
    ''' </summary>
    Private _width As String = "320"
    Private _height As String = "240"
    Private _controls As String = "ImageWindow"
    Private _autostart As String = "true"
    Private _url As String

    Public Property videourl() As String
        Get
            Return _url
        End Get
        Set(ByVal Value As String)
            _url = Value
        End Set
    End Property

    <Description("Render control, depending of property values")> _
    Protected Overrides Sub RenderContents(ByVal output As HtmlTextWriter)

        Dim oTextBuilder As New StringBuilder()
        Dim sBrowserType As String = ""

        ' With no current HTTP context the browser type stays empty, which does not match the
        ' prefix and so selects the OBJECT markup.
        If Not (System.Web.HttpContext.Current Is Nothing) Then
            sBrowserType = System.Web.HttpContext.Current.Request.Browser.Type
        End If

        If Not sBrowserType.StartsWith("Netscape") Then
            oTextBuilder.Append("<OBJECT width=""" & _width & """ height=""" & _height & """ CLASSID=""CLSID:CFCDAA03-8BE4-11cf-B84B-0020AFBBCCFA"" VIEWASTEXT>" + ControlChars.CrLf)
            oTextBuilder.Append("<PARAM name=""controls"" value=""" & _controls & """>" + ControlChars.CrLf)
            oTextBuilder.Append("<PARAM name=""autostart"" value=""" & _autostart & """>" + ControlChars.CrLf)
            oTextBuilder.Append("<PARAM name=""src"" value=""" & _url & """>" + ControlChars.CrLf)
            oTextBuilder.Append("</OBJECT>")
        Else
            oTextBuilder.Append("<EMBED type=""video/vnd.rn-realvideo"" width=""" _
                & _width & """ height=""" & _height & _
                """ controls=""" & _controls & """ autostart=""" & _autostart & """ src=""" & _url & """")
            oTextBuilder.Append(">")
        End If
        output.Write(oTextBuilder.ToString())

    End Sub

End Class
