' Shows an HTML tooltip beside a text box on hover. Each instance renders its text in a hidden div
' named by its UniqueID and wires mouse events on the box, while OnPreRender gives the page one
' shared script and one shared TopicTip div. On mouseover the script copies the hidden markup into
' the shared div, places it near the cursor and schedules hiding; on mouseout it hides at once.
Imports System
Imports System.ComponentModel
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TextBoxToolTip
    Inherits TextBox

    Dim mstrCssTextboxToolTipStyle As String = String.Empty
    Dim mstrToolTipTextoHtml As String = String.Empty
    ''' <summary>
    ''' Inline style for the shared tip div, used only when ToolTipHtmlCss is blank; it starts
    ''' hidden and absolutely positioned so the script can move and show it.
    ''' </summary>
    Dim mstrToolTipStyle As String = "display: none; position: absolute; font-size: 10px; color: black;font-family: Arial, Helvetica, sans-serif; background-color: beige;"
    ''' <summary>
    ''' Seconds before a shown tip hides itself; ScriptFunctions multiplies by 1000 and implicitly
    ''' turns the product into text, so 4 becomes a "4000" ms timeout.
    ''' </summary>
    Dim mintSegundo As Integer = 4

    <Description("Duración en segundos del ToolTip mostrado")> _
    Public Property ToolTipHtmlDuration() As Integer
        Get
            Return mintSegundo
        End Get
        Set(ByVal Value As Integer)
            mintSegundo = Value
        End Set
    End Property

    <Bindable(True), Description("Identificador Cascade Style Sheet")> _
    Public Property ToolTipHtmlCss() As String
        Get
            Return mstrCssTextboxToolTipStyle
        End Get
        Set(ByVal Value As String)
            mstrCssTextboxToolTipStyle = Value
        End Set
    End Property


    <Bindable(True), Description("Propiedad Style de HTML para definir declarativamente la presentación")> _
    Public Property ToolTipHtmlStyle() As String
        Get
            Return mstrToolTipStyle
        End Get
        Set(ByVal Value As String)
            mstrToolTipStyle = Value
        End Set
    End Property

    <Bindable(True), Description("HTML que se mostrará en el ToolTip")> _
    Public Property ToolTipHtmlText() As String
        Get
            ' With view state off the text kept in the field is returned.
            If Me.EnableViewState Then
                Return CStr(Me.ViewState("ToolTipHtmlText"))
            Else
                Return mstrToolTipTextoHtml
            End If
        End Get
        Set(ByVal Value As String)
            ' With view state on, the value is also stored there so it survives postbacks; the
            ' field is written either way.
            If Me.EnableViewState Then
                Me.ViewState("ToolTipHtmlText") = Value
            End If
            mstrToolTipTextoHtml = Value
        End Set
    End Property

    Private Function ScriptFunctions() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim strJStipOffTimeout As String = mintSegundo * 1000
        With sb
            .Append("<script type='text/jscript' language='jscript'> ")
            .Append(" var timeout = null; ")
            .Append(" var tipOffTimeout = null; ")
            .Append(" function TopicTipOn(anchor, id) { ")
            ' Places the tip 18 pixels below and 12 to the right of the cursor, allowing for page
            ' scroll.
            .Append("   var targetY = document.body.scrollTop + window.event.clientY + 18; ")
            .Append("   var targetX = document.body.scrollLeft + window.event.clientX + 12; ")
            .Append("       TopicTip.style.left = targetX; ")
            .Append("         TopicTip.style.top = targetY; ")
            .Append("         var tip =   document.getElementById(id); ")
            .Append("         TopicTip.innerHTML = tip.innerHTML; ")
            .Append("         TopicTip.style.display = 'block'; ")
            ' Clearing any pending timeout first lets a new hover restart the countdown rather
            ' than an old timer hiding the new tip early.
            .Append("         if (tipOffTimeout != null) ")
            .Append("       window.clearTimeout(tipOffTimeout); ")
            .Append("         tipOffTimeout = window.setTimeout('TopicTipOff()', " & strJStipOffTimeout & ", 'JScript'); }")
            .Append(" ")
            .Append(" function TopicTipOff() { ")
            .Append(" if (tipOffTimeout != null) ")
            .Append("    window.clearTimeout(tipOffTimeout);")
            .Append("    tipOffTimeout = null;                    ")
            .Append("   TopicTip.style.display = 'none'; }</script>")
        End With
        Return sb.ToString()
    End Function

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        ' Registering under the same type and key again is ignored, so the script and the shared
        ' div appear once per page however many of these boxes it holds.
        Dim blnRegistro As Boolean = Not Page.ClientScript.IsClientScriptBlockRegistered("ToolTipScript")
        If blnRegistro Then
            Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "ToolTipScript", ScriptFunctions())
        End If
        blnRegistro = Not Page.ClientScript.IsClientScriptBlockRegistered("TopicTip")
        If blnRegistro Then
            ' A non-blank CSS class replaces the inline style; since the div is shared, whichever
            ' box registers it first decides the look of every tip on the page.
            If mstrCssTextboxToolTipStyle.Trim().Length > 0 Then
                Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "TopicTip", "<div id='TopicTip' class='" + mstrCssTextboxToolTipStyle + "'></div>")
            Else
                Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "TopicTip", "<div id='TopicTip' style='" + mstrToolTipStyle + "'></div>")
            End If
        End If
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        ' The hidden div's id is the UniqueID that onmouseover passes to TopicTipOn, which reads
        ' its innerHTML.
        Dim final As String = "<div id='" + Me.UniqueID + "' style='DISPLAY: none'>" + Me.ToolTipHtmlText + "</div>"
        'Add the values.
        Me.Attributes("onmouseover") = "TopicTipOn(this, '" + Me.UniqueID & "');"
        Me.Attributes("onmouseout") = "TopicTipOff();"
        'Write the results back to the output stream
        writer.Write(final)
        MyBase.Render(writer)
    End Sub
End Class
