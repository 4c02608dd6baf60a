' Renders a transparent bitmap with one filled, curved lobe per channel, each bulging inward from
' an image edge by an amount proportional to that channel's level. One path gradient brush colours
' every lobe, fading from opaque red at the image centre toward half-transparent yellow. Where the
' lobes sit depends on the channel count. One channel uses the top edge; two use left and right;
' three add the bottom. Four split each side into upper and lower halves, five add the bottom, and
' six add both top and bottom.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class Arcs
    ''Draw arcs with multi-channel
    Function Draw(ByVal Channels As Integer, ByVal Levels() As Double, ByVal Size As Size) As Image
        Using Output As New Bitmap(Size.Width, Size.Height)
            Using g As Graphics = Graphics.FromImage(Output)
                ' Clearing to transparent leaves everything outside the lobes see-through.
                g.Clear(Color.Transparent)
                Using GradientPath As GraphicsPath = New GraphicsPath

                    ' The ellipse is twice the image size and offset by half, so its centre is the
                    ' image centre. For 200×100 it spans (-100,-50) to (300,150). Every pixel lies
                    ' inside it, so the drawn colours never reach the pure surround colour.
                    GradientPath.AddEllipse(-Size.Width \ 2, -Size.Height \ 2, Size.Width * 2, Size.Height * 2)

                    Using Brush As New PathGradientBrush(GradientPath)

                        Brush.CenterColor = Color.FromArgb(255, Color.Red)
                        ' A single surround colour applies to the entire ellipse boundary.
                        Brush.SurroundColors = New Color() {Color.FromArgb(128, Color.Yellow)}

                        ' A Channels value outside 1 to 6, including 7 and 8, draws nothing and
                        ' returns a fully transparent image.
                        Select Case Channels
                            Case 1
                                ' Each lobe is a closed cardinal curve with tension 0.5 through
                                ' two points on an edge and an inward tip. For width 300, height
                                ' 90 and level 60, the tip is at (150, 0.6 × 30) = (150, 18).
                                g.FillClosedCurve(Brush, {New Point(0, 0), New Point(Size.Width / 2, Levels(0) / 100 * (Size.Height / 3)), New Point(Size.Width, 0)}, FillMode.Alternate, 0.5)
                            Case 2
                                g.FillClosedCurve(Brush, {New Point(0, 0), New Point(Levels(0) / 100 * (Size.Width / 3), Size.Height / 2), New Point(0, Size.Height)}, FillMode.Alternate, 0.5)
                                ' Right-hand lobes mirror the left ones by subtracting the offset
                                ' from Size.Width.
                                g.FillClosedCurve(Brush, {New Point(Size.Width, 0), New Point(Size.Width - (Levels(1) / 100 * (Size.Width / 3)), Size.Height / 2), New Point(Size.Width, Size.Height)}, FillMode.Alternate, 0.5)
                            Case 3
                                g.FillClosedCurve(Brush, {New Point(0, 0), New Point(Levels(0) / 100 * (Size.Width / 3), Size.Height / 2), New Point(0, Size.Height)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(Size.Width, 0), New Point(Size.Width - (Levels(1) / 100 * (Size.Width / 3)), Size.Height / 2), New Point(Size.Width, Size.Height)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(0, Size.Height), New Point(Size.Width / 2, Size.Height - (Levels(2) / 100 * (Size.Height / 3))), New Point(Size.Width, Size.Height)}, FillMode.Alternate, 0.5)
                            Case 4
                                ' With four or more channels, each side is split at half height.
                                ' The tips sit at a quarter and three quarters of the height.
                                g.FillClosedCurve(Brush, {New Point(0, 0), New Point(Levels(0) / 100 * (Size.Width / 3), Size.Height / 4), New Point(0, Size.Height / 2)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(Size.Width, 0), New Point(Size.Width - (Levels(1) / 100 * (Size.Width / 3)), Size.Height / 4), New Point(Size.Width, Size.Height / 2)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(0, Size.Height / 2), New Point(Levels(2) / 100 * (Size.Width / 3), Size.Height * 0.75), New Point(0, Size.Height)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(Size.Width, Size.Height / 2), New Point(Size.Width - Levels(3) / 100 * (Size.Width / 3), Size.Height * 0.75), New Point(Size.Width, Size.Height)}, FillMode.Alternate, 0.5)
                            Case 5
                                g.FillClosedCurve(Brush, {New Point(0, 0), New Point(Levels(0) / 100 * (Size.Width / 3), Size.Height / 4), New Point(0, Size.Height / 2)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(Size.Width, 0), New Point(Size.Width - (Levels(1) / 100 * (Size.Width / 3)), Size.Height / 4), New Point(Size.Width, Size.Height / 2)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(0, Size.Height / 2), New Point(Levels(2) / 100 * (Size.Width / 3), Size.Height * 0.75), New Point(0, Size.Height)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(Size.Width, Size.Height / 2), New Point(Size.Width - Levels(3) / 100 * (Size.Width / 3), Size.Height * 0.75), New Point(Size.Width, Size.Height)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(0, Size.Height), New Point(Size.Width / 2, Size.Height - (Levels(4) / 100 * (Size.Height / 3))), New Point(Size.Width, Size.Height)}, FillMode.Alternate, 0.5)
                            Case 6
                                g.FillClosedCurve(Brush, {New Point(0, 0), New Point(Levels(0) / 100 * (Size.Width / 3), Size.Height / 4), New Point(0, Size.Height / 2)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(Size.Width, 0), New Point(Size.Width - (Levels(1) / 100 * (Size.Width / 3)), Size.Height / 4), New Point(Size.Width, Size.Height / 2)}, FillMode.Alternate, 0.5)
                                ' In the six-channel layout the top lobe takes Levels(2) and the
                                ' bottom Levels(3), so the side lobes shift to indices 4 and 5. In
                                ' the five-channel layout the bottom lobe takes Levels(4) instead.
                                g.FillClosedCurve(Brush, {New Point(0, 0), New Point(Size.Width / 2, Levels(2) / 100 * (Size.Height / 3)), New Point(Size.Width, 0)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(0, Size.Height), New Point(Size.Width / 2, Size.Height - (Levels(3) / 100 * (Size.Height / 3))), New Point(Size.Width, Size.Height)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(0, Size.Height / 2), New Point(Levels(4) / 100 * (Size.Width / 3), Size.Height * 0.75), New Point(0, Size.Height)}, FillMode.Alternate, 0.5)
                                g.FillClosedCurve(Brush, {New Point(Size.Width, Size.Height / 2), New Point(Size.Width - Levels(5) / 100 * (Size.Width / 3), Size.Height * 0.75), New Point(Size.Width, Size.Height)}, FillMode.Alternate, 0.5)
                            Case 7
                            Case 8
                        End Select
                    End Using
                End Using
            End Using
            ' Cloning copies the bitmap so the result outlives the Using block that disposes
            ' Output. The caller then owns the returned image.
            Return Output.Clone
        End Using
    End Function
End Class
