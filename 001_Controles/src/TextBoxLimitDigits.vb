' Extends a text box with a child regular-expression validator, set up at init and rendered just
' after the box, that limits entries to short decimal numbers.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TextBoxLimitDigits
    Inherits TextBox

    Private req As New RegularExpressionValidator

    Private mstrmensaje As String = "Número Invalido"

    Public Property MensajeError() As String
        Get
            Return mstrmensaje
        End Get
        Set(ByVal value As String)
            mstrmensaje = value
        End Set
    End Property
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        req.ControlToValidate = ID
        req.ErrorMessage = mstrmensaje
        req.Display = ValidatorDisplay.Dynamic
        ' One to five digits with an optional point and one or two decimals: "12345.67" passes,
        ' while "123456" and "1." fail.
        req.ValidationExpression = "^\d{1,5}(\.\d{1,2})?$"
        Controls.Add(New LiteralControl("&nbsp;"))
        Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        MyBase.Render(writer)

        req.RenderControl(writer)
    End Sub

End Class
