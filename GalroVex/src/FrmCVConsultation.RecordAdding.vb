' Runs one non-query SQL statement on the form's shared OLE DB connection, and empties the
' rich-text print copy once printing ends.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Public Class FrmCVConsultation
    Inherits System.Windows.Forms.Form
#Region "Global members"
#End Region
#Region "Functions"
    ''' <summary>
    ''' Returns the affected-row count from ExecuteNonQuery; on any exception the message is shown
    ''' under msgTitle and the function returns 0, its unassigned default.
    ''' </summary>
    Private Function AddRecordtoDB(ByVal sql As String, ByVal msgTitle As String) As Integer
        Try

            If oleConn.State = ConnectionState.Closed Then oleConn.Open()
            Dim cmd As OleDbCommand = New OleDbCommand(sql, oleConn)

            AddRecordtoDB = cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message,, msgTitle)
        Finally
            ' Closes the connection even if it was already open on entry, so callers must not
            ' expect it to stay open.
            oleConn.Close()
        End Try

    End Function
#End Region
#Region "Control events"
    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        rtbcopy.FormatRangeDone()
        rtbcopy.Clear()
    End Sub
#End Region

End Class
