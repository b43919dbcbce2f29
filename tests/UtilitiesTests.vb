Imports SOLROTEC.Utilities
Imports SOLROTEC.Utilities.ImageManipulation

''' <summary>
''' Tests the SOLROTEC.Utilities helpers on small inputs built in code: bitmaps come from Picture,
''' and record files come from Records or Payload.
''' </summary>
Public Class UtilitiesTests
    Private Shared Function Picture(ByVal W As Integer, ByVal H As Integer, ByVal Pixel As Func(Of Integer, Integer, Color)) As Bitmap
        Dim B As New Bitmap(W, H)
        For y As Integer = 0 To H - 1
            For x As Integer = 0 To W - 1
                B.SetPixel(x, y, Pixel(x, y))
            Next
        Next
        Return B
    End Function

    <Fact>
    Public Sub The_Quantizer_Keeps_Few_Colours_Exact_And_Caps_Many()
        Dim Few() As Color = {Color.FromArgb(255, 0, 255), Color.FromArgb(10, 200, 30), Color.FromArgb(1, 2, 3)}
        Dim Src As Bitmap = Picture(9, 4, Function(x, y) Few(x Mod 3))
        ' With room for 255 colours, the three source colours survive, so every pixel in row 3
        ' maps back to its exact colour.
        Dim Q As Bitmap = New OctreeQuantizer(255, 8).Quantize(Src)
        Assert.Equal(Imaging.PixelFormat.Format8bppIndexed, Q.PixelFormat)
        For x As Integer = 0 To 8
            Assert.Equal(Few(x Mod 3).ToArgb, Q.GetPixel(x, 3).ToArgb)
        Next
        ' The channels climb in steps of 4, 4 and 2, up to (252, 252, 252) at x = y = 63. That
        ' gives far more colours than the cap of 16, so only the number of opaque entries is
        ' bounded.
        Dim Many As Bitmap = Picture(64, 64, Function(x, y) Color.FromArgb(x * 4, y * 4, (x + y) * 2))
        Dim Pal As Imaging.ColorPalette = New OctreeQuantizer(16, 6).Quantize(Many).Palette
        Assert.InRange(Pal.Entries.Count(Function(C) C.A = 255), 2, 16)
    End Sub

    <Fact>
    Public Sub Transparent_GIFs_Clear_The_Palette_Entries_Within_The_Tolerance()
        Dim Colours() As Color = {Color.FromArgb(255, 0, 255), Color.FromArgb(250, 5, 250), Color.Red}
        ' Cleared keys on (R, 0, 255) with the given tolerance and counts how many of the first
        ' three palette entries come back with alpha 0.
        Dim Cleared = Function(R As Integer, Tolerance As Integer) New GifTool().ReturnTransparantGIF(Picture(3, 1, Function(x, y) Colours(x)), R, 0, 255, Tolerance).Palette.Entries.Take(3).Count(Function(C) C.A = 0)
        Assert.Equal(1, Cleared(255, 0))
        ' Tolerance 10 also clears (250, 5, 250), which is 5 off on each channel, while red stays
        ' opaque; a red key of 256 matches nothing.
        Assert.Equal(2, Cleared(255, 10))
        Assert.Equal(0, Cleared(256, 10))
    End Sub

    <Fact>
    Public Sub Lookup_Names_Codes_With_Fallbacks()
        Dim L As New Lookup
        ' Unknown codes fall back to a prefix plus the number, except OpName, which answers Not
        ' Set for 999.
        Assert.Equal({"Level", "Attr_99999", "Func_1", "Modify", "On_6", "Op_1234", "Not Set", "Target_99", "Action_50"},
                     {L.AttributeName(54), L.AttributeName(99999), L.FuncName(1), L.FuncName(53045), L.OnName(6), L.OpName(1234), L.OpName(999), L.TargetName(99), L.ActionName(50)})
        Assert.Equal({54, -1, 0}, {L.AttributeNum("Level/NCUCost"), L.AttributeNum("Level"), L.AttributeNum("Flags")})
        ' Attribute 224 is read as flags: 5 has two named bits, and the unnamed bit 16 becomes
        ' Feature_16. The other values come back as plain numbers.
        Assert.Equal({"PVP, Moving", "Feature_16", "0", "2147483648", "5", "77"},
                     {L.AttributeValue(224, 5), L.AttributeValue(224, 65536), L.AttributeValue(224, 0), L.AttributeValue(224, 2147483648L), L.AttributeValue(47, 5), L.AttributeValue(1, 77)})
        Assert.Equal("ProjectileAC", L.AttributeValue(339, 90))
        Assert.Equal({"Dry Wastes", "Wartorn Valley"}, {L.AttributeValue(471, Integer.MinValue), L.AttributeValue(472, Integer.MinValue)})
        Assert.Null(L.NanoFlagName(9))
    End Sub

    <Fact>
    Public Sub CheckBit_Reads_Bit_31_Of_A_Long()
        Dim M As New Misc
        ' 2147483648 is 2 to the 31st, so only bit 31 is set, and 4 is binary 100, so bit 2 is
        ' set.
        Assert.True(M.CheckBit(2147483648L, 31))
        Assert.False(M.CheckBit(2147483647L, 31))
        Assert.False(M.CheckBit(-1, 32))
        Assert.True(M.CheckBit(4, 2))
    End Sub

    ''' <summary>A file of records: 4 skipped bytes, Int32 name, Int32 size, payload.</summary>
    Private Shared Function Records(ByVal ParamArray Recs() As Tuple(Of Integer, Byte())) As String
        Dim P As New Payload
        For Each R As Tuple(Of Integer, Byte()) In Recs
            ' Ints writes the 4 skipped bytes as 0, then the record name and the payload size, and
            ' Raw appends the payload.
            P.Ints(0, R.Item1, R.Item2.Length).Raw(R.Item2)
        Next
        Dim FN As String = Path.Combine(TempDir(), "records.bin")
        File.WriteAllBytes(FN, P.Bytes)
        Return FN
    End Function

    <Fact>
    Public Sub SplitImages_Saves_JFIF_And_PNG_Payloads()
        Dim Jpeg() As Byte = {&HFF, &HD8, &HFF, &HE0, 0, 16, &H4A, &H46, &H49, &H46, 0, 1}
        Dim Png() As Byte = {&H89, &H50, &H4E, &H47, 13, 10, 26, 10, 0, 0, 0, 0}
        ' Each payload has 12 zero bytes before the image bytes. The saved files hold only the
        ' image bytes and are named by record name.
        Dim FN As String = Records(Tuple.Create(10, New Byte(11) {}.Concat(Jpeg).ToArray), Tuple.Create(11, New Byte(11) {}.Concat(Png).ToArray))
        Dim Out As String = TempDir() & Path.DirectorySeparatorChar
        Call New RDBInterface().SplitImages(FN, Out)
        Assert.Equal(Jpeg, File.ReadAllBytes(Out & "10.jfif"))
        Assert.Equal(Png, File.ReadAllBytes(Out & "11.png"))
    End Sub

    <Fact>
    Public Sub RipMeshes_Writes_A_Line_Per_Marker_And_Realigns_After_A_Payload()
        Dim Marker() As Byte = {&H54, &H69, 15, 0}
        ' The record is 22 bytes: one byte, the marker, 13 zero bytes, then the Int32 77, which
        ' starts 13 bytes past the marker's end.
        Dim Whole As Byte() = New Byte() {9}.Concat(Marker).Concat(New Byte(12) {}).Concat(BitConverter.GetBytes(77)).ToArray
        ' The first payload ends right after its marker, so its value is read from the next record.
        Dim FN As String = Records(Tuple.Create(1, Marker), Tuple.Create(2, Whole), Tuple.Create(3, Whole))
        Dim Out As String = Path.Combine(TempDir(), "meshes.txt")
        Call New RDBInterface().RipMeshes(FN, Out)
        Dim Lines() As String = File.ReadAllLines(Out)
        Assert.Equal({"2,77", "3,77"}, Lines.Skip(1))
        Assert.StartsWith("1,", Lines(0))
    End Sub

    <Fact>
    Public Sub RipPerks_Groups_Lines_And_Keeps_The_First_Of_Each_Perk()
        Dim P As New Payload
        For Each R As Integer() In {({102, 3, 101}), ({100, 1, 0}), ({101, 2, 100}), ({100, 9, 0})}
            ' Each record is 16 skipped bytes followed by eight Int32 values: perk ID, 0, item ID,
            ' required perk, then 5, 6, 7 and 8. The output puts 6 under ProfReq and 5 under
            ' ExtReq.
            P.Raw(New Byte(15) {}).Ints(R(0), 0, R(1), R(2), 5, 6, 7, 8)
        Next
        Dim FN As String = Path.Combine(TempDir(), "perks.bin"), Out As String = FN & ".txt"
        File.WriteAllBytes(FN, P.Bytes)
        Call New RDBInterface().RipPerks(FN, Out)
        Assert.Equal({"PerkID" & vbTab & "ItemID" & vbTab & "ReqID" & vbTab & "LineID" & vbTab & "LinePos" & vbTab & "ProfReq" & vbTab & "ExtReq" & vbTab & "Special" & vbTab & "Cost",
                      "100	1	0	100	1	6	5	7	8", "101	2	100	100	2	6	5	7	8", "102	3	101	102	1	6	5	7	8"}, File.ReadAllLines(Out))
    End Sub
End Class
