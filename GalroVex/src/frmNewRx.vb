' Offers near-match remedy abbreviations for the text in sRem and passes the choice back to the
' owning consultation form. On load, rows whose abbreviation starts with sRem's first letter are
' fetched, and those that contain every other letter of sRem are listed. Button1 writes the
' selected abbreviation, or sRem if nothing is selected, to fOwner.sNewrem; Button2 and Button3
' only close the form. RxSorter orders Drug objects by the remedy name found for each code.
Option Compare Text

Class RxSorter
    Implements IComparer

    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements IComparer.Compare
        Dim iComp1 As New ClsCompare.RLFinder
        ' Codes are reduced Mod 10000 before lookup, so 120345 becomes 345. Remedy must be ordered
        ' as RLFinder expects; a code that is not found sorts as an empty name.
        Dim n1 As Integer = Remedy.BinarySearch(CType(x, Drug).iCodeRem Mod 10000, iComp1)
        Dim n2 As Integer = Remedy.BinarySearch(CType(y, Drug).iCodeRem Mod 10000, iComp1)
        ' When neither code is found, both sides become the empty string and compare as equal.
        Return If(n1 > -1, CType(Remedy.Item(n1), RemedyList).sRem, "").CompareTo(If(n2 > -1, CType(Remedy.Item(n2), RemedyList).sRem, ""))
    End Function
End Class
Public Class FrmNewRx
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Friend sRem As String
    Friend fOwner As FrmCVConsultation
    ''' <summary>
    ''' Holds sRem's letters in lower case. Item 0 filters the query and the rest drive the match
    ''' count, so sRem must be non-empty before Load runs.
    ''' </summary>
    Private rxChar As New ArrayList

    Private Sub FrmNewRx_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modMain.SetLocalText(Me)
        Button2.Text = GetLocalString("Use") & " " & sRem
        'Fill a dataview from Remedies
        rxChar.AddRange(sRem.ToLower.ToCharArray)
        OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Remedies WHERE Left$(Abbreviation, 1)=?" & _
                            " ORDER BY Abbreviation;", OledbConnection1)
        OledbCommand1.Parameters.AddWithValue("?", CStr(rxChar.Item(0)))
        Dim dt As New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        dv = New DataView(dt)
        Dim iMatches As Integer
        Dim k, m As Integer
        ' Each row starts at one match because the query's filter has already matched the first
        ' letter. For sRem "Nux", the row "Nux-v" also finds u and x, reaches 3 and is listed.
        ' Letter order and repeats are not checked, so "Alla" needs only a single l.
        For m = 0 To dv.Count - 1
            iMatches = 1
            'Compare the rems for matching letters
            For k = 1 To rxChar.Count - 1
                If CType(dv(m).Item("Abbreviation"), String).ToLower().IndexOf(rxChar(k)) > -1 Then
                    iMatches += 1
                End If
            Next k
            If iMatches = rxChar.Count Then
                'Add it to list
                ListBox1.Items.Add(dv(m).Item("Abbreviation"))
            End If
        Next m
    End Sub

    Private Sub FrmNewRx_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Using br As New SolidBrush(Me.ForeColor)
            ' The text is drawn 50 pixels left of the list box, level with its top edge, on every
            ' repaint.
            e.Graphics.DrawString(sRem, Me.Font, br, ListBox1.Left - 50, ListBox1.Top)
        End Using

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' If nothing is selected, the original sRem is handed back unchanged.
        If ListBox1.SelectedIndex > -1 Then fOwner.sNewrem = ListBox1.SelectedItem Else fOwner.sNewrem = sRem
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Button1.Enabled = True
        Button1.Text = GetLocalString("Use") & " " & ListBox1.SelectedItem
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub
End Class
