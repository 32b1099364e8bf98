' Reads the saved notes for one chapter from a binary file into the shared list aRNList, replacing
' what it held, then sorts them with ClsCompare.RepNotesSort.
Imports System
Imports System.IO
Module modRepNotes

    Friend Sub LoadRepNotes(nChap As Integer)
        aRNList.Clear()
        If Not Directory.Exists(sAppPath & "\Data\Notes\") Then Directory.CreateDirectory(sAppPath & "\Data\Notes\")
        ' Chapter 42 maps to SYN00042.brn; if that file is missing, the list stays empty.
        If File.Exists(sAppPath & "\Data\Notes\SYN" & Format(nChap, "00000") & ".brn") Then
            Dim fsV = New FileStream(sAppPath & "Data\Notes\SYN" & Format(nChap, "00000") & ".brn", FileMode.OpenOrCreate)
            Dim frV = New BinaryReader(fsV, fEncU)
            ' Each record is an Int64 number followed by a length-prefixed string, read until the
            ' stream ends.
            While frV.BaseStream.Position < frV.BaseStream.Length
                Dim aRN As New RepNotes
                aRN.nRubNumber = frV.ReadInt64
                aRN.sNotes = frV.ReadString

                aRNList.Add(aRN)
            End While
            frV.Close()
            fsV.Close()
            aRNList.Sort(New ClsCompare.RepNotesSort)
        End If
    End Sub

End Module
