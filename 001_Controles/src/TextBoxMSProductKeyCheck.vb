' Extends a text box with a child regular-expression validator, set up at init and rendered right
' after the box, that checks a five-group product-key layout.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TextBoxMSProductKeyCheck
    Inherits TextBox
    Private req As New RegularExpressionValidator

    Private mstrmensaje As String = "Serie Producto Microsoft Invalida"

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
        ' Five hyphen-separated groups of five uppercase letters or digits 1 to 9, so lowercase
        ' letters, zeros and missing hyphens all fail.
        req.ValidationExpression = "^[A-Z1-9]{5}-[A-Z1-9]{5}-[A-Z1-9]{5}-[A-Z1-9]{5}-[A-Z1-9]{5}$"
        Controls.Add(New LiteralControl("&nbsp;"))
        Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        MyBase.Render(writer)

        req.RenderControl(writer)
    End Sub
End Class
