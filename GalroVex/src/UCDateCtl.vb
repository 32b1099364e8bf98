''' <summary>
''' The date field of the patient and consultation forms. dReturn is the chosen date; ValueChanged
''' is raised when the user changes it.
''' </summary>
Public Class UCDateCtl
    Inherits System.Windows.Forms.UserControl

    Public Event ValueChanged()
    Private WithEvents DtpDate As New DateTimePicker With {.Dock = DockStyle.Fill, .Format = DateTimePickerFormat.Long}

    Public Sub New()
        Me.Controls.Add(DtpDate)
    End Sub

    Public ReadOnly Property dReturn As Date
        Get
            Return DtpDate.Value.Date
        End Get
    End Property

    Public Sub Setcolour(ByVal c As Color)
        Me.BackColor = c
        DtpDate.CalendarMonthBackground = c
    End Sub

    ''' <summary>Shows d; nYearsAhead and nYearsBack, when given, bound the dates around today.</summary>
    Public Sub SetDate(ByVal d As Date, Optional ByVal nYearsAhead As Integer = -1, Optional ByVal nYearsBack As Integer = -1)
        If nYearsBack >= 0 Then DtpDate.MinDate = Today.AddYears(-nYearsBack)
        If nYearsAhead >= 0 Then DtpDate.MaxDate = Today.AddYears(nYearsAhead).AddDays(1)
        If d < DtpDate.MinDate Then d = DtpDate.MinDate
        If d > DtpDate.MaxDate Then d = DtpDate.MaxDate
        DtpDate.Value = d
    End Sub

    Private Sub DtpDate_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DtpDate.ValueChanged
        RaiseEvent ValueChanged()
    End Sub
End Class
