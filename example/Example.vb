' Does a calling program's part: feeds one part the frames given on the command line and saves
' each picture it returns.
'   Example.exe <Arcs|Bubbles|Spheres> <width> <height> <levels> [<levels> ...]
' Each <levels> is one frame's comma-separated levels; frame N is saved as <Name><N>.png.
Module Example
    Function Main(ByVal Args() As String) As Integer
        Dim Part As Object
        Select Case Args(0)
            Case "Arcs" : Part = New Arcs.Arcs()
            Case "Bubbles" : Part = New Bubbles.Bubbles()
            Case "Spheres" : Part = New Spheres.Spheres()
            Case Else
                Console.Error.WriteLine("Usage: Example.exe <Arcs|Bubbles|Spheres> <width> <height> <levels> [<levels> ...]")
                Return 1
        End Select
        Dim Size As New Size(CInt(Args(1)), CInt(Args(2)))
        For N As Integer = 1 To Args.Length - 3
            Dim Levels() As Double = Args(N + 2).Split(","c).Select(Function(Level) Val(Level)).ToArray()
            ' The same instance draws every frame, so Bubbles and Spheres animate.
            Using Picture As Image = Part.Draw(Levels.Length, Levels, Size)
                Picture.Save(Args(0) & N & ".png", ImageFormat.Png)
            End Using
        Next
        Return 0
    End Function
End Module
