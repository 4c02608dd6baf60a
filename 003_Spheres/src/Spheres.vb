' Draws one animation frame of coloured, shaded spheres, one per channel, placed on an elliptical
' track. Each sphere's diameter follows its channel level. PointPathGen builds 120 track positions
' for the image size. The shared pLoc array keeps each sphere's position between calls, so each
' Draw call moves the spheres along the track. With six channels, channel 3 sets the rotation
' speed and is not drawn.
Imports System.Drawing
Imports System.Drawing.Drawing2D


''' <summary>
''' Spheres display for bar-graphs
''' </summary>
Partial Public Class Spheres

    ''' <summary>
    ''' Holds an index from 0 to 119 into the track list for each channel. It is created on the
    ''' first Draw call and advanced on each later call.
    ''' </summary>
    Private pLoc() As Integer '' Phase shift

    ''' <summary>
    ''' Returns a new image the size of Size. Levels is read as percentages, indexed by channel, and
    ''' must hold at least Channels entries.
    ''' </summary>
    Public Function Draw(ByVal Channels As Integer, ByVal Levels() As Double, ByVal Size As Size) As Image
        Using OrigImg As New Bitmap(Size.Width, Size.Height)
            Using g As Graphics = Graphics.FromImage(OrigImg)
                g.Clear(Color.Transparent)

                Dim el As List(Of PointPair) = PointPathGen(Size) ' Create ellipse coordinates

                '' Calculate phase shift if specified
                If pLoc IsNot Nothing Then
                    ' In six-channel mode, the step is Levels(3) rounded to an Integer, and it is
                    ' at least 1. A level of 7.6 moves every sphere 8 positions per frame.
                    If Channels = 6 Then
                        Dim mStep As Integer = Levels(3)
                        If mStep < 1 Then mStep = 1

                        '' Advance by mStep positions
                        For i As Integer = 0 To pLoc.Count - 1
                            pLoc(i) += mStep
                            ' Subtracting 120 keeps any overshoot, so 115 + 8 wraps to 3 and not
                            ' to 0.
                            If pLoc(i) > 119 Then pLoc(i) -= 120
                        Next
                    Else
                        '' Advance by one position
                        For i As Integer = 0 To pLoc.Count - 1
                            pLoc(i) += 1
                            If pLoc(i) > 119 Then pLoc(i) = 0
                        Next
                    End If
                Else
                    '' Set initial rotation
                    If Channels = 6 Then
                        ' Channel 3 is parked at 0, and the other five are spaced 24 positions
                        ' apart: 0, 24, 48, 72, 96.
                        ReDim pLoc(Channels - 1)
                        pLoc(0) = 0
                        For i As Integer = 1 To Channels - 1
                            If i = 3 Then
                                pLoc(i) = 0
                            Else
                                pLoc(i) = (120 / (Channels - 1)) * (i - IIf(i < 3, 0, 1))
                            End If
                        Next
                    Else
                        ReDim pLoc(Channels - 1)
                        pLoc(0) = 0
                        For i As Integer = 1 To Channels - 1
                            ' Channels are spread evenly round the track. With 4 channels the
                            ' positions are 0, 30, 60 and 90. With 7 channels, 120/7 = 17.14 is
                            ' rounded, giving 17, 34 and so on.
                            pLoc(i) = 120 / Channels * i
                        Next
                    End If
                End If '' End of phase shift

                '' Draw spheres
                For i = 0 To Channels - 1
                    ' The diameter scales with the channel count. A level of 50 at a height of 200
                    ' with 4 channels gives 0.5 × 200 / 2 = 50 pixels.
                    Dim elSize As Single = (Levels(i) / 100.0!) * Size.Height / (Channels / 2)
                    Using DrawPath As New GraphicsPath()
                        ' Spheres under 2 pixels are skipped.
                        If elSize >= 2 Then
                            ' The centre is the midpoint between the outer and inner track points,
                            ' so spheres ride on an ellipse at 0.75 of the half-size.
                            Dim Centre As New Point(Math.Abs(el.Item(pLoc(i)).PointA.X - el.Item(pLoc(i)).PointB.X) / 2 + IIf(el.Item(pLoc(i)).PointA.X < el.Item(pLoc(i)).PointB.X, el.Item(pLoc(i)).PointA.X, el.Item(pLoc(i)).PointB.X),
                                                  Math.Abs(el.Item(pLoc(i)).PointA.Y - el.Item(pLoc(i)).PointB.Y) / 2 + IIf(el.Item(pLoc(i)).PointA.Y < el.Item(pLoc(i)).PointB.Y, el.Item(pLoc(i)).PointA.Y, el.Item(pLoc(i)).PointB.Y))
                            Dim sphere As New Rectangle(Centre.X - elSize / 2, Centre.Y - elSize / 2, elSize, elSize)
                            DrawPath.AddEllipse(sphere)
                            Using PGB As New PathGradientBrush(DrawPath)
                                Select Case i
                                    Case 0
                                        PGB.CenterColor = Color.FromArgb(128, 128, 255)
                                        PGB.SurroundColors = {Color.FromArgb(0, 0, 255)}
                                    Case 1
                                        PGB.CenterColor = Color.FromArgb(255, 128, 128)
                                        PGB.SurroundColors = {Color.FromArgb(255, 0, 0)}
                                    Case 2
                                        PGB.CenterColor = Color.FromArgb(128, 255, 128)
                                        PGB.SurroundColors = {Color.FromArgb(0, 255, 0)}
                                    Case 3
                                        PGB.CenterColor = Color.FromArgb(255, 255, 128)
                                        PGB.SurroundColors = {Color.FromArgb(255, 255, 0)}
                                    Case 4
                                        PGB.CenterColor = Color.FromArgb(128, 255, 255)
                                        PGB.SurroundColors = {Color.FromArgb(0, 192, 192)}
                                    Case 5
                                        PGB.CenterColor = Color.FromArgb(128, 64, 128)
                                        PGB.SurroundColors = {Color.FromArgb(128, 0, 128)}
                                    Case 6
                                        PGB.CenterColor = Color.FromArgb(255, 255, 255)
                                        PGB.SurroundColors = {Color.FromArgb(192, 192, 192)}
                                    Case 7
                                        PGB.CenterColor = Color.FromArgb(255, 128, 255)
                                        PGB.SurroundColors = {Color.FromArgb(255, 0, 255)}
                                    Case Else
                                        PGB.CenterColor = Color.FromArgb(192, 192, 192)
                                        PGB.SurroundColors = {Color.FromArgb(64, 64, 64)}
                                End Select
                                ' Moving the gradient centre a third of the way in from the
                                ' top-left corner gives the sphere an off-centre highlight.
                                PGB.CenterPoint = New Point(sphere.Width / 3 + sphere.Left, sphere.Height / 3 + sphere.Top)
                                If Not (((i = 3) And (Channels = 6)) Or (elSize <= 1)) Then g.FillEllipse(PGB, sphere)
                            End Using
                        End If
                    End Using
                Next

                ' OrigImg is disposed when the Using block ends, so a clone is returned in its
                ' place.
                Return OrigImg.Clone

            End Using
        End Using
    End Function

    ''' <summary>
    ''' Create a list with pairs of coordinates in it for each ellipse (internal, external).
    ''' </summary>
    ''' <returns>List with pairs of coordinates for each ellipse</returns>
    Private Function PointPathGen(ByVal Size As Size) As List(Of PointPair)
        ' x1 and y1 are the image centre, and they are also the ellipse's horizontal and vertical
        ' radii.
        Dim x1 As Integer = (Size.Width - 1) \ 2
        Dim y1 As Integer = (Size.Height - 1) \ 2
        Dim PointCount As Integer = 120
        ' Dividing 2π into 120 steps gives 3 degrees per point.
        Dim step1 As Double = Math.PI / (PointCount / 2)
        ' The start angle is 30 degrees. Because screen y points down, index 0 lies below and to
        ' the right of the centre. The angle then decreases, so later indices move anticlockwise
        ' on screen.
        Dim t As Double = 10 * step1
        Dim ListofCoordinates As New List(Of PointPair)
        For i As Integer = 0 To PointCount - 1
            ' For a 201×101 image, x1 = 100 and y1 = 50. At index 0, xA = 100 + 100 × cos 30° ×
            ' 0.9 ≈ 177.9 and yA = 50 + 50 × 0.5 × 0.9 = 72.5.
            Dim xA As Single = x1 + x1 * Math.Cos(t) * 0.9
            Dim yA As Single = y1 + y1 * Math.Sin(t) * 0.9
            Dim xB As Single = x1 + x1 * Math.Cos(t) * 0.6
            Dim yB As Single = y1 + y1 * Math.Sin(t) * 0.6
            ListofCoordinates.Add(New PointPair(xA, yA, xB, yB))
            t -= step1
        Next
        Return ListofCoordinates
    End Function
    ''' <summary>
    ''' Pair of points for each sphere.
    ''' </summary>
    Partial Friend Structure PointPair
        ''' <summary>
        ''' PointA lies on the outer ellipse at 0.9 of the radius. PointB is the matching point on
        ''' the inner ellipse at 0.6.
        ''' </summary>
        Public PointA As PointF
        Public PointB As PointF

        Sub New(ByVal pA As PointF, ByVal pB As PointF)
            PointA = pA
            PointB = pB
        End Sub

        Sub New(ByVal xA As Single, ByVal yA As Single, ByVal xB As Single, ByVal yB As Single)
            Me.New(New PointF(xA, yA), New PointF(xB, yB))
        End Sub
    End Structure
End Class
