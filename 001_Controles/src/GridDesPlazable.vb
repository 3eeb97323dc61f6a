' Wraps the grid's normal table output in a div with overflow:auto, so a grid larger than the
' given width and height scrolls inside that box instead of growing the page.
Option Strict On
Option Explicit On 

'' <summary>
'' Scrollable Details Grid
'' </summary>

Public Class GridDesPlazable
    Inherits System.Web.UI.WebControls.DataGrid
    Dim mstrheight As String = "100px"
    Dim mstrwidth As String = "100px"

    ''' <summary>
    ''' Because Visual Basic ignores case, this hides the inherited Width, so it sizes the scrolling
    ''' div rather than the table.
    ''' </summary>
    Public Property width() As String
        Get
            Return Me.mstrwidth
        End Get
        Set(ByVal Value As String)
            mstrwidth = Value
        End Set
    End Property
    Public Property height() As String
        Get
            Return Me.mstrheight
        End Get
        Set(ByVal Value As String)
            mstrheight = Value
        End Set
    End Property
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        '' anadir un DIV con definicion en overflow:auto;width:;height:;ms_positioning=flowlayout
        Dim mstrDiv As String
        ' Both strings go into the style unchanged, so they need CSS units, for example "300px"
        ' gives Width:300px.
        mstrDiv = String.Format("<div style='overflow:auto; Width:{0}; Height:{1}; ms_positioning=FlowLayout'>", Me.mstrwidth, Me.mstrheight)
        writer.Write(mstrDiv)
        ' The base output must come between the opening and closing tags to sit inside the
        ' scrolling box.
        MyBase.Render(writer)
        writer.Write("</div>")
    End Sub
End Class
