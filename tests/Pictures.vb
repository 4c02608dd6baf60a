' Helpers that read the pictures the parts return.
Module Pictures
    Function Filled(ByVal Picture As Bitmap, ByVal X As Integer, ByVal Y As Integer) As Boolean
        Return Picture.GetPixel(X, Y).A > 0
    End Function

    ' The smallest rectangle within Area that holds every pixel that is not wholly transparent;
    ' an empty rectangle where there is none.
    Function Box(ByVal Picture As Bitmap, ByVal Area As Rectangle) As Rectangle
        Dim Found As Rectangle = Rectangle.Empty
        For Y As Integer = Area.Top To Area.Bottom - 1
            For X As Integer = Area.Left To Area.Right - 1
                If Filled(Picture, X, Y) Then
                    Found = If(Found.IsEmpty, New Rectangle(X, Y, 1, 1), Rectangle.Union(Found, New Rectangle(X, Y, 1, 1)))
                End If
            Next
        Next
        Return Found
    End Function

    Function Box(ByVal Picture As Bitmap) As Rectangle
        Return Box(Picture, New Rectangle(Point.Empty, Picture.Size))
    End Function
End Module
