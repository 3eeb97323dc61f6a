' Pairs a text box with a regular-expression validator for phone numbers, which is rendered after
' the box. The error message is copied into the validator during OnInit.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class TextBoxIntNumber
    Inherits TextBox
    Private req As New RegularExpressionValidator
    Private mstrmensaje As String = "Número Internacional Invalido"

    Public Property MensajeError() As String
        Get
            Return mstrmensaje
        End Get
        Set(ByVal value As String)
            mstrmensaje = value
        End Set
    End Property

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        req = New RegularExpressionValidator
        req.ControlToValidate = Me.ID
        req.ErrorMessage = mstrmensaje
        req.Display = ValidatorDisplay.Dynamic
        ' An optional leading part may hold a bracket, a plus sign and digits. After it comes any
        ' mix of digits, underscores, hyphens, spaces and brackets, so +39 (02) 1234-5678 passes
        ' while any letter fails.
        req.ValidationExpression = "^(\(?\+?[0-9]*\)?)?[0-9_\- \(\)]*$"
        Me.Controls.Add(New LiteralControl("&nbsp;"))
        Me.Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        MyBase.Render(writer)
        req.RenderControl(writer)
    End Sub
End Class
