Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Composite control: name and birth-date boxes, a button and a result label. The children are laid
''' out inside an HTML table. Because it is a naming container, each child's ID gets this control's
''' prefix, so several instances on one page do not clash.
''' </summary>
Public Class CalculoEdad
    Inherits Control
    Implements INamingContainer

    Dim txtName As New TextBox()
    Dim txtDOB As New TextBox()
    Dim btnResult As New Button()
    Dim lblResult As New Label()

    ''' <summary>
    ''' Defaults to midnight today (today's date formatted as text and converted back), so an
    ''' unchanged field yields an age of zero.
    ''' </summary>
    Dim _DOB As DateTime = Format(Now, "yyyy-MM-dd")
    Dim _Name As String
    Dim _ButtonCaption As String = "Result"

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Name As String)
            _Name = Name
        End Set
    End Property

    Public Property DOB() As DateTime
        Get
            Return _DOB
        End Get
        Set(ByVal DOB As DateTime)
            _DOB = DOB
        End Set
    End Property
    Public Property ButtonCaption() As String
        Get
            Return _ButtonCaption
        End Get
        Set(ByVal ButtonCaption As String)
            _ButtonCaption = ButtonCaption
        End Set
    End Property


    Protected Overrides Sub CreateChildControls()
        Dim sRenLi As String = ""
        
        sRenLi &= "<table id='tblAgeCalWCC' width='100%'border='0'>"
        sRenLi &= "<tr>"
        sRenLi &= "<td width='25%'> </td>"
        sRenLi &= "<td width='10%'> </td>"
        sRenLi &= "<td width='25%'> </td>"
        sRenLi &= "<td width='16%'> </td>"
        sRenLi &= "<td width='24%'> </td>"
        sRenLi &= "</tr>"
        sRenLi &= "<tr>"
        sRenLi &= "<td> </td>"
        sRenLi &= "<td><font face='Verdana, Arial, Helvetica, sans-serif'>Name:</font></td>"
        sRenLi &= "<td>"

        ' Each literal leaves a table cell open, and the next literal closes it. The order of
        ' these Controls.Add calls is the order of the rendered HTML, so moving a call breaks the
        ' table.
        Controls.Add(New LiteralControl(sRenLi))
        txtName.ID = "txtName"
        txtName.Text = _Name
        Controls.Add(txtName)
        sRenLi = ""
        sRenLi &= "</td>"
        sRenLi &= "<td> </td>"
        sRenLi &= "<td> </td>"
        sRenLi &= "</tr>"
        sRenLi &= "<tr>"
        sRenLi &= "<td> </td>"
        sRenLi &= "<td><font face='Verdana, Arial, Helvetica, sans-serif'>DOB:</font></td>"
        sRenLi &= "<td>"

        Controls.Add(New LiteralControl(sRenLi))
        txtDOB.ID = "txtDOB"
        ' Assigning the DateTime to Text converts it with the current culture, and AgeCalFun later
        ' parses it back with IsDate under that same culture.
        txtDOB.Text = DOB
        Controls.Add(txtDOB)

        sRenLi = ""
        sRenLi &= "</td>"
        sRenLi &= "<td> </td>"
        sRenLi &= "<td> </td>"
        sRenLi &= "</tr>"
        sRenLi &= "<tr>"
        sRenLi &= "<td> </td>"
        sRenLi &= "<td colspan='2' align=center> "
        Controls.Add(New LiteralControl(sRenLi))

        btnResult.ID = "btnResult"
        btnResult.Text = _ButtonCaption
        Controls.Add(btnResult)
        ' The handler is wired while the children are built, so the Click only fires on postback
        ' if the children are built again then.
        AddHandler btnResult.Click, AddressOf btnResult_Click

        sRenLi = ""
        sRenLi &= "</td>"
        sRenLi &= "<td> </td>"
        sRenLi &= "<td> </td>"
        sRenLi &= "</tr>"
        sRenLi &= "<tr>"
        sRenLi &= "<td> </td>"
        sRenLi &= "<td colspan='3'> <font face='Verdana, Arial, Helvetica, sans-serif'>"
        Controls.Add(New LiteralControl(sRenLi))

        lblResult.ID = "lblResult"
        lblResult.Text = ""
        Controls.Add(lblResult)

        sRenLi = ""
        sRenLi &= "</font></td>"
        sRenLi &= "<td> </td>"
        sRenLi &= "</tr>"
        sRenLi &= "</table>"
        Controls.Add(New LiteralControl(sRenLi))
    End Sub

    Private Sub btnResult_Click(ByVal obj As Object, ByVal e As EventArgs)
        ' The name is echoed back from user input, and the encoding keeps it from being rendered
        ' as markup in the label.
        lblResult.Text = HttpUtility.HtmlEncode(AgeCalFun(txtName.Text, txtDOB.Text))
    End Sub

    ''' <summary>
    ''' Computes years, months and days by subtracting field by field with borrowing, the way you do
    ''' subtraction by hand. Any text IsDate rejects gives the fixed error message.
    ''' </summary>
    Private Function AgeCalFun(ByVal Name As String, ByVal DOB As String) As String
        If IsDate(DOB) Then
            Dim DEYear As Integer = Year(DOB)
            Dim DEMonth As Integer = Month(DOB)
            Dim DEDay As Integer = Microsoft.VisualBasic.Day(CDate(DOB))
            Dim CEYear As Integer = Year(Now)
            Dim CEMonth As Integer = Month(Now)
            Dim CEDay As Integer = Microsoft.VisualBasic.Day(Now)
            If CEDay < DEDay Then
                ' Borrows a month's days. Born 2000-03-20 and today 2024-05-10: 10 < 20, so CEDay
                ' becomes 10 + max(30 for April, 20) = 40 and CEMonth becomes 4. The result is 0
                ' years to be adjusted, 1 month and 20 days. Math.Max keeps CEDay - DEDay from
                ' going negative when the previous month is shorter than the birth day.
                CEDay += Math.Max(Date.DaysInMonth(Year(Now.AddMonths(-1)), Month(Now.AddMonths(-1))), DEDay)
                CEMonth -= 1
            End If
            ' Borrows a year. Born 2000-11-05 and today 2024-05-10 gives month 5 + 12 = 17 and
            ' year 2023, so the result is 23 years, 6 months and 5 days.
            If CEMonth < DEMonth Then
                CEMonth += 12
                CEYear -= 1
            End If
            Dim AgeDays As Integer = CEDay - DEDay
            Dim AgeMonths As Integer = CEMonth - DEMonth
            Dim AgeYears As Integer = CEYear - DEYear
            ' Format with "00" pads each part to at least two digits, for example 05.
            Return Name & " Su edad es: " & Format(AgeYears, "00") & " year(s), " & Format(AgeMonths, "00") & " month(s) and " & Format(AgeDays, "00") & " day(s)"
        Else
            Return "Incorrect Date."
        End If
    End Function

End Class
