' Renders an embedded YouTube Flash player. Size, video and script-access settings live in view
' state, and each setter stores Nothing when given the default so the getter falls back to its
' constant. RenderContents builds the markup in one pass: a nested object and embed pair for most
' browsers, or a lone EMBED tag when the browser type starts with Netscape. As a WebControl, its
' markup is written inside the default span tag.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Text

<DefaultProperty("Text"), ToolboxData("<{0}:YoutubePlayer runat=server></{0}:YoutubePlayer>")> _
Public Class YoutubePlayer
    Inherits System.Web.UI.WebControls.WebControl

    Private Const DefaultMovieURL As String = ""
    Private Const DefaultAllowScriptaccess As String = "always"
    Private Const DefaultWMode As String = "Transparent"
    Private Const Defaultwidth As String = "320"
    Private Const defaultheight As String = "240"

    <Bindable(True), Category("Configuración")> Public Property PlayerWidth() As String
        Get
            Dim s As String = CStr(ViewState("PlayerWidth"))
            ' VB's = treats Nothing like an empty string, so a missing entry and an empty one both
            ' give the default width.
            If (s = Nothing) Then
                Return Defaultwidth
            Else
                Return s
            End If
        End Get

        Set(value As String)
            ' Setting "320" stores Nothing while "400" is kept; the getter then returns "320" or
            ' "400" respectively.
            If (value <> Defaultwidth) Then
                ViewState("PlayerWidth") = value
            Else
                ViewState("PlayerWidth") = Nothing
            End If
        End Set
    End Property

    <Bindable(True), Category("Configuración")> Public Property PlayerHeight() As String
        Get
            Dim s As String = CStr(ViewState("PlayerHeight"))
            If (s = Nothing) Then
                Return defaultheight
            Else
                Return s
            End If
        End Get

        Set(value As String)
            If (value <> defaultheight) Then
                ViewState("PlayerHeight") = value
            Else
                ViewState("PlayerHeight") = Nothing
            End If
        End Set
    End Property

    <Bindable(True), Category("Configuración"), Description("URL de Pelicula YouTube.")> Public Property MovieURL() As String
        Get
            Dim s As String = CStr(ViewState("MovieURL"))
            ' Unlike the size getters, this checks only for a missing entry.
            If (s Is Nothing) Then
                Return DefaultMovieURL
            Else
                Return s
            End If
        End Get

        Set(value As String)
            If (value <> DefaultMovieURL) Then
                ViewState("MovieURL") = value
            Else
                ViewState("MovieURL") = Nothing
            End If
        End Set
    End Property

<Bindable(True), Category("Configuración"), Description("Permitir Script Access.")> Public Property ScriptAccess() As String
        Get
            Dim s As String = CStr(ViewState("ScriptAccess"))
            If (s = Nothing) Then
                Return DefaultAllowScriptaccess
            Else
                Return s
            End If
        End Get

        Set(value As String)
            If (value <> DefaultAllowScriptaccess) Then
                ViewState("ScriptAccess") = value
            Else
                ViewState("ScriptAccess") = Nothing
            End If
        End Set
    End Property


    Protected Overrides Sub RenderContents(ByVal output As HtmlTextWriter)
        Dim sbr As New StringBuilder()
        Dim browser As String = ""
        ' Without a current request, the browser stays blank and the object and embed branch is
        ' used.
        If System.Web.HttpContext.Current IsNot Nothing Then
            browser = System.Web.HttpContext.Current.Request.Browser.Type
        End If
        If Not browser.StartsWith("Netscape") Then
            ' The object params and the inner embed repeat the same size and script access, so
            ' whichever tag the browser uses gets them.
            sbr.Append("<object width='" + PlayerWidth + "' height='" + PlayerHeight + "'> ")
            ' MovieURL is appended after watch?v=, so here it acts as the video id; the Netscape
            ' branch below uses it whole as the source.
            sbr.Append("<param name='movie' value='http://www.youtube.com/watch?v=" + MovieURL + "'></param> ")
            sbr.Append("<param name='allowscriptaccess' value='" + ScriptAccess + "'></param> ")

            sbr.Append("<embed src='http://www.youtube.com/watch?v=" + MovieURL + "' ")
            sbr.Append("type='application/x-shockwave-flash' allowscriptaccess='" + ScriptAccess + "' ")
            sbr.Append("allowfullscreen='True' width='" + PlayerWidth + "' height='" + PlayerHeight + "'> ")
            sbr.Append("</embed></object>")
            output.Write(sbr)

        Else
            ' Enabled is joined with & and so renders as True or False.
            sbr.Append("<EMBED src=""" + MovieURL + """ application/x-shockwave-flash"" type=""application/x-shockwave-flash"" width=""" + PlayerWidth + """ height=""" + PlayerHeight & """ movie=""" + MovieURL + """ URL=""" + MovieURL + """ enabled=""" & Enabled & """ allowscriptaccess=""" + ScriptAccess + """ allowfullscreen=""True"" ")
            sbr.Append(">")
            output.Write(sbr.ToString())
        End If
    End Sub
End Class
