' Extends a text box with a child regular-expression validator, set up at init and rendered after
' the box, that accepts 24-hour times.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TextBoxValidTime
    Inherits TextBox
    Private req As New RegularExpressionValidator

    Private mstrmensaje As String = "No ha ingresado un formato de hora correcto"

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
        ' Either H:MM or HH:MM with hour 0 to 23 and minutes 00 to 59, or a bare hour: "9:05",
        ' "09:05" and "23" pass, while "24:00", "9:5" and "07" fail.
        req.ValidationExpression = "(^([0-9]|[0-1][0-9]|[2][0-3]):([0-5][0-9])$)|(^([0-9]|[1][0-9]|[2][0-3])$)"
        Controls.Add(New LiteralControl("&nbsp;"))
        Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        ' Set on every render, so any MaxLength given in markup is replaced by 8.
        Me.MaxLength = 8
        MyBase.Render(writer)
        req.RenderControl(writer)
    End Sub
End Class
