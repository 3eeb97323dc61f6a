' Extends a text box with a child regular-expression validator, set up at init and rendered right
' after the box, that checks MAC address layout.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TextBoxMacAddress
    Inherits TextBox
    Private req As New RegularExpressionValidator

    Private mstrmensaje As String = "MAC Address Invalida"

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
        ' Six pairs of hex digits joined by colons, as in "00:1A:2b:3C:4d:5E"; hyphen separators
        ' or single-digit pairs fail.
        req.ValidationExpression = "^([0-9a-fA-F][0-9a-fA-F]:){5}([0-9a-fA-F][0-9a-fA-F])$"
        Controls.Add(New LiteralControl("&nbsp;"))
        Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        MyBase.Render(writer)

        req.RenderControl(writer)
    End Sub
End Class
