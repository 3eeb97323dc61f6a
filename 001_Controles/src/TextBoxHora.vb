Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class TextBoxHora
    Inherits TextBox
    Private req As New RegularExpressionValidator
    Private mstrmensaje As String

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
        ' 12-hour times need one space and AM or PM, as in 9:30 PM. 24-hour times take two digits
        ' for the hour, 00 to 23, as in 14:30.
        req.ValidationExpression = "^((0?[1-9]|1[012])(:[0-5]\d){0,2}(\ [AP]M))$|^([01]\d|2[0-3])(:[0-5]\d){0,2}$"
        Me.Controls.Add(New LiteralControl("&nbsp;"))
        Me.Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' MaxLength is forced to 8 at every render, replacing any value set in markup or code.
        MyBase.MaxLength = 8
        MyBase.Render(writer)
        req.RenderControl(writer)
    End Sub
End Class
