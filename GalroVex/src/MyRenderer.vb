' Paints a WinForms tool strip and its panels, items, separators and overflow button with
' two-colour linear gradients in place of the professional renderer's defaults. Each override
' follows the same shape: build a rectangle at the origin, skip empty sizes, build a fresh
' LinearGradientBrush, fill, then dispose the brush. Background surfaces use the
' cBackColorLeft/cBackColorRight pair, while selected buttons, split buttons and drop-down buttons
' switch to the cForeColorLeft/cForeColorRight pair. The overflow and split-button handlers also
' draw a down arrow through the inherited DrawArrow after filling.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Because LinearGradientMode.Vertical is used everywhere, the first colour of each pair sits at
''' the top edge and the second at the bottom, whatever the Left/Right names suggest.
''' </summary>
Friend Class MyRenderer
    Inherits System.Windows.Forms.ToolStripProfessionalRenderer

    ''' <summary>
    ''' Custom renderer
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Renders the background of the toolstrip content panel
    ''' </summary>
    Protected Overrides Sub OnRenderToolStripContentPanelBackground(ByVal e As System.Windows.Forms.ToolStripContentPanelRenderEventArgs)
        Dim rect As New Rectangle(Point.Empty, e.ToolStripContentPanel.Size)
        ' LinearGradientBrush raises an ArgumentException for a rectangle with zero width or
        ' height, so a collapsed panel returns before any brush is built; Or evaluates both sides,
        ' which is harmless here.
        If rect.Width = 0 Or rect.Height = 0 Then
            Return
        End If
        Dim brush As LinearGradientBrush = Nothing
        brush = New LinearGradientBrush(rect, cBackColorLeft, cBackColorRight, LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush, rect)
        If Not IsNothing(brush) Then brush.Dispose()
    End Sub

    ''' <summary>
    ''' Renders the overflow button backcolor
    ''' </summary>
    Protected Overrides Sub OnRenderOverflowButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        ' The gradient is computed over the owning strip's size rather than the overflow button's,
        ' so its colour span follows the strip's height.
        Dim rect As New Rectangle(Point.Empty, e.ToolStrip.Size)
        If rect.Width = 0 Or rect.Height = 0 Then
            Return
        End If
        Dim brush As LinearGradientBrush = Nothing
        brush = New LinearGradientBrush(rect, cBackColorLeft, cBackColorRight, LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush, rect)
        If Not IsNothing(brush) Then brush.Dispose()
        ' The cast assumes the renderer only calls this for a ToolStripOverflowButton; any other
        ' item type raises InvalidCastException.
        Dim overflowButton As ToolStripOverflowButton = DirectCast(e.Item, ToolStripOverflowButton)
        ' The arrow is drawn only when items have actually overflowed into the drop-down.
        If overflowButton.HasDropDownItems Then
            ' The arrow rectangle has zero width and full height, placed 5 pixels from the right
            ' edge; for a 16-pixel-wide button it starts at x = 11.
            DrawArrow(New ToolStripArrowRenderEventArgs(e.Graphics, overflowButton,
                New Rectangle(overflowButton.Width - 5, 0, 0, overflowButton.Height), System.Drawing.SystemColors.ControlText, ArrowDirection.Down))
        End If
    End Sub

    ''' <summary>
    ''' Renders the backcolor of the menu
    ''' </summary>
    Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        ' Sized from the whole strip, like the overflow handler, so menu items share the strip's
        ' vertical gradient rather than one fitted to each item.
        Dim rect As New Rectangle(Point.Empty, e.ToolStrip.Size)
        If rect.Width = 0 Or rect.Height = 0 Then
            Return
        End If
        Dim brush As LinearGradientBrush = Nothing
        brush = New LinearGradientBrush(rect, cBackColorLeft, cBackColorRight, LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush, rect)
        If Not IsNothing(brush) Then brush.Dispose()
    End Sub

    ''' <summary>
    ''' Renders the backcolor of toolbar items
    ''' </summary>
    Protected Overrides Sub OnRenderItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        ' This override does not check the item's selected state, so items routed here look the
        ' same whether hovered or not.
        Dim rect As New Rectangle(Point.Empty, e.ToolStrip.Size)
        If rect.Width = 0 Or rect.Height = 0 Then
            Return
        End If
        Dim brush As LinearGradientBrush = Nothing
        brush = New LinearGradientBrush(rect, cBackColorLeft, cBackColorRight, LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush, rect)
        If Not IsNothing(brush) Then brush.Dispose()
    End Sub

    ''' <summary>
    ''' Renders the toolbar panel backcolor
    ''' </summary>
    Protected Overrides Sub OnRenderToolStripPanelBackground(ByVal e As System.Windows.Forms.ToolStripPanelRenderEventArgs)
        ' The panel hosting docked strips gets the same gradient, so the area around the strips
        ' matches them.
        Dim rect As New Rectangle(Point.Empty, e.ToolStripPanel.Size)
        If rect.Width = 0 Or rect.Height = 0 Then
            Return
        End If
        Dim brush As LinearGradientBrush = Nothing
        brush = New LinearGradientBrush(rect, cBackColorLeft, cBackColorRight, LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush, rect)
        If Not IsNothing(brush) Then brush.Dispose()
    End Sub

    ''' <summary>
    ''' Renders the toolstripseparator backcolor
    ''' </summary>
    Protected Overrides Sub OnRenderSeparator(ByVal e As System.Windows.Forms.ToolStripSeparatorRenderEventArgs)
        ' Sized from the separator item itself, and MyBase is never called, so no separator line
        ' is drawn; the item shows only the gradient.
        Dim rect As New Rectangle(Point.Empty, e.Item.Size)
        If rect.Width = 0 Or rect.Height = 0 Then
            Return
        End If
        Dim brush As LinearGradientBrush = Nothing
        brush = New LinearGradientBrush(rect, cBackColorLeft, cBackColorRight, LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush, rect)
        If Not IsNothing(brush) Then brush.Dispose()
    End Sub

    ''' <summary>
    ''' Renders the toolstrip backcolor
    ''' </summary>
    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
        ' Sized from the whole ToolStrip, so the gradient covers the strip.
        Dim rect As New Rectangle(Point.Empty, e.ToolStrip.Size)
        If rect.Width = 0 Or rect.Height = 0 Then
            Return
        End If
        Dim brush As LinearGradientBrush = Nothing
        brush = New LinearGradientBrush(rect, cBackColorLeft, cBackColorRight, LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush, rect)
        If Not IsNothing(brush) Then brush.Dispose()
    End Sub

    ''' <summary>
    ''' Renders the splitbutton backcolor
    ''' </summary>
    Protected Overrides Sub OnRenderSplitButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)

        ' TryCast yields Nothing for other item types, which sends them to the base renderer
        ' below.
        Dim splitButton As ToolStripSplitButton = TryCast(e.Item, ToolStripSplitButton)

        If splitButton IsNot Nothing Then
            Dim rect As New Rectangle(Point.Empty, e.Item.Size)
            ' A selected (hovered) split button is filled with the foreground colour pair, and an
            ' unselected one with the background pair.
            If e.Item.Selected Then
                Dim brush As LinearGradientBrush = Nothing
                brush = New LinearGradientBrush(rect, cForeColorLeft, cForeColorRight, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush, rect)
                If Not IsNothing(brush) Then brush.Dispose()
            Else
                Dim brush As LinearGradientBrush = Nothing
                brush = New LinearGradientBrush(rect, cBackColorLeft, cBackColorRight, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush, rect)
                If Not IsNothing(brush) Then brush.Dispose()
            End If
        Else
            ' Non-split items keep the inherited professional look.
            MyBase.OnRenderSplitButtonBackground(e)
        End If

        'and finally draw an 'arrow'
        Dim s As ToolStripSplitButton = DirectCast(e.Item, ToolStripSplitButton)
        ' Runs after either branch and uses DropDownButtonBounds, so the arrow sits only in the
        ' drop-down part of the button; the cast on the line above requires a
        ' ToolStripSplitButton.
        Me.DrawArrow(New ToolStripArrowRenderEventArgs(e.Graphics, s, s.DropDownButtonBounds, System.Drawing.SystemColors.ControlText, ArrowDirection.Down))
    End Sub

    ''' <summary>
    ''' Renders the toolbar button backcolor
    ''' </summary>
    Protected Overrides Sub OnRenderButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        ' Same selected/unselected pattern as the split-button handler, without the arrow.
        Dim toolButton As ToolStripButton = TryCast(e.Item, ToolStripButton)
        If toolButton IsNot Nothing Then
            Dim rect As New Rectangle(Point.Empty, e.Item.Size)
            ' Only Selected is consulted; a checked or pressed button gets the same fill as an
            ' unselected one.
            If e.Item.Selected Then

                Dim brush2 As LinearGradientBrush = Nothing
                brush2 = New LinearGradientBrush(rect, cForeColorLeft, cForeColorRight, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush2, rect)
                If Not IsNothing(brush2) Then brush2.Dispose()

            Else
                Dim brush2 As LinearGradientBrush = Nothing
                brush2 = New LinearGradientBrush(rect, cBackColorLeft, cBackColorRight, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush2, rect)
                If Not IsNothing(brush2) Then brush2.Dispose()
            End If
        Else
            ' Items that are not ToolStripButton fall back to the base rendering.
            MyBase.OnRenderButtonBackground(e)
        End If

    End Sub
    ''' <summary>
    ''' Renders the toolbar dropdown button backcolor
    ''' </summary>
    Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        ' Drop-down buttons follow the button pattern; no arrow is drawn here, so any arrow comes
        ' from the base renderer's separate arrow pass.
        Dim dropButton As ToolStripDropDownButton = TryCast(e.Item, ToolStripDropDownButton)
        If dropButton IsNot Nothing Then
            Dim rect As New Rectangle(Point.Empty, e.Item.Size)
            ' With rect at the item's own size, the highlight gradient spans just this button.
            If e.Item.Selected Then
                Dim brush2 As LinearGradientBrush = Nothing
                brush2 = New LinearGradientBrush(rect, cForeColorLeft, cForeColorRight, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush2, rect)
                If Not IsNothing(brush2) Then brush2.Dispose()
            Else
                Dim brush2 As LinearGradientBrush = Nothing
                brush2 = New LinearGradientBrush(rect, cBackColorLeft, cBackColorRight, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush2, rect)
                If Not IsNothing(brush2) Then brush2.Dispose()
            End If
        Else
            ' Items that are not ToolStripDropDownButton keep the inherited look.
            MyBase.OnRenderDropDownButtonBackground(e)
        End If

    End Sub

End Class
