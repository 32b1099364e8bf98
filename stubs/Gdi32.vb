' Stand-in for gdi32's BitBlt, which FrmCVPreview declared (FrmCVPreview.vb) to copy its preview
' control's pixels into a bitmap. On Windows the call goes on to gdi32. Under Mono there is no
' gdi32, and a device context from Graphics.GetHdc is libgdiplus's own graphics object:
' - Graphics.FromHdc maps it back. For a bitmap's Graphics this gives a Graphics that draws on the
'   bitmap, so a bitmap destination is drawn on that way.
' - For a window's Graphics (Control.CreateGraphics) FromHdc gives a Graphics with no size, and
'   GDI+ has no call that reads pixels from a Graphics. The window is found instead: the
'   libgdiplus graphics object holds the X window it draws on, which is the Handle of one of the
'   open forms' controls. Its pixels are read from the screen (Graphics.CopyFromScreen), as BitBlt
'   reads the visible pixels of a window, and a window destination is drawn on through its own
'   CreateGraphics.
' Only SRCCOPY is done. A source that is no open window, another raster operation or an empty
' rectangle copies nothing and returns 0, as a failed BitBlt does.
Imports System.Runtime.InteropServices

Friend Module Gdi32

    Private Const SRCCOPY As Integer = &HCC0020

    Private Declare Function WindowsBitBlt Lib "gdi32" Alias "BitBlt" (ByVal hDestDC As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer

    ''' <summary>
    ''' Copies the nWidth by nHeight pixels at (xSrc, ySrc) of the source device context to (X, Y)
    ''' of the destination; the part of the rectangle outside the source window is not copied.
    ''' Returns 1 when done, 0 when nothing could be copied.
    ''' </summary>
    Public Function BitBlt(ByVal hDestDC As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then Return WindowsBitBlt(hDestDC, X, Y, nWidth, nHeight, hSrcDC, xSrc, ySrc, dwRop)
        If dwRop <> SRCCOPY OrElse hDestDC = IntPtr.Zero OrElse hSrcDC = IntPtr.Zero OrElse nWidth <= 0 OrElse nHeight <= 0 Then Return 0
        Dim source As Control = WindowOf(hSrcDC)
        If source Is Nothing Then Return 0
        ' The rectangle is cut to the source window and to the screen; the destination point moves
        ' with the cut.
        Dim onScreen As Rectangle = Rectangle.Intersect(source.RectangleToScreen(Rectangle.Intersect(New Rectangle(xSrc, ySrc, nWidth, nHeight), source.ClientRectangle)), SystemInformation.VirtualScreen)
        If onScreen.Width <= 0 OrElse onScreen.Height <= 0 Then Return 0
        Dim cut As Point = source.PointToClient(onScreen.Location)
        Dim target As Point = New Point(X + cut.X - xSrc, Y + cut.Y - ySrc)
        Dim window As Control = WindowOf(hDestDC)
        Using g As Graphics = If(window Is Nothing, Graphics.FromHdc(hDestDC), window.CreateGraphics())
            g.CopyFromScreen(onScreen.Location, target, onScreen.Size)
        End Using
        Return 1
    End Function

    ''' <summary>
    ''' The open control whose X window a libgdiplus graphics object draws on, or Nothing (a bitmap's
    ''' graphics object has no window). libgdiplus 6 keeps the window among the object's first
    ''' sixteen words.
    ''' </summary>
    Private Function WindowOf(ByVal hdc As IntPtr) As Control
        Dim words As New HashSet(Of Long)
        For i As Integer = 0 To 15
            words.Add(Marshal.ReadIntPtr(hdc, i * IntPtr.Size).ToInt64())
        Next
        For Each f As Form In Application.OpenForms
            For Each c As Control In {CType(f, Control)}.Concat(Descendants(f))
                If c.IsHandleCreated AndAlso words.Contains(c.Handle.ToInt64()) Then Return c
            Next
        Next
        Return Nothing
    End Function

    Private Function Descendants(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(Descendants(k)))
    End Function
End Module
