Public Class SpheresTests
    Private Shared ReadOnly Area As New Size(400, 400)

    ' Where a sphere at ellipse point K is centred: the points start at 30 degrees and step back
    ' 3 degrees each, on an ellipse of 0.75 of the half picture.
    Private Shared Function PointAt(ByVal K As Integer) As Point
        Dim Half As Integer = (Area.Width - 1) \ 2
        Dim T As Double = (30 - 3 * K) * Math.PI / 180
        Return New Point(Half + Half * Math.Cos(T) * 0.75, Half + Half * Math.Sin(T) * 0.75)
    End Function

    ' Asserts that the picture holds, within 60 pixels of ellipse point K, one sphere of the
    ' given diameter centred on that point.
    Private Shared Sub AssertSphere(ByVal Picture As Bitmap, ByVal K As Integer, ByVal Diameter As Integer)
        Dim Where As Point = PointAt(K)
        Dim Found As Rectangle = Box(Picture, Rectangle.Intersect(New Rectangle(Where.X - 60, Where.Y - 60, 120, 120), New Rectangle(Point.Empty, Area)))
        Assert.InRange(Found.Width, Diameter - 2, Diameter + 1)
        Assert.InRange(Found.X + Found.Width / 2, Where.X - 2, Where.X + 2)
        Assert.InRange(Found.Y + Found.Height / 2, Where.Y - 2, Where.Y + 2)
    End Sub

    <Fact>
    Sub SpheresAreSizedByTheirLevelsAndMoveOnOnePointEachCall()
        Dim Part As New Spheres.Spheres()
        ' Two channels start half the ellipse apart; the diameter is level / 100 * height.
        Using Picture As Bitmap = Part.Draw(2, {10, 5}, Area)
            AssertSphere(Picture, 0, 40)
            AssertSphere(Picture, 60, 20)
        End Using
        Using Picture As Bitmap = Part.Draw(2, {10, 5}, Area)
            AssertSphere(Picture, 1, 40)
            AssertSphere(Picture, 61, 20)
        End Using
    End Sub

    <Fact>
    Sub InSixChannelModeChannelThreeIsHiddenAndSetsTheStep()
        Dim Part As New Spheres.Spheres()
        Using Picture As Bitmap = Part.Draw(6, {0, 0, 0, 50, 0, 0}, Area)
            Assert.True(Box(Picture).IsEmpty)
        End Using
        ' Channel 0 starts at point 0; a diameter of 30 / 100 * 400 / 3 = 40.
        Using Picture As Bitmap = Part.Draw(6, {30, 0, 0, 10, 0, 0}, Area)
            AssertSphere(Picture, 10, 40)
        End Using
        Using Picture As Bitmap = Part.Draw(6, {30, 0, 0, 0.4, 0, 0}, Area)
            AssertSphere(Picture, 11, 40)
        End Using
    End Sub

    <Fact>
    Sub ALevelTooSmallForATwoPixelSphereDrawsNothing()
        ' One channel on 400x400 gives a diameter of 8 pixels a level point.
        Using Picture As Bitmap = New Spheres.Spheres().Draw(1, {0.24}, Area)
            Assert.True(Box(Picture).IsEmpty)
        End Using
        Using Picture As Bitmap = New Spheres.Spheres().Draw(1, {0.25}, Area)
            Assert.False(Box(Picture).IsEmpty)
        End Using
    End Sub

    <Fact>
    Sub EachChannelIndexHasItsColour()
        Dim Centres() As Color = {
            Color.FromArgb(128, 128, 255), Color.FromArgb(255, 128, 128), Color.FromArgb(128, 255, 128),
            Color.FromArgb(255, 255, 128), Color.FromArgb(128, 255, 255), Color.FromArgb(128, 64, 128),
            Color.FromArgb(255, 255, 255), Color.FromArgb(255, 128, 255), Color.FromArgb(192, 192, 192)}
        ' Nine channels of level 45 give spheres 40 pixels wide, 120 / 9 points apart.
        Using Picture As Bitmap = New Spheres.Spheres().Draw(9, Enumerable.Repeat(45.0, 9).ToArray(), Area)
            For i As Integer = 0 To 8
                ' The centre colour lies a third of the way into the sphere, for its highlight.
                Dim Where As Point = PointAt(CInt(120 / 9 * i))
                Dim Found As Rectangle = Box(Picture, New Rectangle(Where.X - 30, Where.Y - 30, 60, 60))
                Dim Seen As Color = Picture.GetPixel(Found.X + Found.Width \ 3, Found.Y + Found.Height \ 3)
                ' Mono's gradient comes within a few steps of the centre colour there.
                Dim Wanted As Color = Centres(i)
                Assert.True({CInt(Seen.R) - Wanted.R, CInt(Seen.G) - Wanted.G, CInt(Seen.B) - Wanted.B}.All(Function(D) Math.Abs(D) <= 8), $"channel {i}: {Seen}")
            Next
        End Using
    End Sub
End Class
