''' <summary>
''' The zoom slider of Toolbar.ZoomToolBar: Value runs from Min to Max (percent) and ValueChanged is
''' raised when it moves.
''' </summary>
Public Class ZoomSlider
    Inherits System.Windows.Forms.TrackBar

    Public Property Min As Integer
        Get
            Return Minimum
        End Get
        Set(ByVal value As Integer)
            Minimum = value
        End Set
    End Property

    Public Property Max As Integer
        Get
            Return Maximum
        End Get
        Set(ByVal value As Integer)
            Maximum = value
        End Set
    End Property

    Public Sub New()
        AutoSize = False
        TickStyle = TickStyle.None
        SmallChange = 10
        LargeChange = 50
    End Sub
End Class
