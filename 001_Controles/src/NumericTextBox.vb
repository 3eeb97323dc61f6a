' Restricts a text box to numeric input in the browser by wiring it to two client script functions
' that the control builds itself. OnLoad registers both script blocks with the page, and Render
' then attaches the keypress filter and, when IncluirValidacion is on, an onchange check that
' receives Decimales and ValorPreDefinido. The three settings are plain fields, not ViewState, so
' they must be set again on every request to survive a postback.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Web.UI.Design

Public Class NumericTextBox
    Inherits System.Web.UI.WebControls.TextBox

    Private _IncluirValidacion As Boolean = False
    Private _Decimales As Integer = 0
    Private _ValorPreDefinido As Double = 0

    Protected Overrides Sub Render(ByVal output As System.Web.UI.HtmlTextWriter)
        'Agregando KeyPress
        Attributes.Add("onkeypress", "javascript:TeclaDecimal();")

        If _IncluirValidacion Then
            ' ValorPreDefinido is written with the invariant culture so that 2.5 appears as 2.5
            ' and not as 2,5, which would add an extra argument to the JavaScript call.
            Dim sOnChange As String = "javascript:ChequearNumero(this," & _Decimales.ToString & "," & _ValorPreDefinido.ToString(System.Globalization.CultureInfo.InvariantCulture) & ");"
            Attributes.Add("onchange", sOnChange)
        End If

        MyBase.Render(output)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Dim cadena, cadenaOC As New StringBuilder
        Dim nl As String = System.Environment.NewLine

        cadena.Append("<script language='javascript'>").Append(nl)
        cadena.Append("function TeclaDecimal() {").Append(nl)
        cadena.Append("var sKey;").Append(nl)
        cadena.Append("sKey = String.fromCharCode(window.event.keyCode);").Append(nl)
        ' Only digits and the dot pass. Any other key, including a minus sign or a comma, has its
        ' keyCode set to 0, so the character is dropped. Nothing limits a value to one dot.
        cadena.Append("if (!((sKey >= '0' && sKey <= '9') || (sKey == '.'))) { window.event.keyCode = 0; } ").Append(nl)
        cadena.Append("}").Append(nl)
        cadena.Append("</script>")


        cadenaOC.Append("<script language='javascript'>").Append(nl)
        cadenaOC.Append("function ChequearNumero(fieldName, decimals, mdefault) {").Append(nl)
        cadenaOC.Append(" if (isNaN(fieldName.value)) {").Append(nl)
        cadenaOC.Append("    fieldName.value=mdefault;").Append(nl)
        cadenaOC.Append(" } else {").Append(nl)
        ' With decimals 2, 1.25 gives 125 on both sides and is kept. 1.255 gives 125.5 against 125
        ' and is replaced by the default. The product is rounded to 15 significant digits, so 1.15
        ' gives 115 and not 114.99999999999999.
        cadenaOC.Append("    timeshundred = parseFloat((fieldName.value * Math.pow(10, decimals)).toPrecision(15));").Append(nl)
        ' parseInt drops the fractional part, so the two values differ exactly when the scaled
        ' input still has digits beyond the allowed decimals.
        cadenaOC.Append("    integervalue = parseInt(timeshundred);").Append(nl)
        cadenaOC.Append("    if (timeshundred != integervalue) {").Append(nl)
        cadenaOC.Append("        fieldName.value=mdefault;").Append(nl)
        cadenaOC.Append("   }").Append(nl)
        cadenaOC.Append(" }").Append(nl)
        cadenaOC.Append("}").Append(nl)
        cadenaOC.Append("</script>")

        ' The current handler is taken as the Page, so a handler that is not a Page makes this
        ' conversion throw.
        Dim pagina As Page = HttpContext.Current.Handler

        If Not pagina.ClientScript.IsClientScriptBlockRegistered("DecBoxKP") Then
            pagina.ClientScript.RegisterClientScriptBlock(Me.GetType, "DecBoxKP", cadena.ToString)
        End If
        If Not pagina.ClientScript.IsClientScriptBlockRegistered("DecBoxOC") Then
            ' Only an instance that uses the checking script registers it, so a page whose boxes
            ' all skip validation never emits it.
            If _IncluirValidacion Then
                pagina.ClientScript.RegisterClientScriptBlock(Me.GetType, "DecBoxOC", cadenaOC.ToString)
            End If

        End If
    End Sub

    Public Property IncluirValidacion() As Boolean
        Get
            Return _IncluirValidacion
        End Get
        Set(ByVal value As Boolean)
            _IncluirValidacion = value
        End Set
    End Property

    Public Property Decimales() As Integer
        Get
            Return _Decimales
        End Get
        Set(ByVal value As Integer)
            _Decimales = value
        End Set
    End Property

    Public Property ValorPreDefinido() As Double
        Get
            Return _ValorPreDefinido
        End Get
        Set(ByVal value As Double)
            _ValorPreDefinido = value
        End Set
    End Property

End Class
