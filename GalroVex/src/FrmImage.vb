Option Compare Text
Friend Class FrmImage
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the caption file's lines joined with CRLF, without a trailing break; Paint draws it.
    ''' </summary>
    Dim sText As String
    Dim nButtonHt As Short
    ''' <summary>
    ''' Set in Load's Finally block, so Resize rescales the picture only once Load has run, even if
    ''' Load failed.
    ''' </summary>
    Dim bLoaded As Boolean

    ''' <summary>
    ''' One player per form; it is stopped when the form closes, so no playback outlives the window.
    ''' </summary>
    Private myPlayer As New PVS.MediaPlayer.Player

    Private Sub FrmImage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        myPlayer.Stop()
    End Sub

    Private Sub FrmImage_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            Dim dummy As Double
            ' The help file path is quoted so that spaces in it survive the command line.
            dummy = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
            KeyCode = 0
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub FrmImage_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim iTop As Integer, iLeft As Integer, iHt As Integer, iWd As Integer
        Try
            Call SetLocalText(Me)
            'Find a corresponding textfile to display
            If Len(sPicture) > 0 Then
                Dim sT As String = System.IO.Path.GetFileName(sPicture)
                Dim nFile As Short
                ' Dropping the last four characters assumes a three-letter extension, e.g.
                ' "rose.jpg" looks for Media\rose.txt. A name shorter than four characters makes
                ' Mid$ throw, and the Catch block handles it.
                If IO.File.Exists(sAppPath & "\Media\" & Mid$(sT, 1, Len(sT) - 4) & ".txt") Then
                    nFile = FreeFile()
                    FileOpen(nFile, sAppPath & "\Media\" & Mid$(sT, 1, Len(sT) - 4) & ".txt", OpenMode.Input)
                    sText = ""
                    Do While (Not EOF(nFile))
                        sT = LineInput(nFile)
                        If Len(sText) > 0 Then
                            sText = sText & vbCrLf
                        End If
                        sText = sText & sT
                    Loop
                    FileClose(nFile)
                End If
            End If
            lpFileName = sAppPath & "\DRAVIRIO.INI"
            lpReturnstring = Space(128)
            nSize = 128
            ' The setting is stored as height:width with default 360:480. On a 1920x1080 desktop
            ' that centres the window at left (1920-480)/2=720, top (1080-360)/2=360.
            lpReturnstring = GetStringValue("Image", "Size", "360:480")
            If lpReturnstring.Length > 0 Then
                Dim myArray() As String = lpReturnstring.Trim.Split(New Char() {":"c})
                If myArray.GetUpperBound(0) >= 0 Then
                    iHt = CInt(myArray(0))
                End If
                ' With only one value present, the width stays 0.
                If myArray.GetUpperBound(0) >= 1 Then
                    iWd = CInt(myArray(1))
                End If
                iLeft = (DeskTopRct.Width - iWd) / 2
                iTop = (DeskTopRct.Height - iHt) / 2
                Me.SetBounds(iLeft, iTop, iWd, iHt)
            End If
            ' Files are recognised by suffix alone; other types leave the picture box empty.
            If sPicture.EndsWith("jpg") Or sPicture.EndsWith("bmp") _
                Or sPicture.EndsWith("dib") Or sPicture.EndsWith("gif") Or sPicture.EndsWith("png") Then
                ImgRemedy.Image = System.Drawing.Image.FromFile(sPicture)
                ' ResizeImage loads the file again and disposes the image set just above.
                Call ResizeImage(sPicture)
            End If
            ' A sound takes priority over a movie, and only a movie makes Panel1 visible. Tag 2
            ' tells BPlay that playback has started, so later clicks toggle pause.
            If sSound.Length > 0 Then
                PlayMedia(sSound, Panel1)
                BPlay.Tag = 2
                TbSound.Visible = True
            ElseIf sMovie.Length > 0 Then
                Panel1.Visible = True
                PlayMedia(sMovie, Panel1)
                BPlay.Tag = 2
                TbSound.Visible = True
            Else
                TbSound.Visible = False
            End If

        Catch exc As Exception
            ' Errors are only shown; Finally still marks the form as loaded.
            System.Windows.Forms.MessageBox.Show(exc.Message)
        Finally
            bLoaded = True
        End Try
    End Sub

    Private Sub FrmImage_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim rr As RectangleF
        Dim Mt As Integer
        rr.X = 0 : rr.Y = 0
        rr.Width = Me.ClientRectangle.Width
        rr.Height = Me.ClientRectangle.Height
        Mt = eventArgs.Graphics.MeasureString(sText, fFont).Height
        ' Places the caption so its bottom edge is 30 pixels above the bottom of the client area.
        rr.Y = Me.ClientSize.Height - 30 - Mt
        rr.Height = rr.Top + Mt
        ' A new font is made on each paint and disposed straight after.
        Using fCaption As New Font("Arial", 8)
            eventArgs.Graphics.DrawString(sText, fCaption, Brushes.Black, rr)
        End Using
    End Sub

    Private Sub FrmImage_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If bLoaded Then
            If sPicture.EndsWith("jpg") _
                Or sPicture.EndsWith("bmp") Or sPicture.EndsWith("dib") Or sPicture.EndsWith("gif") _
                Or sPicture.EndsWith("png") Then
                Call ResizeImage(sPicture)
            End If
        End If
        ' Repainting moves the caption to the new bottom edge.
        Me.Refresh()
    End Sub

    Private Sub FrmImage_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        ' Saved as height:width, the order Load reads back.
        WriteSettingsFile("Image", "Size", Me.Height & ":" & Me.Width)
    End Sub

    Private Sub ImgRemedy_MouseDn(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ImgRemedy.MouseDown
        Dim iHt As Integer = Me.Height - nButtonHt
        Dim iWd As Integer = Me.Width
        Dim iTop As Integer, iLeft As Integer
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Enlarging is capped so the 1.5x target never exceeds the desktop. E.g. on a 1920
            ' desktop a 1400 width gives 1920<=2100, so iWd becomes 1280 and the target width
            ' 1.5x1280 = 1920.
            If DeskTopRct.Width <= iWd * 1.5 Then
                iWd = DeskTopRct.Width / 1.5
            End If
            If DeskTopRct.Height <= iHt * 1.5 Then
                iHt = DeskTopRct.Height / 1.5
            End If
            ' SetTopLeft gets the current and scaled sizes and supplies iLeft and iTop.
            Call SetTopLeft(iLeft, iTop, iHt, iWd, iHt * 1.5, iWd * 1.5)
            Me.SetBounds(iLeft, iTop, iWd, iHt + nButtonHt)
        ElseIf eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            If DeskTopRct.Width <= iWd / 1.5 Then
                iWd = DeskTopRct.Width * 1.5
            End If
            If DeskTopRct.Height <= iHt / 1.5 Then
                iHt = DeskTopRct.Height * 1.5
            End If
            ' Shrinking stops at 135x100, keeping the window usable.
            If iWd < 135 Then
                iWd = 135
            End If
            If iHt < 100 Then
                iHt = 100
            End If
            Call SetTopLeft(iLeft, iTop, iHt, iWd, iHt / 1.5, iWd / 1.5)
            Me.SetBounds(iLeft, iTop, iWd, iHt + nButtonHt)
        End If
    End Sub

    Public Sub ResizeImage(ByVal sFile As String)
        ' The old image is disposed before reloading, because Image.FromFile keeps the file open
        ' while the image lives.
        Dim oldImage As System.Drawing.Image = ImgRemedy.Image
        ImgRemedy.Image = Nothing
        If oldImage IsNot Nothing Then oldImage.Dispose()
        If IO.File.Exists(sFile) Then
            ImgRemedy.Image = System.Drawing.Image.FromFile(sFile)
            ' The scale is the smaller of the width and height ratios, and the height excludes the
            ' sound trackbar. E.g. an 800x600 image in a 480x360 client with a 40-high trackbar
            ' gives 0.6 and 320/600=0.533, so the box becomes 426x320.
            Dim fRatio1 As Single = ClientSize.Width / ImgRemedy.Image.Width
            Dim fRatio2 As Single = (ClientSize.Height - TbSound.Height) / ImgRemedy.Image.Height
            If fRatio1 < fRatio2 Then
                ImgRemedy.Size =
                    New Size(ImgRemedy.Image.Width * fRatio1, ImgRemedy.Image.Height * fRatio1)
            ElseIf fRatio2 < fRatio1 Then
                ImgRemedy.Size =
                    New Size(ImgRemedy.Image.Width * fRatio2, ImgRemedy.Image.Height * fRatio2)
            Else
                ImgRemedy.Size = New Size(ImgRemedy.Image.Width, ImgRemedy.Image.Height)
            End If
        Else
            ImgRemedy.Image = Nothing
            ImgRemedy.Size = New System.Drawing.Size(0, 0)
        End If
        If ImgRemedy.Width < ClientSize.Width Then
            ' Centres the picture horizontally when it is narrower than the client area, otherwise
            ' pins it to the left.
            ImgRemedy.Left = (ClientSize.Width - ImgRemedy.Width) / 2
        Else
            ImgRemedy.Left = 0
        End If
        If ImgRemedy.Height < ClientSize.Height - 30 Then
            ' Vertical centring uses the area above the sound trackbar.
            ImgRemedy.Top = (ClientSize.Height - ImgRemedy.Height - TbSound.Height) / 2
        Else
            ImgRemedy.Top = 0
        End If
    End Sub

    Private Sub BPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPlay.Click
        Dim myButton As Button = sender
        ' Tag is Nothing, which compares equal to 0, until playback starts, so a click then starts it;
        ' after that Tag stays 2 and each click toggles pause.
        If myButton.Tag = 0 Then
            If sSound.Length > 0 Then
                PlayMedia(sSound, Panel1)
            ElseIf sMovie.Length > 0 Then
                PlayMedia(sMovie, Panel1)
            End If
            myButton.Tag = 2
            myButton.Image = ImageList1.Images(0)
        ElseIf myButton.Tag = 2 Then
            PauseMedia()
            ' Image 1 is shown while paused, image 0 while playing.
            If myPlayer.Paused = True Then
                myButton.Image = ImageList1.Images(1)
            Else
                myButton.Image = ImageList1.Images(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The parameter hides the form's own Panel1. The display window, position slider and volume
    ''' slider are bound before Play, so the trackbars follow this file.
    ''' </summary>
    Sub PlayMedia(ByVal sFile As String, ByVal Panel1 As Panel)
        myPlayer.Display.Window = Panel1
        myPlayer.Sliders.Position.TrackBar = TbScroll
        myPlayer.Sliders.AudioVolume = TbVol
        myPlayer.Play(sFile)
        ' A nonzero LastError is reported with the player's own message text.
        If myPlayer.LastError Then
            System.Windows.Forms.MessageBox.Show(myPlayer.LastErrorString)
        Else

        End If
    End Sub

    Sub PauseMedia()
        ' Each call flips the pause state, which BPlay_Click reads back to choose its icon.
        myPlayer.Paused = Not myPlayer.Paused
    End Sub

    Sub StopMedia()
        myPlayer.Stop()
    End Sub

    Private Sub PicCol_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicVol.Click
        ' A click on PicVol simply hides it.
        PicVol.Visible = False
    End Sub

End Class
