Imports System.Drawing.Printing

''' <summary>
''' The rich text box of the notes, keynotes, materia medica and case-notes panes. It adds page
''' printing: FormatRange lays the text from charFrom up to charTo into the page's margins and
''' returns the index of the first character that did not fit.
''' </summary>
Public Class RichTextBoxEx
    Inherits RichTextBox

    Public Function FormatRange(ByVal measureOnly As Boolean, ByVal e As PrintPageEventArgs, ByVal charFrom As Integer, ByVal charTo As Integer, ByVal n As Integer) As Integer
        If charTo > TextLength Then charTo = TextLength
        If charFrom >= charTo Then Return charTo
        Dim s As String = Text.Substring(charFrom, charTo - charFrom)
        Dim fmt As New StringFormat(StringFormatFlags.LineLimit)
        Dim nChars, nLines As Integer
        e.Graphics.MeasureString(s, Font, New SizeF(e.MarginBounds.Width, e.MarginBounds.Height), fmt, nChars, nLines)
        If Not measureOnly Then
            Using br As New SolidBrush(ForeColor)
                e.Graphics.DrawString(s.Substring(0, nChars), Font, br, e.MarginBounds, fmt)
            End Using
        End If
        Return charFrom + Math.Max(nChars, 1)
    End Function

    ''' <summary>Has the document print the whole text, page by page, from its start at each print.</summary>
    Public Sub PrintPages(ByVal doc As PrintDocument)
        Dim nPrintFrom As Integer
        AddHandler doc.BeginPrint, Sub(s, e) nPrintFrom = 0
        AddHandler doc.PrintPage, Sub(s, e)
                                      nPrintFrom = FormatRange(False, e, nPrintFrom, TextLength, 0)
                                      e.HasMorePages = nPrintFrom < TextLength
                                  End Sub
    End Sub

    Public Sub FormatRangeDone()
    End Sub
End Class
