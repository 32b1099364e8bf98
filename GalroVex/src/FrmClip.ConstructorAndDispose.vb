' Partial form class whose constructor builds the designer controls and then sets a custom
' renderer on one tool strip, while Dispose releases the component container only on explicit
' disposal.
Partial Class FrmClip
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Visual Basic array bounds are inclusive, so this holds 20 strings, indices 0 through 19.
    ''' </summary>
    Friend sCToolTips(19) As String
    Friend npCBIndex As Integer = -1
    Friend bShowInfo As Boolean = True
    Friend bShowDetail As Boolean = True
    Friend sEnglish As String = ""

    Public Sub New()
        InitializeComponent()
        ' Must run after InitializeComponent, which creates ToolStrip2; assigning earlier would
        ' dereference Nothing.
        ToolStrip2.Renderer = New MyRenderer()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents SsBCK0 As System.Windows.Forms.Button
    Public WithEvents SsFont0 As System.Windows.Forms.Button
    Public WithEvents SsFont1 As System.Windows.Forms.Button
    Public WithEvents SsFont2 As System.Windows.Forms.Button
End Class
