Imports XRDB4

Public Class ExtractTests
    ''' <summary>
    ''' Record lines for AOInstall.exe that follow Install's two leading lines; the tests below
    ''' expect items 1001 and 1002, nano 2001 and one record of type 1010008, which makes four
    ''' records in all.
    ''' </summary>
    Private Shared ReadOnly Spec() As String = {
        "item 1001", "attr 54 5", "name Gun", "desc A gun.", "event 14", "func 53045 1 0 2", "arg 54", "arg 5",
        "item 1002", "name Stone",
        "nano 2001", "name Heal", "event 0", "func 53002 1 0 2", "arg 27", "arg 1", "arg 2", "arg 0",
        "record 1010008 3001 0102030405"}
    ''' <summary>
    ''' Extra fills the second line of records.txt; the split test passes "split N" there and the
    ''' other tests keep the default.
    ''' </summary>
    Private Shared Function Install(ByVal Version As String, Optional ByVal Extra As String = "# none") As String
        Return MakeAOInstall({"version " & Version, Extra}.Concat(Spec).ToArray)
    End Function

    ''' <summary>Extracts the given types through XTrees as btnExtract_Click does and reads the file back.</summary>
    Private Shared Function Extract(ByVal AO As String, ByVal Decode As Boolean) As List(Of gzbFile.FileXRDB4Record)
        ' Each call points the shared paths at a fresh temporary folder, so the Single below finds
        ' exactly this extraction's file and fails if there is none or more than one.
        AOPath = AO : ExtractPath = TempDir() : LastPlugin = SimpleSQL
        CurrentPatch = PatchVersion(".")
        Dim X As New XTrees(New ProgressBar)
        ' Type 1010008 is exported with Decode False, whatever the caller asks for items and
        ' nanos.
        X.Export(RDB_ITEM, Decode) : X.Export(RDB_NANO, Decode) : X.Export(1010008, False)
        X.Dispose()
        Return ReadDataFile(Directory.GetFiles(ExtractPath, "*.xrdb4").Single)
    End Function

    ''' <summary>Runs the Extract button as a batch job does (no closing message box).</summary>
    Private Shared Function ExtractJob(ByVal Version As String, Optional ByVal Uncheck As Integer = -1) As frmXRDB4
        ' The default Uncheck of -1 leaves every row of lvExtractTypes checked.
        AOPath = Install(Version) : ExtractPath = TempDir() : LastPlugin = SimpleSQL
        Dim F As frmXRDB4 = NewForm()
        If Uncheck >= 0 Then F.lvExtractTypes.Items(Uncheck).Checked = False
        ' JobExtract is shared program state, so it is reset in Finally; a click that throws then
        ' cannot leave later tests, which share Main's fields, in job mode.
        JobExtract = True
        Try
            F.btnExtract_Click(Nothing, Nothing)
        Finally
            JobExtract = False
        End Try
        Return F
    End Function

    <Fact>
    Public Sub Extract_Job_Writes_The_Checked_Types_And_Shows_Their_Counts()
        Dim F As frmXRDB4 = ExtractJob("18.08.52_EP1")
        ' Column 3 holds the record counts: two items (1001 and 1002) and one nano (2001).
        Assert.Equal("2", F.lvExtractTypes.Items(0).SubItems(3).Text)
        Assert.Equal("1", F.lvExtractTypes.Items(1).SubItems(3).Text)
        ' The version's dots become dashes with 00 appended, and the _EP1 suffix does not reach
        ' the file name.
        Dim FileName As String = Path.Combine(ExtractPath, "XRDB4_SimpleSQL-XRDB4_SimpleSQL_18-08-52-00.xrdb4")
        Dim Recs As List(Of gzbFile.FileXRDB4Record) = ReadDataFile(FileName)
        ' Only the checked types appear, so the job does not write the 1010008 record from the
        ' spec.
        Assert.Equal({"1000020:1001", "1000020:1002", "1040005:2001"}, Recs.Select(Function(R) R.RecordType & ":" & R.RecordNum))
        ' Item 1002 has only a name, so its payload is exactly Head("Stone", ""), 37 bytes: 16
        ' zeros, the 4-byte count, 8 zeros, two Int16 lengths and five text bytes.
        Assert.Equal(New Payload().Head("Stone", "").Bytes, Recs(1).RecordData)
        Assert.Contains(F.lbParseNew.Items.Cast(Of String), Function(L) L.EndsWith(vbTab & FileName))
    End Sub

    <Fact>
    Public Sub Unchecked_Types_Are_Left_Out()
        Dim F As frmXRDB4 = ExtractJob("18.08.52", Uncheck:=0)
        ' Unchecking row 0, the items, leaves only nano 2001 in the file, and the unchecked row
        ' shows image 1.
        Assert.Equal(1, F.lvExtractTypes.Items(0).ImageIndex)
        Assert.Equal({2001}, ReadDataFile(Directory.GetFiles(ExtractPath).Single).Select(Function(R) R.RecordNum))
    End Sub

    <Fact>
    Public Sub Records_Read_The_Same_Across_Split_Dat_Files()
        Dim Whole As List(Of gzbFile.FileXRDB4Record) = Extract(Install("18.08.52"), False)
        ' The data space starts with a 64-byte header, each record with a 34-byte one. The first
        ' size puts the first payload across the split, the second the next record's header.
        Dim FirstEnd As Integer = 64 + 34 + Whole(0).RecordLen
        For Each Size As Integer In {FirstEnd - 5, FirstEnd + 10}
            Dim Split As List(Of gzbFile.FileXRDB4Record) = Extract(Install("18.08.52", "split " & Size), False)
            Assert.Equal(Whole.Select(Function(R) BitConverter.ToString(R.RecordData)), Split.Select(Function(R) BitConverter.ToString(R.RecordData)))
        Next
    End Sub

    <Fact>
    Public Sub Old_Patches_Are_Decoded()
        Dim Plain As List(Of gzbFile.FileXRDB4Record) = Extract(Install("18.08.52"), False)
        ' 14.02.00 is extracted with Decode True; after decoding, its records must match the
        ' 18.08.52 extraction byte for byte and CRC for CRC.
        Dim Old As List(Of gzbFile.FileXRDB4Record) = Extract(Install("14.02.00"), True)
        Assert.Equal(Plain.Select(Function(R) BitConverter.ToString(R.RecordData) & R.RecordCRC), Old.Select(Function(R) BitConverter.ToString(R.RecordData) & R.RecordCRC))
        ' Four records: two items, one nano and the 1010008 record.
        Assert.Equal(4, Old.Count)
    End Sub

    <Fact>
    Public Sub The_File_Ends_With_The_End_Record()
        Extract(Install("18.08.52"), False)
        Using G As New Compression.GZipStream(File.OpenRead(Directory.GetFiles(ExtractPath).Single), Compression.CompressionMode.Decompress), MS As New MemoryStream
            G.CopyTo(MS)
            Dim B() As Byte = MS.ToArray
            ' The decompressed file must end with this Int32 followed by 20 zero bytes.
            Assert.Equal(&HDEADF00D, BitConverter.ToInt32(B, B.Length - 24))
            Assert.All(B.Skip(B.Length - 20), Sub(V) Assert.Equal(0, V))
        End Using
    End Sub
End Class
