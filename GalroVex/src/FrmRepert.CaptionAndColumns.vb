' Builds the form's caption from the selected clip's category text, paints single value columns as
' flat bars or with a slanted side face, and gathers the drugs listed under a rubric. BuildCaption
' reads shared category arrays through the clipindex member, not through its Index parameter,
' which picks only the user entry. DrawColumn and Cylinder both paint with colCylinder. DrawColumn
' places each column using the shared nRemWid spacing and scales its height against the sender's
' height.
Imports C1.C1Zip
Imports PVS.MediaPlayer
Imports System.Drawing.Drawing2D
Imports OxyPlot
Imports OxyPlot.Axes
Imports OxyPlot.Series
Imports OxyPlot.WindowsForms

Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caption starts with the user name when one is set, otherwise with a numbered label. For
    ''' example, an empty name and Index 2 give the Feature5 string followed by " 2". Category texts
    ''' are then appended, each after ", ".
    ''' </summary>
    Public Sub BuildCaption(ByRef Index As Short, ByRef pfrm As FrmRepert)
        Dim captiontext As String = "Vision "
        Try
            Dim I As Short
            If Len(gaCBSet(Index).Username) > 0 Then
                captiontext = captiontext & LocGetStr(ELocGuruStringID.Hardcode160_str) & ": " & gaCBSet(Index).Username
            Else
                captiontext = captiontext & LocGetStr(ELocGuruStringID.Feature5_str) & " " & CStr(Index)
            End If
            Dim tryOne1 As Short
            ' Each category has its own Try, so a missing array or a bad entry drops only the rest
            ' of that category and the caption still gets the others. asClass is read from column
            ' 0 and its other arrays from column 1.
            Try
                tryOne1 = UBound(asClass, 2)
                For I = 0 To tryOne1
                    If asClass(clipindex, I).text IsNot Nothing AndAlso asClass(clipindex, I).text.Length > 0 Then captiontext = captiontext & ", " & asClass(clipindex, I).text
                Next I
            Catch
            End Try
            Dim tryOne2 As Short
            Try
                tryOne2 = UBound(asFamily, 2)
                For I = 1 To tryOne2
                    If asFamily(clipindex, I) IsNot Nothing AndAlso asFamily(clipindex, I).Length > 0 Then captiontext = captiontext & ", " & asFamily(clipindex, I)
                Next I
            Catch
            End Try
            Try
                If asPer(clipindex).Str IsNot Nothing AndAlso asPer(clipindex).Str.Length > 0 Then captiontext = captiontext & ", " & asPer(clipindex).Str
            Catch
            End Try
            Dim tryOne3 As Short
            Try
                tryOne3 = UBound(asFreq, 2)
                For I = 1 To tryOne3
                    ' This entry has no Nothing check, so a Nothing entry throws and the catch
                    ' ends this category's loop early.
                    If asFreq(clipindex, I).Length > 0 Then captiontext = captiontext & ", " & asFreq(clipindex, I)
                Next I
            Catch
            End Try
            Dim tryOne4 As Short
            Try
                tryOne4 = UBound(asMiasm, 2)
                For I = 1 To tryOne4
                    If asMiasm(clipindex, I).Length > 0 Then captiontext = captiontext & ", " & asMiasm(clipindex, I)
                Next I
            Catch
            End Try
            Dim tryOne5 As Short
            Try
                tryOne5 = UBound(asState, 2)
                For I = 1 To tryOne5
                    If asState(clipindex, I).Length > 0 Then captiontext = captiontext & ", " & asState(clipindex, I)
                Next I
            Catch
            End Try
            Dim tryOne6 As Short
            Try
                tryOne6 = UBound(asGeneral, 2)
                For I = 1 To tryOne6
                    If asGeneral(clipindex, I).Length > 0 Then captiontext = captiontext & ", " & asGeneral(clipindex, I)
                Next I
            Catch
            End Try
        Catch
        Finally
            ' Finally assigns the caption even when the outer block fails, so the form shows
            ' whatever text was built so far.
            Me.Text = captiontext
        End Try
    End Sub

    ''' <summary>
    ''' Fills a 30 pixel wide bar with a horizontal gradient from colCylinder to white. The brush is
    ''' released right after the fill.
    ''' </summary>
    Public Sub Cylinder(ByVal e As PaintEventArgs, ByRef nHt As Single, ByRef X As Integer, ByRef Y As Integer)
        Dim myRectangleF As RectangleF
        myRectangleF.X = X
        myRectangleF.Height = nHt
        myRectangleF.Y = Y
        myRectangleF.Width = 30
        ' Create gradient brush.
        Dim LGBrs As New LinearGradientBrush(myRectangleF, colCylinder, Color.White, LinearGradientMode.Horizontal)
        e.Graphics.FillRectangle(LGBrs, myRectangleF)
        ' Dispose of brush.
        LGBrs.Dispose()
    End Sub

    ''' <summary>
    ''' Index picks which of the four sorted values (Val0 to Val3) sets the height. The height is
    ''' value times sender.Height, divided by 1.2 and then by ntemp plus one. For example, value 5,
    ''' height 240 and ntemp 9 give 100 pixels. Columns are spaced nRemWid apart by their position a
    ''' minus nctr, so with nRemWid 40, a 3 and nctr 1 the bar starts 85 pixels past X.
    ''' </summary>
    Public Sub DrawColumn(ByVal sender As Object, ByVal e As PaintEventArgs, ByRef a As Integer, ByRef ntemp As Integer, ByRef hbr As System.Drawing.Color, ByRef boo3D As Boolean, ByRef Index As Integer, ByRef nctr As Integer, ByRef pfrm As FrmRepert, ByRef assort As ArraySorter(), Optional ByRef X As Integer = 0, Optional ByRef Y As Integer = 0)
        Dim myRectangleF As RectangleF
        Dim Points(3) As Point
        If boo3D Then
            Dim hbrs As System.Drawing.Color
            hbrs = colCylinder
            ' The side face is a four point polygon five pixels wide, just left of the front
            ' rectangle that starts at X plus 10. Its bottom left corner is five pixels higher
            ' than the bottom right, which gives the slanted look.
            Points(0).X = X + 5 + nRemWid * (a - nctr) : Points(0).Y = Y
            Points(1).X = X + 10 + nRemWid * (a - nctr) : Points(1).Y = Y
            Points(2).X = X + 10 + nRemWid * (a - nctr)
            Select Case Index
                Case 0
                    Points(3).Y = Y - 5 + CSng((assort(a).Val0 * sender.Height / 1.2) / (ntemp + 1))
                Case 1
                    Points(3).Y = Y - 5 + CSng((assort(a).Val1 * sender.Height / 1.2) / (ntemp + 1))
                Case 2
                    Points(3).Y = Y - 5 + CSng((assort(a).Val2 * sender.Height / 1.2) / (ntemp + 1))
                Case 3
                    Points(3).Y = Y - 5 + CSng((assort(a).Val3 * sender.Height / 1.2) / (ntemp + 1))
            End Select
            Points(3).X = X + 5 + nRemWid * (a - nctr)
            Select Case Index
                Case 0
                    Points(2).Y = Y + CSng((assort(a).Val0 * sender.Height / 1.2) / (ntemp + 1))
                Case 1
                    Points(2).Y = Y + CSng((assort(a).Val1 * sender.Height / 1.2) / (ntemp + 1))
                Case 2
                    Points(2).Y = Y + CSng((assort(a).Val2 * sender.Height / 1.2) / (ntemp + 1))
                Case 3
                    Points(2).Y = Y + CSng((assort(a).Val3 * sender.Height / 1.2) / (ntemp + 1))
            End Select
            Using sideBrush As New SolidBrush(hbrs)
                e.Graphics.FillPolygon(sideBrush, Points)
            End Using
            ' The shared bBr brush takes the bar colour here, but the fill below uses its own
            ' brush.
            bBr.Color = hbr
            myRectangleF.X = X + 10 + nRemWid * (a - nctr)
            Select Case Index
                Case 0
                    myRectangleF.Height = CSng(assort(a).Val0 * sender.Height) / 1.2 / (ntemp + 1)
                Case 1
                    myRectangleF.Height = CSng(assort(a).Val1 * sender.Height) / 1.2 / (ntemp + 1)
                Case 2
                    myRectangleF.Height = CSng(assort(a).Val2 * sender.Height) / 1.2 / (ntemp + 1)
                Case 3
                    myRectangleF.Height = CSng(assort(a).Val3 * sender.Height) / 1.2 / (ntemp + 1)
            End Select
            myRectangleF.Y = Y
            myRectangleF.Width = 30
            Using frontBrush As New SolidBrush(hbr)
                e.Graphics.FillRectangle(frontBrush, myRectangleF)
            End Using
        Else
            myRectangleF.X = X + 5 + nRemWid * (a - nctr)
            ' An Index outside 0 to 3 leaves the height at zero, so the filled rectangle has no
            ' visible area.
            Select Case Index
                Case 0
                    myRectangleF.Height = CSng(assort(a).Val0 * sender.Height) / 1.2 / (ntemp + 1)
                Case 1
                    myRectangleF.Height = CSng(assort(a).Val1 * sender.Height) / 1.2 / (ntemp + 1)
                Case 2
                    myRectangleF.Height = CSng(assort(a).Val2 * sender.Height) / 1.2 / (ntemp + 1)
                Case 3
                    myRectangleF.Height = CSng(assort(a).Val3 * sender.Height) / 1.2 / (ntemp + 1)
            End Select
            myRectangleF.Y = Y
            myRectangleF.Width = 30
            Using flatBrush As New SolidBrush(hbr)
                e.Graphics.FillRectangle(flatBrush, myRectangleF)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Returns the drugs from ClipRem, using the rubric's Firstrem to Lastrem range with both ends
    ''' included. The rubric's uRem entries are added after them. If Lastrem is less than Firstrem,
    ''' the range adds nothing. Duplicates are kept.
    ''' </summary>
    Public Function RemsInRubric(clipindex As Short, a As Short) As List(Of Drug)
        Dim lst As New List(Of Drug)
        For b As Integer = ClipData(clipindex, a).Firstrem To ClipData(clipindex, a).Lastrem
            lst.Add(ClipRem(b))
        Next
        ' When uRem is Nothing, only the ClipRem range is returned, so the list can be empty.
        If Not IsNothing(ClipSymp(clipindex, a).uRem) Then
            For b As Integer = 0 To ClipSymp(clipindex, a).uRem.Count - 1
                lst.Add(ClipSymp(clipindex, a).uRem(b))
            Next
        End If
        Return lst
    End Function

End Class
