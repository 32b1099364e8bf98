' Stand-in for OxyPlot.WindowsForms (PlotView and PngExporter), which NuGet does not serve. The
' chart model is the real OxyPlot.Core one and OxyPlot.SkiaSharp renders it: the view paints the
' chart as OxyPlot.SkiaSharp's PNG exporter draws it at the control's size (which lays the model
' out, so the model's axes, series and Width/Height are set), and PngExporter hands on to that
' exporter. The native SkiaSharp and HarfBuzzSharp libraries lie beside the program (x64/, arm64/).
Imports System.IO
Imports OxyPlot

Namespace Global.OxyPlot.WindowsForms

    Public Class PlotView
        Inherits Control

        Private plotModel As PlotModel
        Private image As Bitmap
        Public Property PanCursor As Cursor
        Public Property ZoomHorizontalCursor As Cursor
        Public Property ZoomRectangleCursor As Cursor
        Public Property ZoomVerticalCursor As Cursor

        Public Sub New()
            DoubleBuffered = True
        End Sub

        Public Property Model As PlotModel
            Get
                Return plotModel
            End Get
            Set(value As PlotModel)
                plotModel = value
                InvalidatePlot(True)
            End Set
        End Property

        ''' <summary>Renders the model at the control's size (which updates and lays it out) and repaints.</summary>
        Public Sub InvalidatePlot(updateData As Boolean)
            If image IsNot Nothing Then image.Dispose()
            image = Nothing
            If plotModel IsNot Nothing AndAlso Width > 0 AndAlso Height > 0 Then image = PngExporter.Render(plotModel, Width, Height)
            Invalidate()
        End Sub

        Public Sub HideTracker()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            InvalidatePlot(False)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(Color.White)
            If image IsNot Nothing Then e.Graphics.DrawImage(image, 0, 0, image.Width, image.Height)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso image IsNot Nothing Then image.Dispose()
            image = Nothing
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class PngExporter
        Public Property Width As Integer = 800
        Public Property Height As Integer = 600

        ''' <summary>The model as OxyPlot.SkiaSharp's PNG exporter draws it, on white.</summary>
        Friend Shared Function Render(model As PlotModel, width As Integer, height As Integer) As Bitmap
            Dim bmp As New Bitmap(Math.Max(width, 1), Math.Max(height, 1))
            Using ms As New MemoryStream
                Call New Global.OxyPlot.SkiaSharp.PngExporter With {.Width = bmp.Width, .Height = bmp.Height}.Export(model, ms)
                ms.Position = 0
                Using png As New Bitmap(ms), g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    g.DrawImage(png, 0, 0, png.Width, png.Height)
                End Using
            End Using
            Return bmp
        End Function

        Public Function ExportToBitmap(model As PlotModel) As Bitmap
            Return Render(model, Width, Height)
        End Function

        Public Sub Export(model As PlotModel, stream As Stream)
            Using bmp As Bitmap = ExportToBitmap(model)
                bmp.Save(stream, Imaging.ImageFormat.Png)
            End Using
        End Sub
    End Class
End Namespace
