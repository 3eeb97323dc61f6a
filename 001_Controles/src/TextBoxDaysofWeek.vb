Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class TextBoxDaysofWeek
    Inherits TextBox
    Private req As New RegularExpressionValidator
    Private mstrmensaje As String = "No ha ingresado un día de la semana correcto"

    Public Property MensajeError() As String
        Get
            Return mstrmensaje
        End Get
        Set(ByVal value As String)
            mstrmensaje = value
        End Set
    End Property

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        req.ControlToValidate = Me.ID
        req.ErrorMessage = mstrmensaje
        req.Display = ValidatorDisplay.Dynamic
        ' Accepts unaccented Spanish day names and abbreviations, with the capitals exactly as
        ' written. Examples are Dom, Lun., Martes, Vie., Viernes, Sabado and Jueves.
        req.ValidationExpression = "^(Dom(ingo|\.)?|Lun(es|\.)?|Mart(es|\.)?|Vie(rnes|\.)?)$|Mier(\.|coles)?$|Sab(\.|ado)?$|J((ue?)|(ueves?))\.?$"
        Me.Controls.Add(New LiteralControl("&nbsp;"))
        Me.Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' MaxLength is forced to 9, the length of Miercoles, at every render, replacing any earlier
        ' value.
        MyBase.MaxLength = 9
        MyBase.Render(writer)
        req.RenderControl(writer)
    End Sub
End Class
