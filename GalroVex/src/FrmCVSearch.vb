''' <summary>
''' Finds a patient for the case manager. dv holds the patients (last name, first name, unique id
''' and ssid); typing filters them by name or ssid, from the start of the text when bStart is set
''' or anywhere in it otherwise. Choosing a patient selects the row with that unique id in
''' fM.LvPatient, which loads the patient there.
''' </summary>
Public Class FrmCVSearch
    Inherits System.Windows.Forms.Form

    Friend bStart As Boolean
    Friend dv As DataView
    Friend fM As FrmCVMain
    Private WithEvents TextBox1 As New TextBox With {.Location = New Point(12, 12), .Width = 376, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
    Private WithEvents ListView1 As New ListView With {.Location = New Point(12, 40), .Size = New Size(376, 236), .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False, .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
    Private WithEvents Button1 As New Button With {.Location = New Point(232, 286), .Size = New Size(75, 23), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Private Button2 As New Button With {.Location = New Point(313, 286), .Size = New Size(75, 23), .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}

    Public Sub New()
        Me.Text = GetLocalString("Find patient")
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(400, 320)
        Button1.Text = GetLocalString("OK")
        Button2.Text = GetLocalString("Cancel")
        ListView1.Columns.Add(GetLocalString("Last Name"), 150)
        ListView1.Columns.Add(GetLocalString("First Name"), 120)
        ListView1.Columns.Add("ssid", 80)
        Me.Controls.AddRange(New Control() {TextBox1, ListView1, Button1, Button2})
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
    End Sub

    Private Sub FrmCVSearch_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        FillList()
    End Sub

    Private Function Cell(ByVal r As DataRowView, ByVal n As Integer) As String
        If n >= r.Row.Table.Columns.Count OrElse IsDBNull(r(n)) Then Return ""
        Return CStr(r(n))
    End Function

    Private Function Fits(ByVal s As String, ByVal sFind As String) As Boolean
        If bStart Then Return s.StartsWith(sFind, StringComparison.CurrentCultureIgnoreCase)
        Return s.IndexOf(sFind, StringComparison.CurrentCultureIgnoreCase) > -1
    End Function

    Private Sub FillList()
        Dim sFind As String = TextBox1.Text.Trim
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        If Not IsNothing(dv) Then
            For Each r As DataRowView In dv
                If sFind.Length = 0 OrElse Fits(Cell(r, 0), sFind) OrElse Fits(Cell(r, 1), sFind) OrElse Fits(Cell(r, 3), sFind) _
                   OrElse Fits((Cell(r, 1) & " " & Cell(r, 0)).Trim, sFind) Then
                    ListView1.Items.Add(New ListViewItem(New String() {Cell(r, 0), Cell(r, 1), Cell(r, 3)}) With {.Tag = Cell(r, 2)})
                End If
            Next
        End If
        If ListView1.Items.Count > 0 Then ListView1.Items(0).Selected = True
        ListView1.EndUpdate()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.TextChanged
        FillList()
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox1.KeyDown
        ' The arrow keys move through the list while the focus stays in the text box.
        If ListView1.Items.Count = 0 OrElse Not (e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Up) Then Exit Sub
        Dim i As Integer = If(ListView1.SelectedIndices.Count > 0, ListView1.SelectedIndices(0), -1)
        i = Math.Max(0, Math.Min(ListView1.Items.Count - 1, i + If(e.KeyCode = Keys.Down, 1, -1)))
        ListView1.Items(i).Selected = True
        ListView1.Items(i).EnsureVisible()
        e.Handled = True
    End Sub

    Private Sub Choose(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click, ListView1.DoubleClick
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim sID As String = CStr(ListView1.SelectedItems(0).Tag)
        If Not IsNothing(fM) Then
            For Each itm As ListViewItem In fM.LvPatient.Items
                If itm.SubItems.Count > 2 AndAlso itm.SubItems(2).Text = sID Then
                    itm.Selected = True
                    itm.Focused = True
                    itm.EnsureVisible()
                    fM.LvPatient.Select()
                    Exit For
                End If
            Next
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
