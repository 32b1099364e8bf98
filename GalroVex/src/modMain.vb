Imports System.Threading

Module modMain
    Friend qItem() As QRep = {}
    Friend thr As Thread
    Private ReadOnly preprocess As Boolean = True
    Friend sTom As String = "yxXK/g2GFWaMp1U76QGRG+oKXp1lrQfU7mKZ2Ocd4ONnnJBQNwxwbw7wKrrt0vxgR6nc665AT/s5KmA1LKtq5OU1uIlXNAd5mvaH7YilNuSdQxIvZpYmKLssZwsHUs97jUakwNp4KIm9mXBQ8+QVOFteyCRTFQ3vtwl66BfPRLEQfaIeX2q96J0os2gleEYBak/"
    Private Property BXRef As Boolean

    Public Function PrevInstance() As Integer

        Try
            ' The list includes this process, so its upper bound is the count of other copies; one
            ' other returns 1.
            Return Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).GetUpperBound(0)
        Catch
            ' If processes cannot be listed, report no other copies.
            Return 0
        End Try

    End Function

End Module
