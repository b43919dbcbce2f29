Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace ImageManipulation

    ''' <summary>
    ''' Reduces an image to an 8 bits-per-pixel indexed bitmap. Every pixel's colour goes into an
    ''' octree of maxColorBits levels; the deepest nodes are merged until at most maxColors leaves
    ''' remain, each leaf's average colour is a palette entry, and each pixel gets its leaf's entry.
    ''' Palette entries past the leaves are left fully transparent.
    ''' </summary>
    Public Class OctreeQuantizer
        ''' <summary>
        ''' Quantize merges nodes until the leaf count is at or below this value.
        ''' </summary>
        Private MaxColors As Integer
        ''' <summary>
        ''' Depth of the octree: nodes created at this level are leaves, and ChildIndex takes bit 7
        ''' - Level of each channel, so level 0 reads the top bit.
        ''' </summary>
        Private MaxColorBits As Integer
        Private Root As Node
        ''' <summary>
        ''' Current leaf count: raised when a leaf is created, lowered by Reduce by one less than
        ''' the number of children it merges.
        ''' </summary>
        Private Leaves As Integer
        ''' <summary>
        ''' One list per level of the non-leaf nodes not yet merged. Reduce takes the last node
        ''' added at the deepest non-empty level.
        ''' </summary>
        Private Reducible() As List(Of Node)

        ''' <summary>
        ''' Count is the number of pixels that reached the node, R, G and B are channel sums, and
        ''' Index is the palette entry that SetPalette assigns.
        ''' </summary>
        Private Class Node
            Public Children(7) As Node
            Public IsLeaf As Boolean
            Public Count, R, G, B As Long
            Public Index As Integer
        End Class

        Public Sub New(ByVal maxColors As Integer, ByVal maxColorBits As Integer)
            Me.MaxColors = maxColors
            Me.MaxColorBits = maxColorBits
        End Sub

        Public Function Quantize(ByVal source As Image) As Bitmap
            Dim W As Integer = source.Width, H As Integer = source.Height
            ' Every pixel is held as a 32-bit ARGB integer in row-major order, at y * W + x.
            Dim Pixels(W * H - 1) As Integer
            ' Drawing onto a 32bppArgb bitmap gives one known layout whatever the source format,
            ' so each row can be copied out as Int32 values.
            Using Src As New Bitmap(W, H, PixelFormat.Format32bppArgb)
                Using Gr As Graphics = Graphics.FromImage(Src)
                    Gr.DrawImage(source, New Rectangle(0, 0, W, H))
                End Using
                Dim Data As BitmapData = Src.LockBits(New Rectangle(0, 0, W, H), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                For y As Integer = 0 To H - 1
                    ' Stride can be larger than W * 4, so rows are copied one at a time from Scan0
                    ' + y * Stride.
                    Marshal.Copy(IntPtr.Add(Data.Scan0, y * Data.Stride), Pixels, y * W, W)
                Next
                Src.UnlockBits(Data)
            End Using

            Root = New Node
            Leaves = 0
            ' The tree state is rebuilt on each call, so one instance can quantize several images.
            ReDim Reducible(MaxColorBits)
            For i As Integer = 0 To MaxColorBits
                Reducible(i) = New List(Of Node)
            Next
            ' The root is listed at level 0, so it is the last node left to merge.
            Reducible(0).Add(Root)
            For Each P As Integer In Pixels
                Dim N As Node = Root, Level As Integer = 0
                Do Until N.IsLeaf
                    Dim C As Integer = ChildIndex(P, Level)
                    If N.Children(C) Is Nothing Then
                        N.Children(C) = New Node With {.IsLeaf = (Level + 1 = MaxColorBits)}
                        If N.Children(C).IsLeaf Then Leaves += 1 Else Reducible(Level + 1).Add(N.Children(C))
                    End If
                    N = N.Children(C) : Level += 1
                Loop
                ' Only the leaf gathers colour. The masks drop the alpha byte, so transparency
                ' does not affect which leaf or average a pixel gets.
                N.Count += 1 : N.R += (P >> 16) And &HFF : N.G += (P >> 8) And &HFF : N.B += P And &HFF
            Next
            ' Reducing a node with a single child lowers Leaves by 0, so the loop may need several
            ' passes before the count falls.
            Do While Leaves > MaxColors
                Reduce()
            Loop

            Dim Out As New Bitmap(W, H, PixelFormat.Format8bppIndexed)
            Dim Pal As ColorPalette = Out.Palette
            ' Every entry starts fully transparent, so entries past the last leaf stay that way.
            For i As Integer = 0 To Pal.Entries.Length - 1
                Pal.Entries(i) = Color.FromArgb(0, 0, 0, 0)
            Next
            Dim Count As Integer = 0
            ' Leaves are numbered depth first in child order 0 to 7, starting from 0.
            SetPalette(Root, Pal, Count)
            ' The Palette getter returns a copy, so the edited palette has to be assigned back to
            ' take effect.
            Out.Palette = Pal

            Dim OutData As BitmapData = Out.LockBits(New Rectangle(0, 0, W, H), ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed)
            Dim Row(W - 1) As Byte
            For y As Integer = 0 To H - 1
                For x As Integer = 0 To W - 1
                    ' Each pixel follows the same child path it built while being inserted.
                    ' Reduction only shortens paths, so every child on the path exists and the
                    ' walk ends at a leaf.
                    Dim N As Node = Root, Level As Integer = 0
                    Do Until N.IsLeaf
                        N = N.Children(ChildIndex(Pixels(y * W + x), Level)) : Level += 1
                    Loop
                    Row(x) = CByte(N.Index)
                Next
                Marshal.Copy(Row, 0, IntPtr.Add(OutData.Scan0, y * OutData.Stride), W)
            Next
            Out.UnlockBits(OutData)
            Return Out
        End Function

        ''' <summary>The child for a colour at a level: one bit each of red, green and blue.</summary>
        Private Function ChildIndex(ByVal P As Integer, ByVal Level As Integer) As Integer
            ' Worked example: for R=255, G=128, B=0 at level 0 (Shift 7), the R bit gives 4, the G
            ' bit gives 2 and the B bit gives 0, so the child is 6. At level 1, G's bit 6 is 0, so
            ' the child is 4.
            Dim Shift As Integer = 7 - Level
            Return (((P >> (16 + Shift)) And 1) << 2) Or (((P >> (8 + Shift)) And 1) << 1) Or ((P >> Shift) And 1)
        End Function

        ''' <summary>Merges the children of the deepest reducible node into it.</summary>
        Private Sub Reduce()
            ' Reducible(MaxColorBits) never gets entries, because nodes at that depth are leaves.
            ' The search therefore starts there and moves up.
            Dim Level As Integer = MaxColorBits
            Do While Reducible(Level).Count = 0
                Level -= 1
            Loop
            ' Any deeper level is already empty, so all children of this node are leaves, and
            ' summing them keeps every pixel in exactly one leaf.
            Dim N As Node = Reducible(Level)(Reducible(Level).Count - 1)
            Reducible(Level).RemoveAt(Reducible(Level).Count - 1)
            Dim Merged As Integer = 0
            For i As Integer = 0 To 7
                Dim C As Node = N.Children(i)
                If C Is Nothing Then Continue For
                N.Count += C.Count : N.R += C.R : N.G += C.G : N.B += C.B
                N.Children(i) = Nothing
                Merged += 1
            Next
            N.IsLeaf = True
            ' Worked example: merging 3 leaf children leaves 1 leaf in their place, so Leaves
            ' drops by 2.
            Leaves -= Merged - 1
        End Sub

        ''' <summary>
        ''' Count is passed ByRef and carries the next free palette index through the whole
        ''' recursion.
        ''' </summary>
        Private Sub SetPalette(ByVal N As Node, ByVal Pal As ColorPalette, ByRef Count As Integer)
            If N.IsLeaf Then
                N.Index = Count
                ' The averages use integer division, so sums of R=511 over 2 pixels give 255. The
                ' Count guard avoids dividing by zero.
                If N.Count > 0 Then Pal.Entries(Count) = Color.FromArgb(255, CInt(N.R \ N.Count), CInt(N.G \ N.Count), CInt(N.B \ N.Count))
                Count += 1
                Return
            End If
            For Each C As Node In N.Children
                If C IsNot Nothing Then SetPalette(C, Pal, Count)
            Next
        End Sub
    End Class

End Namespace
