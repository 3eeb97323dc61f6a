Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class TextBoxFolderName
    Inherits TextBox
    ''' <summary>
    ''' The validator is held in a field so that OnInit can configure it and Render can draw it
    ''' after the text box.
    ''' </summary>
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
        req.ControlToValidate = Me.ID
        ' ErrorMessage is copied here once, so MensajeError must be set before OnInit runs (for
        ' example, in markup) for it to be shown.
        req.ErrorMessage = mstrmensaje
        req.Display = ValidatorDisplay.Dynamic
        ' Rejects \ / ? * " ' > < : | anywhere in the value. The doubled quote in the string is
        ' one literal quote character.
        req.ValidationExpression = "^[^\\\/\?\*""\'\>\<\:\|]*$"
        Me.Controls.Add(New LiteralControl("&nbsp;"))
        ' Adding the validator as a child puts it into the page's control tree, where it takes
        ' part in validation.
        Me.Controls.Add(req)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' The input is drawn first and the validator's message right after it.
        MyBase.Render(writer)
        req.RenderControl(writer)
    End Sub
End Class
