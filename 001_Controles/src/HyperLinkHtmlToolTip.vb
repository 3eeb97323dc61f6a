Option Strict On
Option Explicit On 
Imports System.ComponentModel
Imports System.Text

''' <summary>
''' ToolTip Html
''' </summary>
Public Class HyperLinkHtmlToolTip
    Inherits System.Web.UI.WebControls.HyperLink
    Dim mstrCssHtmlToolTipStyle As String = String.Empty
    Dim mstrToolTipTextoHtml As String = String.Empty
    Dim mstrToolTipStyle As String = "display: none; position: absolute; font-size: 10px; color: black;font-family: Arial, Helvetica, sans-serif; background-color: beige;"
    Dim mintSegundo As Integer = 4
    ''  <summary>
    ''  Duracion de la visualizacion del HtmlToolTip
    ''  </summary>
    <Description("Duración en segundos del HtmlToolTip mostrado")> Public Property ToolTipHtmlDuration() As Integer
        Get
            Return Me.mintSegundo
        End Get
        Set(ByVal Value As Integer)
            Me.mintSegundo = Value
        End Set
    End Property
    ''  <summary>
    ''  Declaracion del estilo para los elementos HTML implicados
    ''  </summary>
    <Bindable(True), Description("Identificador Cascade Style Sheet")> Public Property ToolTipHtmlCss() As String
        Get
            Return Me.mstrCssHtmlToolTipStyle
        End Get
        Set(ByVal Value As String)
            Me.mstrCssHtmlToolTipStyle = Value
        End Set
    End Property
    ''  <summary>
    ''  estilo visual HTML
    ''  </summary>
    <Bindable(True), Description("Propiedad Style de HTML para definir declarativamente la presentación")> Public Property ToolTipHtmlStyle() As String
        Get
            Return Me.mstrToolTipStyle
        End Get
        Set(ByVal Value As String)
            Me.mstrToolTipStyle = Value
        End Set
    End Property

    ''  <summary>
    ''  Texto del ToolTip 
    ''  </summary>
    <Bindable(True), Description("HTML que se mostrará en el HtmlToolTip")> Public Property ToolTipHtmlText() As String
        Get
            If MyBase.EnableViewState Then
                Return CType(ViewState("ToolTipHtmlText"), String)
            End If
            Return Me.mstrToolTipTextoHtml
        End Get
        Set(ByVal Value As String)
            If MyBase.EnableViewState Then ViewState("ToolTipHtmlText") = Value
            Me.mstrToolTipTextoHtml = Value
        End Set
    End Property
    ' Helper function to generate the script block for the positioning and class.
    '  <summary>
    '  Funciones javascrit, en el caso de que se desee no mostrar el HtmlToolTip se separarán los dos procesos de MouseOut y MouseOver
    '  </summary>
    Private Function ScriptFunctions() As String


        Dim sb As New StringBuilder
        ' Seconds become the milliseconds setTimeout expects. The default 4 gives "4000", and 0
        ' hides the tip at once.
        Dim tmrStrTime As String = CStr(mintSegundo * 1000)

        With sb
            .Append("<script type='text/jscript' language='jscript'> ")
            .Append(" var timeout = null; ")
            .Append(" var tipOffTimeout = null; ")

            ''  Function is called when a child hyperlink is activated
            .Append(" function TopicTipOn(anchor, id) { ")
            ' Scroll offsets turn pointer coordinates into page coordinates. The tip sits 18px
            ' below and 12px right of the pointer.
            .Append("   var targetY = document.body.scrollTop + window.event.clientY + 18; ")
            .Append("   var targetX = document.body.scrollLeft + window.event.clientX + 12; ")

            ' TopicTip is the shared div registered in OnPreRender, and the script fails without
            ' it.
            .Append("       TopicTip.style.left = targetX; ")
            .Append("         TopicTip.style.top = targetY; ")
            .Append("         var tip =   document.getElementById(id); ")

            ' One shared box serves every link by copying the hidden div of the hovered link.
            .Append("         TopicTip.innerHTML = tip.innerHTML; ")
            .Append("         TopicTip.style.display = 'block'; ")
            ' Clearing the pending timer lets a fresh hover restart the countdown, so the tip does
            ' not hide early.
            .Append("         if (tipOffTimeout != null) ")
            .Append("       window.clearTimeout(tipOffTimeout); ")
            .Append("         tipOffTimeout = window.setTimeout('TopicTipOff()', " + tmrStrTime + ", 'JScript'); }")

            ''  Function is called when a child hyperlink is deactivated (onmouseout)
            .Append(" ")
            .Append(" function TopicTipOff() { ")
            .Append(" if (tipOffTimeout != null) ")
            .Append("    window.clearTimeout(tipOffTimeout);")
            ' Reset so a later TopicTipOn does not clear a timer that already fired.
            .Append("    tipOffTimeout = null;                    ")
            .Append("   TopicTip.style.display = 'none'; }</script>")
        End With
        Return sb.ToString

    End Function
    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        ' The script is registered once per page, so the timeout in it comes from the first link
        ' to pre-render. Other links' durations have no effect.
        If Not MyBase.Page.ClientScript.IsClientScriptBlockRegistered("ToolTipScript") Then
            Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "ToolTipScript", Me.ScriptFunctions)
        End If
        ' Register the div to be used as the container for the toolTip text
        If Not MyBase.Page.ClientScript.IsClientScriptBlockRegistered("TopicTip") Then
            ' A non-blank CSS class takes precedence over the inline style. Like the script, only
            ' the first link's settings reach the shared box.
            If mstrCssHtmlToolTipStyle.Trim.Length > 0 Then
                Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "TopicTip", "<div id='TopicTip' class='" & mstrCssHtmlToolTipStyle & "'></div>")
            Else
                Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "TopicTip", "<div id='TopicTip' style='" & mstrToolTipStyle & "'></div>")
            End If
        End If
    End Sub
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' The id must match the one passed to TopicTipOn. The text is inserted as raw HTML.
        Dim output As String = "<div id='" & Me.UniqueID & "' style='DISPLAY: none'>" & Me.ToolTipHtmlText & "</div>"
        ' Attributes are set before the base render so they appear on the anchor tag.
        Me.Attributes("onmouseover") = "TopicTipOn(this, '" & Me.UniqueID & "');"
        Me.Attributes("onmouseout") = "TopicTipOff();"
        writer.Write(output)
        MyBase.Render(writer)
    End Sub
End Class
