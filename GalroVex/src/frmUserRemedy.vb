' Adds or edits a user-defined remedy, which carries an abbreviation, a long name and a common
' name, after checking each of them against the Remedies table. The save button reads that table
' into a DataView and re-sorts it before each Find so that every text box is tested on its own
' column, and any hit shows the existing record. Otherwise the shared aURem array either gains a
' new entry numbered from 9000 or has the entry matching nRemNo updated, and WriteUserRemedies
' saves it. The in-memory Remedy and RefSort collections are then rebuilt from the view before the
' form closes.
Imports System.Data.OleDb

Public Class FrmUserRemedy
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller: True adds a new remedy, False edits the remedy numbered nRemNo.
    ''' </summary>
    Friend bAdd As Boolean
    Friend nRemNo As Integer

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim DvRem As DataView
        Dim DtRemeds As DataTable
        Dim aIdx As Integer
        Dim ni As Integer
        'Resolve Remedy Info Accordingly

        OledbCommand1 = New OleDbCommand("SELECT * From Remedies;", OledbConnection1)
        DtRemeds = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(DtRemeds)

        DvRem = New DataView(DtRemeds)
        DvRem.Sort = "Abbreviation"

        'check all columns to make sure we don't duplicate
        aIdx = DvRem.Find(TextBox1.Text)
        ' A later column is checked only while no earlier one has matched, so aIdx ends up holding
        ' the first hit in the order abbreviation, long name, common name.
        If aIdx = -1 Then
            DvRem.Sort = "Long_Name"
            aIdx = DvRem.Find(TextBox2.Text)
            If aIdx = -1 Then
                DvRem.Sort = "Common Name"
                aIdx = DvRem.Find(TextBox3.Text)
            End If
        End If

        If aIdx > -1 Then
            MsgBox(ModLocal.GetLocalString( _
                    "Remedy already exists." _
                    & DvRem.Item(aIdx).Item("Abbreviation") & "; " _
                    & DvRem.Item(aIdx).Item("Long_name") & ", " _
                    & DvRem.Item(aIdx).Item("Common Name")))


        ElseIf bAdd Then
            ' Whether the array is Nothing or zero-length, it starts with a single slot and ni
            ' stays 0, which gives the number 9000.
            If IsNothing(aURem) Then
                ReDim aURem(0)
            ElseIf aURem.GetLength(0) = 0 Then
                ReDim aURem(0)
            Else
                ' Sorting by number leaves the highest remedy number last. For example, with 9002
                ' last, ni = 3 and the new remedy gets 9003.
                Array.Sort(aURem, New UserRemedySorternum)
                'User Remedy numbers 9000 +

                ni = aURem(aURem.GetUpperBound(0)).nRemNo - 9000 + 1
                ReDim Preserve aURem(aURem.GetUpperBound(0) + 1)
            End If

            aURem(aURem.GetUpperBound(0)).sAbb = TextBox1.Text
            aURem(aURem.GetUpperBound(0)).sLongName = TextBox2.Text
            aURem(aURem.GetUpperBound(0)).sName = TextBox3.Text
            aURem(aURem.GetUpperBound(0)).nRemNo = 9000 + ni

            WriteUserRemedies()

        Else
            Array.Sort(aURem, New UserRemedySorternum)
            ' BinarySearch relies on the numeric sort just done, and a negative result means
            ' nRemNo is not in the array.
            aIdx = Array.BinarySearch(aURem, nRemNo, New UserRemedyFindernum)
            If aIdx > -1 Then
                aURem(aIdx).sAbb = TextBox1.Text
                aURem(aIdx).sLongName = TextBox2.Text
                aURem(aIdx).sName = TextBox3.Text
                aURem(aIdx).nRemNo = nRemNo
                WriteUserRemedies()
            Else
                MessageBox.Show( _
                    GetLocalString("Unable to find remedy") & ": " & TextBox1.Text)
            End If

        End If

        ' Both collections are cleared and refilled from DvRem on every path, including the
        ' duplicate and not-found cases. DvRem holds the table as it was read before any write.
        Remedy.Clear()
        RefSort.Clear()

        Call LoadAllRemedies(DvRem)

        DvRem.Dispose()
        Me.Close()

    End Sub


    Private Sub FrmUserRemedy_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles MyBase.Paint
        Dim sTmp As String

        ' Each label is drawn one font height plus 2 pixels above its text box, using one brush
        ' that is shared by all three labels and disposed afterwards.
        sTmp = GetLocalString("Abbreviation")
        Dim SolidBrush As SolidBrush = New SolidBrush(Color.Black)
        e.Graphics.DrawString(sTmp, Me.Font, _
                            SolidBrush, 0, TextBox1.Top - Me.FontHeight - 2)
        sTmp = GetLocalString("Long Name")
        e.Graphics.DrawString(sTmp, Me.Font, _
                            SolidBrush, 0, TextBox2.Top - Me.FontHeight - 2)
        sTmp = GetLocalString("Common Name")
        e.Graphics.DrawString(sTmp, Me.Font, _
                            SolidBrush, 0, TextBox3.Top - Me.FontHeight - 2)

        SolidBrush.Dispose()
    End Sub

    Private Sub FrmUserRemedy_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call SetLocalText(Me)
    End Sub
End Class
