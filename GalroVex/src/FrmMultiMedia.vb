' Shows the media files attached to the record numbered nIndex as 64-pixel thumbnails in a list,
' and lets the user mark one of them for deletion. The Load handler localizes the form and fills
' the list. The delete button doesn't remove the file; it hands the file's path and a flag to
' fDRAVIRIO and then closes the form. Text comparison makes the extension tests below
' case-insensitive.
Option Compare Text

Public Class FrmMultiMedia
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Number of the record whose files are listed. It must be set before the form loads, and a
    ''' negative value leaves the list empty.
    ''' </summary>
    Friend nIndex As Integer

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        If ListView1.SelectedIndices.Count > 0 Then
            Dim i As Integer
            For i = 0 To ListView1.SelectedItems.Count - 1
                ' Asks about each selected item in turn. The first Yes ends the handler, so at
                ' most one file is marked per click.
                If MsgBox(GetLocalString("Delete") & " " & sAppPath & "Media\" & ListView1.SelectedItems(i).Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' The name is read before the list is cleared, because clearing also empties
                    ' SelectedItems.
                    Dim sFileName As String = ListView1.SelectedItems(i).Text
                    ListView1.Items.Clear()
                    ' Clears and hides fDRAVIRIO's picture, then passes fDRAVIRIO the flag and the
                    ' full path of the chosen file.
                    fDRAVIRIO.PicImage.Image = Nothing
                    fDRAVIRIO.PicImage.Visible = False
                    fDRAVIRIO.PicImage.Refresh()
                    fDRAVIRIO.bDeleteImage = True
                    fDRAVIRIO.sDeleteImagePath = sAppPath & "Media\" & sFileName
                    fDRAVIRIO.Refresh()
                    Me.Close()
                    Exit Sub
                End If
            Next
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub FrmMultiMedia_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetLocalText(Me)
        LoadListview()
    End Sub

    Sub LoadListview()

        Dim arrFiles() As String
        Dim i As Integer
        Dim sExt As String
        Dim nInd As Integer
        Dim lvItem As ListViewItem

        ListView1.Items.Clear()

        If Me.nIndex < 0 Then Exit Sub
        ' The number is padded to seven digits, so nIndex 42 gives the pattern s0000042.user*.*.
        arrFiles = System.IO.Directory.GetFiles(sAppPath & "Media\", "s" & Format(Me.nIndex, "0000000") & ".user*.*")

        Dim imgList As New ImageList()
        imgList.ImageSize = New System.Drawing.Size(64, 64)
        ListView1.LargeImageList = imgList

        For i = 0 To arrFiles.GetUpperBound(0)
            If System.IO.File.Exists(arrFiles(i)) Then
                sExt = System.IO.Path.GetExtension((arrFiles(i)))
                ' Audio and video files get no thumbnail. Image index -1 shows the item without a
                ' picture.
                If sExt = ".mp3" Or sExt = ".mp4" Or sExt = ".wav" Or sExt = ".mpg" Then
                    nInd = -1
                Else
                    Try
                        ' Copy names use the loop position, with prefix bmps here and bmpp below,
                        ' so the copies of the two groups never share a name. A failed copy is
                        ' ignored.
                        If System.IO.File.Exists(sAppPath & "Media\" & "bmps" & i.ToString & ".tmp") Then System.IO.File.Delete(sAppPath & "Media\" & "bmps" & i.ToString & ".tmp")
                        System.IO.File.Copy(arrFiles(i), sAppPath & "Media\" & "bmps" & i.ToString & ".tmp")

                    Catch ex As Exception
                    End Try
                    ' Image.FromFile keeps its source file locked while the image lives, so
                    ' thumbnails load from a temporary copy and the listed file stays free to
                    ' delete.
                    ' The path in the system's own form: MONO_IOMAP doesn't map Image.FromFile's.
                    imgList.Images.Add(Image.FromFile((sAppPath & "Media\" & "bmps" & i.ToString & ".tmp").Replace("\"c, System.IO.Path.DirectorySeparatorChar)))
                    nInd = imgList.Images.Count - 1
                End If
            Else
                nInd = -1
            End If
            ' Dir of an existing path returns just its file name, which Button1_Click later
            ' appends to the Media folder path.
            lvItem = New ListViewItem(Dir(arrFiles(i)), nInd)
            ' The Tag keeps the thumbnail index. Only the s-prefixed files get one.
            lvItem.Tag = nInd
            ListView1.Items.Add(lvItem)
        Next

        ' A second pass lists the p-prefixed files the same way, but it treats every one as an
        ' image.
        arrFiles = System.IO.Directory.GetFiles(sAppPath & "Media\", "p" & Format(Me.nIndex, "0000000") & ".user*.*")
        For i = 0 To arrFiles.GetUpperBound(0)
            If System.IO.File.Exists(arrFiles(i)) Then
                Try
                    If System.IO.File.Exists(sAppPath & "Media\" & "bmpp" & i.ToString & ".tmp") Then System.IO.File.Delete(sAppPath & "Media\" & "bmpp" & i.ToString & ".tmp")
                    System.IO.File.Copy(arrFiles(i), sAppPath & "Media\" & "bmpp" & i.ToString & ".tmp")

                Catch ex As Exception

                End Try
                imgList.Images.Add(Image.FromFile((sAppPath & "Media\" & "bmpp" & i.ToString & ".tmp").Replace("\"c, System.IO.Path.DirectorySeparatorChar)))
                nInd = imgList.Images.Count - 1
            Else
                nInd = -1
            End If
            lvItem = New ListViewItem(Dir(arrFiles(i)), nInd)
            ListView1.Items.Add(lvItem)
        Next

    End Sub

    Private Sub FrmMultiMedia_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Runs on every close, including the one started by Button1_Click.
        CleanUpTmpFiles()
    End Sub
End Class
