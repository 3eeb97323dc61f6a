' Pairs a text box with a regular-expression validator for an email address, which is rendered
' right after the box. OnInit copies MensajeError into the validator, so the message must be set
' before initialization.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TextBoxEmail
    Inherits TextBox
    Private req As New RegularExpressionValidator
    Public mstrmensaje As String

    Public Property MensajeError() As String
        Get
            Return mstrmensaje
        End Get
        Set(ByVal value As String)
            mstrmensaje = value
        End Set
    End Property

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        ' The ID is read once here, so an ID assigned after initialization is not seen by the
        ' validator.
        req.ControlToValidate = Me.ID
        req.ErrorMessage = mstrmensaje
        req.Display = ValidatorDisplay.Dynamic
        req.ValidationExpression = "(^[0-9a-zA-Z]+(?:[._+-][0-9a-zA-Z]+)*)@([0-9a-zA-Z]+(?:[._-][0-9a-zA-Z]+)*\.[0-9a-zA-Z]{2,})$"
        Me.Controls.Add(New LiteralControl("&nbsp;"))
        Me.Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        MyBase.Render(writer)
        req.RenderControl(writer)
    End Sub

End Class
