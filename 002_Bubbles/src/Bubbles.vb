' Renders one frame of bubble outlines driven by per-channel level values, keeping the bubbles
' between calls in BubbleList. Each channel owns one growing bubble that grows while its level
' rises. When the level falls, that bubble is detached to shrink away, and a fresh bubble for the
' channel starts at a random point from CreateBubble. Draw updates every bubble, removes spent
' ones, then paints the rest on a transparent bitmap. Levels needs an entry for every channel
' index.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Collections


Partial Public Class Bubbles
    ''' <summary>
    ''' Holds BubbleData values across Draw calls; it is filled only while empty, so the first call
    ''' fixes the channel count.
    ''' </summary>
    Private BubbleList As ArrayList
    Public Sub New()
        BubbleList = New ArrayList
    End Sub
    Private Structure BubbleData
        Dim Location As Point
        Dim Color As Color
        Dim Mass As Integer
        Dim LastLevel As Double
        Dim Growing As Boolean
        Dim Channel As Integer
    End Structure
    Public Function Draw(ByVal Channels As Integer, ByVal Levels() As Double, ByVal Size As Size) As Image
        Using Image As New Bitmap(Size.Width, Size.Height)
            ' MassStep is both the grow and shrink step: 500x500 gives 500/50 = 10. Below about
            ' 25x25 it rounds to 0, so bubbles stop changing size and are never removed.
            Dim MassStep As Integer = Math.Sqrt(Size.Width * Size.Height) / 50
            If BubbleList.Count = 0 Then
                For i As Integer = 0 To Channels - 1
                    BubbleList.Add(CreateBubble(i, Levels(i), Size))
                Next
            End If
            Dim Bubble As BubbleData
            ' The end bound is read once, so bubbles appended inside this loop are not updated
            ' until the next call.
            For i As Integer = 0 To BubbleList.Count - 1
                Bubble = BubbleList(i)
                If Bubble.Growing Then
                    If Bubble.LastLevel < Levels(Bubble.Channel) Then
                        If Bubble.Growing Then
                            Bubble.Mass += MassStep
                            ' Each growth step picks a random tint from pale blue up to white.
                            Dim C As Integer = Int(Rnd() * 128) + 128
                            Bubble.Color = Color.FromArgb(255, C, C, 255)
                        End If
                        Bubble.Growing = True
                    ElseIf Bubble.LastLevel > Levels(Bubble.Channel) Then
                        If Bubble.Growing Then
                            BubbleList.Add(CreateBubble(Bubble.Channel, Levels(Bubble.Channel), Size))
                            ' Channel -1 detaches this bubble; the new bubble takes over the
                            ' channel, so each channel keeps one growing bubble.
                            Bubble.Channel = -1
                        End If
                        Bubble.Growing = False
                    End If
                    If Bubble.Channel > -1 Then
                        Bubble.LastLevel = Levels(Bubble.Channel)
                    End If
                Else
                    ' Shrinking can overshoot: mass 5 with step 10 becomes -5, then 0 on the next
                    ' call, and the bubble is removed.
                    If Bubble.Mass > 1 Then
                        Bubble.Mass -= MassStep
                    Else
                        Bubble.Mass = 0
                    End If
                End If
                ' BubbleData is a structure, so Bubble is a copy; without this write-back the
                ' changes are lost.
                BubbleList(i) = Bubble
            Next

            For i As Integer = BubbleList.Count - 1 To 0 Step -1
                If BubbleList(i).Mass = 0 And Not BubbleList(i).Growing Then
                    BubbleList.RemoveAt(i)
                End If
            Next

            Using g As Graphics = Graphics.FromImage(Image)
                g.Clear(Color.Transparent)
                For i As Integer = 0 To BubbleList.Count - 1
                    Bubble = BubbleList(i)
                    If Bubble.Mass > 1 Then
                        Using br As New SolidBrush(Bubble.Color)
                            Using pen As New Pen(br)
                                ' Mass is the diameter, so subtracting half of it centres the
                                ' ellipse on Location.
                                g.DrawEllipse(pen, CInt(Bubble.Location.X - (Bubble.Mass / 2)), CInt(Bubble.Location.Y - (Bubble.Mass / 2)), Bubble.Mass, Bubble.Mass)
                            End Using
                        End Using
                    End If
                Next
            End Using
            ' The bitmap is disposed when its Using block ends, so a copy is returned.
            Draw = Image.Clone()
        End Using
    End Function
    Private Function CreateBubble(ByVal Channel As Integer, ByVal Level As Double, ByVal Size As Size) As BubbleData
        ' A new bubble starts growing with no mass, somewhere inside the picture.
        Dim Bubble As New BubbleData
        Bubble.Channel = Channel
        Bubble.LastLevel = Level
        Bubble.Growing = True
        Bubble.Mass = 0
        Bubble.Location = New Point(Int(Rnd() * Size.Width), Int(Rnd() * Size.Height))
        Return Bubble
    End Function
End Class
