' Extends a text box with a regular-expression validator that is built at init, added as a child
' and rendered right after the box, so a wrong ISBN shows its message beside the field.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TextBoxISBN
    Inherits TextBox
    Private req As New RegularExpressionValidator

    Private mstrmensaje As String = "ISBN Invalido"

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
        ' Needs the literal prefix ISBN, whitespace, then exactly 13 digits, hyphens, spaces or X,
        ' as in "ISBN 0-306-40615-2".
        req.ValidationExpression = "^ISBN\s(?=[-0-9xX ]{13}$)(?:[0-9]+[- ]){3}[0-9]*[xX0-9]$"
        Controls.Add(New LiteralControl("&nbsp;"))
        Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        MyBase.Render(writer)

        req.RenderControl(writer)
    End Sub
End Class
