Imports System.Drawing.Printing

''' <summary>
''' The print preview window: a System.Windows.Forms.PrintPreviewControl showing Document, with a
''' tool bar to print (through a PrintDialog), set up the page, zoom and move between pages.
''' Pages can only be laid out for an installed printer: without one the window says so and
''' closes, before the preview control tries (Mono's would show its error on every repaint).
''' </summary>
Public Class CoolPrintPreviewDialog
    Inherits System.Windows.Forms.Form

    Private WithEvents Preview As New PrintPreviewControl With {.Dock = DockStyle.Fill, .UseAntiAlias = True, .AutoZoom = True}
    Private ToolStrip1 As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
    Private WithEvents TsbPrint As New ToolStripButton
    Private WithEvents TsbPageSetup As New ToolStripButton
    Private WithEvents TscZoom As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .AutoSize = False, .Width = 80}
    Private WithEvents TsbFirst As New ToolStripButton With {.Text = "|<"}
    Private WithEvents TsbPrev As New ToolStripButton With {.Text = "<"}
    Private TslPage As New ToolStripLabel
    Private WithEvents TsbNext As New ToolStripButton With {.Text = ">"}
    Private WithEvents TsbLast As New ToolStripButton With {.Text = ">|"}
    Private WithEvents TsbClose As New ToolStripButton
    Private WithEvents doc As PrintDocument
    Private nPages As Integer
    Private bNoPrinter As Boolean

    Public Sub New()
        Me.Text = GetLocalString("Print preview")
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        Dim wa As Rectangle = Screen.PrimaryScreen.WorkingArea
        Me.Size = New Size(Math.Min(900, wa.Width), Math.Min(800, wa.Height))
        TsbPrint.Text = GetLocalString("Print")
        TsbPageSetup.Text = GetLocalString("Page Setup")
        TsbClose.Text = GetLocalString("Close")
        TscZoom.Items.AddRange(New Object() {GetLocalString("Whole page"), "50%", "75%", "100%", "150%", "200%"})
        TscZoom.SelectedIndex = 0
        ToolStrip1.Items.AddRange(New ToolStripItem() {TsbPrint, TsbPageSetup, New ToolStripSeparator, TscZoom, New ToolStripSeparator,
                                  TsbFirst, TsbPrev, TslPage, TsbNext, TsbLast, New ToolStripSeparator, TsbClose})
        Me.Controls.Add(Preview)
        Me.Controls.Add(ToolStrip1)
        Me.KeyPreview = True
    End Sub

    ''' <summary>The document shown; its pages are counted each time it is laid out.</summary>
    Public Property Document As PrintDocument
        Get
            Return doc
        End Get
        Set(ByVal value As PrintDocument)
            doc = value
            nPages = 0
            If Me.Visible AndAlso Not bNoPrinter Then Preview.Document = value
        End Set
    End Property

    Private Sub CoolPrintPreviewDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        bNoPrinter = Not IsNothing(doc) AndAlso Not doc.PrinterSettings.IsValid
        If Not bNoPrinter Then Preview.Document = doc
    End Sub

    Private Sub CoolPrintPreviewDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If Not bNoPrinter Then Exit Sub
        MessageBox.Show(GetLocalString("No printer is installed. Printing and print preview need a printer."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
    End Sub

    Private Sub doc_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles doc.BeginPrint
        nPages = 0
    End Sub

    Private Sub doc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles doc.PrintPage
        nPages += 1
    End Sub

    Private Sub doc_EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles doc.EndPrint
        If Me.IsHandleCreated AndAlso Not Me.IsDisposed Then Me.BeginInvoke(New MethodInvoker(AddressOf ShowPage))
    End Sub

    Private Sub ShowPage()
        If Preview.StartPage > Math.Max(nPages - 1, 0) Then Preview.StartPage = Math.Max(nPages - 1, 0)
        TslPage.Text = (Preview.StartPage + 1) & " / " & nPages
        TsbFirst.Enabled = Preview.StartPage > 0
        TsbPrev.Enabled = Preview.StartPage > 0
        TsbNext.Enabled = Preview.StartPage < nPages - 1
        TsbLast.Enabled = Preview.StartPage < nPages - 1
    End Sub

    Private Sub GoToPage(ByVal n As Integer)
        Preview.StartPage = Math.Max(0, Math.Min(n, nPages - 1))
        ShowPage()
    End Sub

    Private Sub TsbFirst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsbFirst.Click
        GoToPage(0)
    End Sub

    Private Sub TsbPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsbPrev.Click
        GoToPage(Preview.StartPage - 1)
    End Sub

    Private Sub TsbNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsbNext.Click
        GoToPage(Preview.StartPage + 1)
    End Sub

    Private Sub TsbLast_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsbLast.Click
        GoToPage(nPages - 1)
    End Sub

    Private Sub CoolPrintPreviewDialog_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.PageDown : GoToPage(Preview.StartPage + 1)
            Case Keys.PageUp : GoToPage(Preview.StartPage - 1)
            Case Keys.Home : GoToPage(0)
            Case Keys.End : GoToPage(nPages - 1)
            Case Keys.Escape : Me.Close()
            Case Else : Exit Sub
        End Select
        e.Handled = True
    End Sub

    Private Sub TscZoom_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TscZoom.SelectedIndexChanged
        If TscZoom.SelectedIndex <= 0 Then
            Preview.AutoZoom = True
        Else
            Preview.Zoom = CDbl(CStr(TscZoom.SelectedItem).TrimEnd("%"c)) / 100
        End If
    End Sub

    Private Sub TsbPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsbPrint.Click
        If IsNothing(doc) Then Exit Sub
        Using pd As New PrintDialog With {.Document = doc, .UseEXDialog = True, .AllowSomePages = True}
            If pd.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        End Using
        Try
            doc.Print()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text)
        End Try
    End Sub

    Private Sub TsbPageSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsbPageSetup.Click
        If IsNothing(doc) Then Exit Sub
        Using ps As New PageSetupDialog With {.Document = doc}
            If ps.ShowDialog(Me) = DialogResult.OK Then Preview.InvalidatePreview()
        End Using
    End Sub

    Private Sub TsbClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsbClose.Click
        Me.Close()
    End Sub

    Private Sub CoolPrintPreviewDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Unhooks the caller's document, which outlives this window.
        doc = Nothing
    End Sub
End Class
