Public Class BubblesTests
    ' 500x500 makes MassStep, the step a bubble grows or shrinks by each frame, 10 pixels.
    Private Shared ReadOnly Area As New Size(500, 500)

    ' Draws one frame for each level of a single channel, on one instance, and returns the
    ' pictures.
    Private Shared Function Frames(ByVal ParamArray Levels() As Double) As List(Of Bitmap)
        ' With seed 1 the first bubble stands near (166, 34) and the second near (94, 268).
        Rnd(-1)
        Randomize(1)
        Dim Part As New Bubbles.Bubbles()
        Return Levels.Select(Function(Level) CType(Part.Draw(1, {Level}, Area), Bitmap)).ToList()
    End Function

    Private Shared Function Centre(ByVal Found As Rectangle) As Point
        Return New Point(Found.X + Found.Width \ 2, Found.Y + Found.Height \ 2)
    End Function

    <Fact>
    Sub ARisingLevelGrowsABubbleAndAFallStartsANewOne()
        Dim Boxes As List(Of Rectangle) = Frames(10, 20, 30, 20, 20, 20, 30).Select(Function(Picture) Box(Picture)).ToList()
        ' A circle of Mass 10 covers 11 pixels. The first frame only creates the bubble.
        Assert.Equal({0, 11, 21, 21, 11, 0, 11}, Boxes.Select(Function(Found) Found.Width))
        ' The old bubble shrinks where it grew; the new one stands elsewhere.
        Assert.Equal(Centre(Boxes(1)), Centre(Boxes(4)))
        Assert.NotEqual(Centre(Boxes(1)), Centre(Boxes(6)))
    End Sub

    <Fact>
    Sub ALevelThatStaysTheSameLeavesTheBubbleAsItIs()
        Dim Pictures As List(Of Bitmap) = Frames(10, 20, 20, 20)
        Dim Found As Rectangle = Box(Pictures(1))
        Assert.Equal(Found, Box(Pictures(3)))
        Assert.Equal(Pictures(1).GetPixel(Found.X + Found.Width \ 2, Found.Y), Pictures(3).GetPixel(Found.X + Found.Width \ 2, Found.Y))
    End Sub

    <Fact>
    Sub TheDetachedBubbleShrinksWhateverTheLevels()
        Dim FirstBubble As New Rectangle(140, 10, 50, 50)
        Dim Pictures As List(Of Bitmap) = Frames(10, 20, 30, 20, 40, 50)
        Assert.Equal(11, Box(Pictures(4), FirstBubble).Width)
        Assert.True(Box(Pictures(5), FirstBubble).IsEmpty)
        Assert.Equal(21, Box(Pictures(5)).Width)
    End Sub
End Class
