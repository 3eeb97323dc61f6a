' Changes a text box's letter case in the browser. At render time it sets an onChange handler that
' rewrites the value to upper or lower case, according to EstiloLetra.
Imports System.Web.UI.WebControls

Public Class TextBoxCapital
    Inherits TextBox

    Private mintcapitalizacion As Integer = 0
    Private Const evento As String = "onChange"

    Enum capitalizacion
        Normal
        Mayuscula
        Minuscula
    End Enum

    Public Property EstiloLetra() As capitalizacion
        Get
            Return mintcapitalizacion
        End Get
        Set(ByVal value As capitalizacion)
            mintcapitalizacion = value
        End Set
    End Property

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)

        Dim s As String = String.Empty
        ' Normal matches no case and leaves s empty, so no handler is written and the attributes
        ' are left as they are.
        Select Case mintcapitalizacion
            Case capitalizacion.Mayuscula
                s = "javascript:this.value=this.value.toUpperCase();"
            Case capitalizacion.Minuscula
                s = "javascript:this.value=this.value.toLowerCase();"
        End Select
        If s.Length > 0 Then
            Me.Attributes(evento) = s

        End If
        MyBase.Render(writer)

    End Sub

End Class
