' Extends a text box with a child regular-expression validator, set up at init and rendered right
' after the box, that checks password makeup.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TextBoxPasswordValidator
    Inherits TextBox
    Private req As New RegularExpressionValidator
    Private mstrmensaje As String = "Debe Ingresar de 6-20 caracteres, incluyendo una mayuscula y un digito"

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
        ' Lookaheads demand a digit and a letter and forbid underscores, non-word characters and
        ' codes 7B to FF hex; length is 6 to 15, so "abc123" passes while "abc12" and "abc_123"
        ' fail.
        req.ValidationExpression = "^(?=.*\d)(?=.*[a-zA-Z])(?!.*[\W_\x7B-\xFF]).{6,15}$"
        Controls.Add(New LiteralControl("&nbsp;"))
        Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        MyBase.Render(writer)

        req.RenderControl(writer)
    End Sub
End Class
