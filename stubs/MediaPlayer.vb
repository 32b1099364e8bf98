' Stand-in for the PVS.MediaPlayer library (a Media Foundation player, Windows only). It opens the
' file it is given and reports what FrmImage reads (errors, paused state); it plays nothing.
Namespace Global.PVS.MediaPlayer

    Public Class Player
        Public ReadOnly Property Display As New PlayerDisplay
        Public ReadOnly Property Sliders As New PlayerSliders
        Public Property Paused As Boolean
        Public ReadOnly Property LastError As Boolean
            Get
                Return LastErrorString.Length > 0
            End Get
        End Property
        Public Property LastErrorString As String = ""
        Private mediaStream As IO.FileStream

        Public Sub Play(ByVal fileName As String)
            [Stop]()
            Try
                mediaStream = IO.File.OpenRead(fileName)
                LastErrorString = ""
            Catch ex As Exception
                LastErrorString = ex.Message
            End Try
        End Sub

        Public Sub [Stop]()
            If mediaStream IsNot Nothing Then mediaStream.Dispose()
            mediaStream = Nothing
            Paused = False
        End Sub
    End Class

    Public Class PlayerDisplay
        Public Property Window As Control
    End Class

    Public Class PlayerSliders
        Public ReadOnly Property Position As New PositionSlider
        Public Property AudioVolume As TrackBar
    End Class

    Public Class PositionSlider
        Public Property TrackBar As TrackBar
    End Class
End Namespace
