' Pairs a text box with a regular-expression validator for a sixteen-character code, which is
' rendered after the box. MensajeError is copied into the validator during OnInit.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class TextBox_ItalianFiscalCode
    Inherits TextBox
    Private req As New RegularExpressionValidator
    Private mstrmensaje As String = "Código Fiscal Italiano Invalido"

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
        ' The pattern is six letters, two digits, a letter, two digits, a letter, three digits and
        ' a final letter, in either case, as in ABCDEF12G34H567I.
        req.ValidationExpression = "^[A-Za-z]{6}[0-9]{2}[A-Za-z]{1}[0-9]{2}[A-Za-z]{1}[0-9]{3}[A-Za-z]{1}$"
        Me.Controls.Add(New LiteralControl("&nbsp;"))
        Me.Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        MyBase.Render(writer)
        req.RenderControl(writer)
    End Sub
End Class
