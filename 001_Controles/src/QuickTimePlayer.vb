' Embeds a movie file in a page and picks the markup from the requesting browser's name. Every
' setting lives in ViewState, and each getter supplies its own default when nothing is stored. For
' browsers named IE, OnPreRender registers an embedded script resource, and Render then writes a
' script call that passes every setting to CreateIEMOV. For other browsers, Render writes an EMBED
' tag with the same settings as attributes. Nothing is rendered in design mode, and a blank
' MOVFile makes Render throw.
Imports System
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Text
Imports System.Security.Permissions
Imports System.Web.UI.Design
Imports System.Drawing.Design

<DefaultProperty("MOVFile"), ToolboxData("<{0}:QuickTimePlayer runat=server></{0}:QuickTimePlayer>")> Public Class QuickTimePlayer

    Inherits System.Web.UI.Control

#Region "Properties"

    <Category("Data"), Description("URL to a QuickTime (*.mov) file"), DefaultValue(""), Editor(GetType(UrlEditor), GetType(UITypeEditor)), Bindable(True)> _
    Public Property MOVFile() As String
        Get
            ' An unset value comes back as an empty string rather than Nothing, so the Trim in
            ' Render never meets Nothing.
            Dim s As String = CType(ViewState("MOVFile"), String)
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("MOVFile") = Value
        End Set
    End Property

    <Bindable(True), DefaultValue(0), Category("Appearance")> _
Public Property Width() As Integer
        Get
            ' With nothing stored, the width is 200 pixels.
            If ViewState("Width") Is Nothing Then
                Return 200
            Else
                Return CInt(ViewState("Width"))
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative widths are ignored and the previous or default value stays, so this
            ' setter never stores a width below 1.
            If Value > 0 Then
                ViewState("Width") = Value
            End If
        End Set
    End Property

    <Bindable(True), DefaultValue(0), Category("Appearance")> Public Property Height() As Integer
        Get
            If ViewState("Height") Is Nothing Then
                Return 200
            Else
                Return CInt(ViewState("Height"))
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Same rule as Width: values below 1 are ignored.
            If Value > 0 Then
                ViewState("Height") = Value
            End If
        End Set
    End Property

    <Category("Behavior"), Description("Whether to start playing the video immediately upon page load"), DefaultValue(True), Bindable(True)> Public Property AutoPlay() As Boolean
        Get
            ' True unless False has been stored. With nothing stored the inner test is False, and
            ' the outer Not turns it into True.
            Return Not (Not ViewState("Play") Is Nothing AndAlso Not Convert.ToBoolean(ViewState("Play")))
        End Get
        Set(ByVal Value As Boolean)
            ViewState("Play") = Value
        End Set
    End Property

    <Category("Behavior"), Bindable(True), DefaultValue(True), Description("Whether to allow the context/save menu to appear")> Public Property ShowMenu() As Boolean
        Get
            ' Same pattern as AutoPlay, so the menu is shown unless False has been stored.
            Return Not (Not ViewState("ShowMenu") Is Nothing AndAlso Not Convert.ToBoolean(ViewState("ShowMenu")))
        End Get
        Set(ByVal Value As Boolean)
            ViewState("ShowMenu") = Value
        End Set
    End Property

    <DefaultValue(False), Bindable(True), Description("Whether to cache the video or not"), Category("Behavior")> Public Property Cache() As Boolean
        Get
            ' False unless True has been stored, the opposite default to AutoPlay and ShowMenu.
            Return (Not ViewState("Cache") Is Nothing AndAlso Convert.ToBoolean(ViewState("Cache")))
        End Get
        Set(ByVal Value As Boolean)
            ViewState("Cache") = Value
        End Set
    End Property

    <Description("Repeat video playback continuously."), DefaultValue(False), Category("Behavior"), Bindable(True)> Public Property [Loop]() As Boolean
        Get
            Return (Not ViewState("Loop") Is Nothing AndAlso Convert.ToBoolean(ViewState("Loop")))
        End Get
        Set(ByVal Value As Boolean)
            ViewState("Loop") = Value
        End Set
    End Property

    <Description("Player Visibility"), Category("Appearance"), Bindable(True), DefaultValue(False)> Public Property Hidden() As Boolean
        Get
            Return (Not ViewState("Hidden") Is Nothing AndAlso Convert.ToBoolean(ViewState("Hidden")))
        End Get
        Set(ByVal Value As Boolean)
            ViewState("Hidden") = Value
        End Set
    End Property

    <Bindable(True), DefaultValue(0), Category("Appearance")> Public Property BackColor() As System.Drawing.Color
        Get
            If ViewState("BackColor") Is Nothing Then
                ' Color.Empty means no background was chosen, and both render paths then leave the
                ' background color out.
                Return Drawing.Color.Empty
            Else
                Return CType((ViewState("BackColor")), Drawing.Color)
            End If
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ViewState("BackColor") = Value
        End Set
    End Property

#End Region

#Region "Overrides"

    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        MyBase.OnPreRender(e)

        If DesignMode Then
        Else

            Dim oHTTPBC As System.Web.HttpBrowserCapabilities
            oHTTPBC = Context.Request.Browser

            ' Render repeats this browser test, so the resource is registered on exactly the
            ' requests that go through RenderForIE. A change to one test needs the same change in
            ' the other.
            If oHTTPBC.Browser.ToString.ToUpper = "IE" Then
                Dim cstype As Type = Me.GetType()
                Dim csname1 As String = "Controles.qt.js"
                Dim cs As ClientScriptManager = Page.ClientScript
                'registers an embedded javascript and inserts it directly into your asp.net page
                cs.RegisterClientScriptResource(cstype, csname1)
            End If
            oHTTPBC = Nothing
        End If
    End Sub

    Protected Overrides Sub Render(ByVal output As HtmlTextWriter)

        If DesignMode Then
            Return


        Else
            Dim oHTTPBC As System.Web.HttpBrowserCapabilities

            ' A blank or whitespace-only MOVFile stops rendering with an exception instead of
            ' writing a player with no source.
            If (MOVFile.Trim() = "" OrElse Width = 0 OrElse Height = 0) Then
                Throw New ArgumentNullException("MOVFile property is missing")
            End If

            oHTTPBC = Context.Request.Browser

            If oHTTPBC.Browser.ToString.ToUpper = "IE" Then
                RenderForIE(output)
            Else
                RenderForAlt(output)
            End If
            oHTTPBC = Nothing
        End If


    End Sub

#End Region

#Region "Rendering"

    Private Sub RenderForIE(ByVal output As HtmlTextWriter)
        Dim _strData As New StringBuilder

        ' Builds one JavaScript call. Its arguments are, in order, the client id, the resolved
        ' URL, width, height, a quoted color that is empty when none is set, and then the
        ' autoplay, loop, cache, hidden and kiosk flags.
        _strData.Append("CreateIEMOV('")
        _strData.Append(ClientID)
        _strData.Append("', '")
        _strData.Append(Page.ResolveClientUrl(MOVFile))
        _strData.Append("', ")
        _strData.Append(Width.ToString())
        _strData.Append(", ")
        _strData.Append(Height.ToString())
        _strData.Append(",'")
        If (Not BackColor.IsEmpty) Then
            _strData.Append(Color2Hex(BackColor))
        End If
        _strData.Append("',")
        ' Booleans are lowered so that True becomes the JavaScript literal true.
        _strData.Append(AutoPlay.ToString().ToLower())
        _strData.Append(", ")
        _strData.Append([Loop].ToString().ToLower())
        _strData.Append(", ")
        _strData.Append(Cache.ToString().ToLower())
        _strData.Append(", ")
        _strData.Append(Hidden.ToString().ToLower())
        _strData.Append(", ")
        ' The last argument is the inverse of ShowMenu: ShowMenu True gives false here, meaning no
        ' kiosk mode.
        _strData.Append((Not ShowMenu).ToString().ToLower())
        _strData.Append(");")

        output.Write("<script language='JavaScript'>")
        output.Write(_strData.ToString())
        output.Write("</script>")
    End Sub

    Private Sub RenderForAlt(ByVal output As HtmlTextWriter)
        Dim _strPageName As String = _
            "http://www.apple.com/quicktime/download/"
        Dim _strData As New StringBuilder
        ' Each appended piece that starts with a quote closes the previous attribute's value, so
        ' height is closed by whichever of bgcolor or autoplay comes next. A new attribute must
        ' follow the same pattern.
        _strData.Append("<EMBED ")
        _strData.Append(" pluginspage='")
        _strData.Append(_strPageName)
        _strData.Append("' enablejavascript = 'true' ")
        _strData.Append("src='")
        _strData.Append(Page.ResolveClientUrl(MOVFile))
        _strData.Append("' width='")
        _strData.Append(Width.ToString())
        _strData.Append("' height='")
        _strData.Append(Height.ToString())
        If (Not BackColor.IsEmpty) Then
            _strData.Append("' bgcolor='")
            _strData.Append(Color2Hex(BackColor))
        End If
        _strData.Append("' autoplay='")
        _strData.Append(AutoPlay.ToString().ToLower())
        _strData.Append("' loop='")
        _strData.Append([Loop].ToString().ToLower())
        _strData.Append("' cache='")
        _strData.Append(Cache.ToString().ToLower())
        _strData.Append("' kioskmode='")
        ' kioskmode takes the inverse of ShowMenu, as in RenderForIE.
        _strData.Append((Not ShowMenu).ToString().ToLower())
        _strData.Append("'")
        ' hidden is a bare attribute, written only when Hidden is True.
        If Hidden Then _strData.Append(" hidden ")
        _strData.Append(" />")

        output.Write(_strData.ToString())

    End Sub
#End Region

#Region "Utility"
    Public Function Color2Hex(ByVal c As Drawing.Color) As String
        ' ToArgb packs alpha, red, green and blue into one Integer. Masking with 16777215 drops
        ' the alpha byte, and x6 pads to six lowercase hex digits with no # prefix, so Color.Blue
        ' becomes 0000ff.
        Return String.Format("{0:x6}", c.ToArgb() And 16777215)
    End Function

#End Region

End Class
