' Extends a text box with a child regular-expression validator for MD5 hex strings; the error
' message is copied into the validator at init, so MensajeError must be set before then to take
' effect.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TextBoxMD5Hash
    Inherits TextBox
    Private req As New RegularExpressionValidator

    Private mstrmensaje As String = "Cadena MD5 Invalida"

    Public Property MensajeError() As String
        Get
            Return mstrmensaje
        End Get
        Set(ByVal value As String)
            mstrmensaje = value
        End Set
    End Property
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        ' ControlToValidate takes the ID at init, so the box needs its ID assigned before this
        ' runs.
        req.ControlToValidate = ID
        req.ErrorMessage = mstrmensaje
        req.Display = ValidatorDisplay.Dynamic
        ' Requires exactly 32 hexadecimal digits, in either case.
        req.ValidationExpression = "^([a-fA-F0-9]{32})$"
        Controls.Add(New LiteralControl("&nbsp;"))
        Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        MyBase.Render(writer)

        req.RenderControl(writer)
    End Sub
End Class
