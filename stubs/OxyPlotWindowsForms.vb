' Stand-in for OxyPlot.WindowsForms (PlotView and PngExporter), which NuGet does not serve. The
' chart model is the real OxyPlot.Core one: the view lays it out at its size, so the model's axes,
' series and Width/Height are set, and paints a plain summary (title and series titles) instead
' of rendering the chart.
Imports System.IO
Imports OxyPlot

Namespace Global.OxyPlot.WindowsForms

    ''' <summary>Lays a model out without drawing; text is measured from its length.</summary>
    Friend Class LayoutRenderContext
        Inherits RenderContextBase

        Private clips As Integer

        Public Overrides ReadOnly Property ClipCount As Integer
            Get
                Return clips
            End Get
        End Property

        Public Overrides Sub DrawLine(points As IList(Of ScreenPoint), stroke As OxyColor, thickness As Double, edgeRenderingMode As EdgeRenderingMode, dashArray() As Double, lineJoin As LineJoin)
        End Sub

        Public Overrides Sub DrawPolygon(points As IList(Of ScreenPoint), fill As OxyColor, stroke As OxyColor, thickness As Double, edgeRenderingMode As EdgeRenderingMode, dashArray() As Double, lineJoin As LineJoin)
        End Sub

        Public Overrides Sub DrawText(p As ScreenPoint, text As String, fill As OxyColor, fontFamily As String, fontSize As Double, fontWeight As Double, rotate As Double, halign As HorizontalAlignment, valign As VerticalAlignment, maxSize As OxySize?)
        End Sub

        Public Overrides Function MeasureText(text As String, fontFamily As String, fontSize As Double, fontWeight As Double) As OxySize
            If String.IsNullOrEmpty(text) Then Return OxySize.Empty
            Return New OxySize(text.Length * fontSize * 0.6, fontSize * 1.2)
        End Function

        Public Overrides Sub PushClip(clippingRectangle As OxyRect)
            clips += 1
        End Sub

        Public Overrides Sub PopClip()
            clips -= 1
        End Sub

        ''' <summary>Updates and lays out the model at the given size.</summary>
        Friend Shared Sub Layout(model As PlotModel, width As Double, height As Double)
            If model Is Nothing OrElse width <= 0 OrElse height <= 0 Then Return
            DirectCast(model, IPlotModel).Update(True)
            DirectCast(model, IPlotModel).Render(New LayoutRenderContext, New OxyRect(0, 0, width, height))
        End Sub

        ''' <summary>Paints the plain summary of a model: background, title and series titles.</summary>
        Friend Shared Sub PaintSummary(g As Graphics, model As PlotModel, bounds As Rectangle)
            g.Clear(Color.White)
            If model Is Nothing Then Return
            If model.Background.A > 0 Then g.Clear(Color.FromArgb(model.Background.A, model.Background.R, model.Background.G, model.Background.B))
            Dim lines As New List(Of String)
            If Not String.IsNullOrEmpty(model.Title) Then lines.Add(model.Title)
            For Each s In model.Series
                lines.Add(If(String.IsNullOrEmpty(s.Title), s.GetType().Name, s.Title))
            Next
            Using f As New Font("Arial", 10), br As New SolidBrush(Color.Black)
                g.DrawString(String.Join(Environment.NewLine, lines), f, br, bounds)
            End Using
        End Sub
    End Class

    Public Class PlotView
        Inherits Control

        Private plotModel As PlotModel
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

        Public Sub InvalidatePlot(updateData As Boolean)
            LayoutRenderContext.Layout(plotModel, Width, Height)
            Invalidate()
        End Sub

        Public Sub HideTracker()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            InvalidatePlot(False)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            LayoutRenderContext.PaintSummary(e.Graphics, plotModel, ClientRectangle)
        End Sub
    End Class

    Public Class PngExporter
        Public Property Width As Integer = 800
        Public Property Height As Integer = 600

        Public Function ExportToBitmap(model As PlotModel) As Bitmap
            Dim bmp As New Bitmap(Math.Max(Width, 1), Math.Max(Height, 1))
            LayoutRenderContext.Layout(model, bmp.Width, bmp.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                LayoutRenderContext.PaintSummary(g, model, New Rectangle(0, 0, bmp.Width, bmp.Height))
            End Using
            Return bmp
        End Function

        Public Sub Export(model As PlotModel, stream As Stream)
            Using bmp As Bitmap = ExportToBitmap(model)
                bmp.Save(stream, Imaging.ImageFormat.Png)
            End Using
        End Sub
    End Class
End Namespace
