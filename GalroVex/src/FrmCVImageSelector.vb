' Lets the user pick one image file from the Cases subfolder of the application folder, with a
' preview of each selection. Load fills the list with the names of the supported image files and
' resets the two public fields. Choosing an item stores its name and shows the preview. OK sets
' IsAdded only when a name is held. Cancel, OK and the close box all hide the form rather than
' dispose it, so the caller reads ImageFileName and IsAdded afterwards.
Option Strict Off
Option Explicit On
Partial Public Class FrmCVImageSelector
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds only the file name without its folder, because the list stores the result of
    ''' GetFileName.
    ''' </summary>
    Public ImageFileName As String
    ''' <summary>
    ''' True only after OK is pressed while a file name is held.
    ''' </summary>
    Public IsAdded As Boolean
#Region "Forms events"
    Private Sub BtnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnCancel.Click
        Me.Hide()
    End Sub

    Private Sub BtnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnOK.Click
        If Len(ImageFileName) > 0 Then
            IsAdded = True
            Me.Hide()
        Else
            MsgBox(GetLocalString("Please select a file."))
            Exit Sub
        End If

    End Sub

    Private Sub File1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FileListBox1.SelectedIndexChanged
        ' With Option Strict Off, the selected item is converted to a String without a cast.
        ImageFileName = FileListBox1.SelectedItem
        DisplayImage(Image1, FileListBox1.SelectedItem, Panel1)
    End Sub

    Private Sub FrmImageSelector_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ImageFileName = ""
        IsAdded = False

        FileListBox1.Items.Clear()
        Dim ListofFiles As String()
        Dim i, n As Integer

        ' When no files match, GetFiles returns an empty array, so GetUpperBound gives -1 and the
        ' loop below runs zero times. The list is grouped by extension in this order, not sorted
        ' as a whole.
        ListofFiles = System.IO.Directory.GetFiles(ApplicationFolder & "Cases", "*.dib")
        n = ListofFiles.GetUpperBound(0)
        For i = 0 To n
            FileListBox1.Items.Add(System.IO.Path.GetFileName(ListofFiles(i)))
        Next
        ListofFiles = System.IO.Directory.GetFiles(ApplicationFolder & "Cases", "*.bmp")
        n = ListofFiles.GetUpperBound(0)
        For i = 0 To n
            FileListBox1.Items.Add(System.IO.Path.GetFileName(ListofFiles(i)))
        Next
        ListofFiles = System.IO.Directory.GetFiles(ApplicationFolder & "Cases", "*.jpg")
        n = ListofFiles.GetUpperBound(0)
        For i = 0 To n
            FileListBox1.Items.Add(System.IO.Path.GetFileName(ListofFiles(i)))
        Next
        ListofFiles = System.IO.Directory.GetFiles(ApplicationFolder & "Cases", "*.png")
        n = ListofFiles.GetUpperBound(0)
        For i = 0 To n
            FileListBox1.Items.Add(System.IO.Path.GetFileName(ListofFiles(i)))
        Next
        ListofFiles = System.IO.Directory.GetFiles(ApplicationFolder & "Cases", "*.gif")
        n = ListofFiles.GetUpperBound(0)
        For i = 0 To n
            FileListBox1.Items.Add(System.IO.Path.GetFileName(ListofFiles(i)))
        Next
        ListofFiles = System.IO.Directory.GetFiles(ApplicationFolder & "Cases", "*.tif")
        n = ListofFiles.GetUpperBound(0)
        For i = 0 To n
            FileListBox1.Items.Add(System.IO.Path.GetFileName(ListofFiles(i)))
        Next

        ' Setting SelectedIndex to 0 raises SelectedIndexChanged, which fills ImageFileName and
        ' shows the preview, so OK works without a click.
        If FileListBox1.Items.Count > 0 Then
            FileListBox1.SelectedIndex = 0
        Else
            MsgBox(GetLocalString("No image found in") & " " & UCase(ApplicationFolder & "Cases"))
        End If

    End Sub

    Private Sub FrmImageSelector_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling the close keeps the form and its fields alive for the caller to read.
        e.Cancel = True
        Me.Hide()
    End Sub
#End Region
End Class
