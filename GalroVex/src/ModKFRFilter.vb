''' <summary>
''' Builds a shared, comma-terminated filter string from entries of the form category:key:text, and
''' these calls only ever append to sKFRFilter.
''' </summary>
Module ModKFRFilter
    Friend sKFRFilter As String = ""
    Public Sub AddtoFilter(ByVal lv As ListView)
        ' Only checked items are added, and each item's key comes from its third column.
        For Each j As ListViewItem In lv.Items
            If j.Checked Then
                sKFRFilter = sKFRFilter & "Sub Class 2:SC2Key" & j.SubItems(2).Text & ":" & j.Text & ","
            End If
        Next
    End Sub
    Public Sub AddtoFilter(ByVal tv As TreeView)
        ' Only checked top-level nodes are read, and each node's key comes from its Tag.
        For Each j As TreeNode In tv.Nodes
            If j.Checked Then
                sKFRFilter = sKFRFilter & "Sub Class 1:SC1Key" & j.Tag & ":" & j.Text & ","
            End If
        Next
    End Sub
    Public Sub AddtoFilter(ByVal s As String, scat As String, ByVal sRefNo As String)
        sKFRFilter = sKFRFilter & scat & ":" & sRefNo & ":" & s & ","
    End Sub
End Module
