Public Class ArcsTests
    Private Shared ReadOnly Area As New Size(300, 300)

    <Fact>
    Sub OneChannelBulgesDownFromTheTopEdgeByItsLevel()
        Using Picture As Bitmap = New Arcs.Arcs().Draw(1, {50.0}, Area)
            Assert.Equal(Area, Picture.Size)
            ' Level 50 puts the peak a sixth of the way down, at y = 50.
            Assert.True(Filled(Picture, 150, 45))
            Assert.False(Filled(Picture, 150, 55))
            Assert.False(Filled(Picture, 150, 290))
        End Using
    End Sub

    ' Probes near the middle of the top (T) and bottom (B) edges, of the left (L) and right (R)
    ' edges, and of the upper left (LU) and lower right (RL) half edges.
    Private Shared Function FilledEdges(ByVal Channels As Integer, ByVal Levels() As Double) As String
        Dim Probes As New Dictionary(Of String, Point) From {
            {"T", New Point(150, 20)}, {"B", New Point(150, 280)}, {"L", New Point(20, 150)},
            {"R", New Point(280, 150)}, {"LU", New Point(20, 75)}, {"RL", New Point(280, 225)}}
        Using Picture As Bitmap = New Arcs.Arcs().Draw(Channels, Levels, Area)
            Return String.Join(" ", Probes.Keys.Where(Function(Name) Filled(Picture, Probes(Name).X, Probes(Name).Y)))
        End Using
    End Function

    <Theory>
    <InlineData(1, "T")>
    <InlineData(2, "L R LU RL")>
    <InlineData(3, "B L R LU RL")>
    <InlineData(4, "LU RL")>
    <InlineData(5, "B LU RL")>
    <InlineData(6, "T B LU RL")>
    Sub EachChannelCountFillsItsEdges(ByVal Channels As Integer, ByVal Edges As String)
        Assert.Equal(Edges, FilledEdges(Channels, Enumerable.Repeat(100.0, Channels).ToArray()))
    End Sub

    <Fact>
    Sub SixChannelsPutIndexTwoOnTopAndThreeAtTheBottom()
        Assert.Equal("T", FilledEdges(6, {0, 0, 100, 0, 0, 0}))
        Assert.Equal("B", FilledEdges(6, {0, 0, 0, 100, 0, 0}))
    End Sub

    <Theory>
    <InlineData(7)>
    <InlineData(9)>
    Sub CountsWithoutADrawingGiveATransparentPicture(ByVal Channels As Integer)
        Using Picture As Bitmap = New Arcs.Arcs().Draw(Channels, Enumerable.Repeat(100.0, Channels).ToArray(), Area)
            Assert.True(Box(Picture).IsEmpty)
        End Using
    End Sub

    <Fact>
    Sub AWidthOfZeroThrows()
        Assert.Throws(Of ArgumentException)(Function() New Arcs.Arcs().Draw(1, {50.0}, New Size(0, 300)))
    End Sub
End Class
