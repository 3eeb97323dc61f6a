''' <summary>
''' A button whose rendering adds an OnClick script that shows the getconfirmation text in a browser
''' confirm dialog. Declining returns false, which stops the click. JavaScriptStringEncode escapes
''' the text so it fits inside the quoted script string.
''' </summary>
Public Class ConfirmButton
    Inherits System.Web.UI.WebControls.Button

    Private mstrconfirmation As String


    Public Property getconfirmation() As String
        Get
            Return mstrconfirmation
        End Get
        Set(ByVal value As String)
            mstrconfirmation = value
        End Set
    End Property

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        Attributes("OnClick") = "return confirm('" & System.Web.HttpUtility.JavaScriptStringEncode(mstrconfirmation) & "')"

        MyBase.Render(writer)
    End Sub
End Class
