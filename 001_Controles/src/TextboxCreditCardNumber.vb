' Pairs a text box with a regular-expression validator for a sixteen-digit card number, which is
' shown after the box. MensajeError is copied into the validator in OnInit.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class TextboxCreditCardNumber
    Inherits TextBox
    Private req As New RegularExpressionValidator
    Private mstrmensaje As String = "Número de Tarjeta Invalido"

    Public Property MensajeError() As String
        Get
            Return mstrmensaje
        End Get
        Set(ByVal value As String)
            mstrmensaje = value
        End Set
    End Property

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        req.ControlToValidate = Me.ID
        req.ErrorMessage = mstrmensaje
        req.Display = ValidatorDisplay.Dynamic
        ' The number is sixteen digits in four groups of four, separated throughout by hyphens,
        ' throughout by spaces, or not at all. 1234-5678 9012 3456 mixes separators and fails.
        req.ValidationExpression = "^(\d{4}-){3}\d{4}$|^(\d{4} ){3}\d{4}$|^\d{16}$"
        Me.Controls.Add(New LiteralControl("&nbsp;"))
        Me.Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        MyBase.Render(writer)
        req.RenderControl(writer)
    End Sub
End Class
