Imports XRDB4
Imports XRDB4_Extras

Public Class ParserTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so Form, Parser and OutDir never carry over and
    ''' every test writes to its own fresh folder.
    ''' </summary>
    Private Form As frmXRDB4
    Private Parser As Parser
    Private OutDir As String = TempDir()

    ''' <summary>Parses as btnParse_Click does; a result other than Success is closed as the form closes it.</summary>
    Private Function Parse(ByVal NewFile As String, Optional ByVal OldFile As String = "", Optional ByVal Trace As Boolean = False) As Parser.ParserReturns
        ' Tests that need plugins loaded set Form through NewForm first; for the others a bare
        ' form is enough.
        If Form Is Nothing Then Form = New frmXRDB4
        ' An empty OldFile means there is no comparison, which plugins see as SkippedCompare True;
        ' PCMD reaches them as the CommandLine, "cmd" in the recorded Begin lines.
        NewData = NewFile : OldData = OldFile : ParsePath = OutDir : PCMD = "cmd"
        Parser = New Parser(Form.lblParseStatus, Form.pbParse, Form.cmbPri, Trace)
        ' Priority starts at Normal, so a later cmbPri at BelowNormal shows that the plugin's
        ' request took effect.
        Parser.ForcePriority(Threading.ThreadPriority.Normal)
        Dim R As Parser.ParserReturns = Parser.Parse()
        ' A successful parse is not closed here; every other result gets the same Close that the
        ' form gives it.
        If R <> Parser.ParserReturns.Success Then Parser.Close("closed")
        Return R
    End Function

    Private Function Recorder(Optional ByVal Setup As Action(Of Recorder) = Nothing) As Recorder
        Dim R As New Recorder
        ' Setup runs before the recorder becomes Main.Plugin, so its triggers are in place when
        ' the parse starts.
        If Setup IsNot Nothing Then Setup(R)
        Main.Plugin = R
        Return R
    End Function

    Private Function ItemFile(ByVal ParamArray Payloads As Byte()()) As String
        Dim Recs As New List(Of Tuple(Of Integer, Integer, Byte()))
        For i As Integer = 0 To Payloads.Length - 1
            ' Record IDs run from 1001 in payload order, and every call writes new.xrdb4,
            ' replacing the previous one.
            Recs.Add(Rec(RDB_ITEM, 1001 + i, Payloads(i)))
        Next
        Return WriteDataFile(Path.Combine(OutDir, "new.xrdb4"), "18.08.52", Recs.ToArray)
    End Function

    <Fact>
    Public Sub Parse_Job_Writes_The_SimpleSQL_Script()
        LastPlugin = SimpleSQL
        Form = NewForm()
        ' The name holds ChrW(252), which must reach the SQL unchanged, and Head adds the single
        ' attribute pair 54=12.
        Dim Item() As Byte = New Payload().Head("G" & ChrW(252) & "n", "It's a gun", 54, 12) _
            .Ints(22, 0).N3F1(1).Ints(6).N3F1(1).Ints(16, 200, 2) _
            .Ints(2, 14).N3F1(1).Ints(53045, 0, 0, 0, 1, 0, 2, 0, 79, 5).Bytes
        Dim File1 As String = ItemFile(Item)
        Assert.Equal(Parser.ParserReturns.Success, Parse(File1))
        Assert.Equal(1, TotalParsed)
        ' The script name carries the patch padded to 18.08.52.00.
        Dim Sql As String = File.ReadAllText(Path.Combine(OutDir, "XRDB4-SimpleSQL_v18.08.52.00.sql"))
        ' The apostrophe in the description is escaped with a backslash in the SQL.
        Assert.Contains("INSERT INTO `items` VALUES ('1001','0','G" & ChrW(252) & "n','It\'s a gun');", Sql)
        Assert.Contains("INSERT INTO `attributes` VALUES ('1001','0','54','12');", Sql)
        Assert.Contains("INSERT INTO `requirements` VALUES ('1001','0','1','0','1','19','16','2','200','999');", Sql)
        Assert.Contains("INSERT INTO `functions` VALUES ('1001','1','1','53045','2','1','0');", Sql)
        Assert.Contains("INSERT INTO `functionArgs` VALUES ('1001','1','2','5');", Sql)
        ' The script must end with COMMIT and a newline, showing it was written to the end.
        Assert.EndsWith("COMMIT;" & Environment.NewLine, Sql)
    End Sub

    <Fact>
    Public Sub SimpleSQL_With_An_Older_File_Aborts_And_Leaves_No_Script()
        LastPlugin = SimpleSQL
        Form = NewForm()
        Dim File1 As String = ItemFile(New Payload().Head("A", "").Bytes)
        Dim Old As String = WriteDataFile(Path.Combine(OutDir, "old.xrdb4"), "18.08.51")
        ' The older file holds no records, yet SimpleSQL still aborts because it has been given a
        ' file to compare with.
        Assert.Equal(Parser.ParserReturns.Aborted, Parse(File1, Old))
        Assert.StartsWith("This plugin requires a full parse.", Parser.AbortMsg)
        ' The abort leaves no .sql file in OutDir.
        Assert.Empty(Directory.GetFiles(OutDir, "*.sql"))
    End Sub

    <Fact>
    Public Sub The_SimpleSQL_Writer_Keeps_A_Closed_Script_And_Creates_Its_Database_Once()
        Dim FN As String = Path.Combine(OutDir, "writer.sql")
        ' The writer class is loaded from the plugin DLL by reflection and used late-bound through
        ' Object; its constructor gets the file name and False.
        Dim Writer As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(AppPath(), "Plugins", "XRDB4_SimpleSQL.dll")).GetType("XRDB4_SimpleSQL.Tables.SQL_Writter"), FN, False)
        Writer.Close(False)
        CType(Writer, IDisposable).Dispose()
        ' After Close(False) and Dispose, the file must still hold the CREATE DATABASE line.
        Assert.Contains("CREATE DATABASE IF NOT EXISTS `solrotec`;", File.ReadAllText(FN))
    End Sub

    <Fact>
    Public Sub Records_Are_Compared_With_The_Old_File()
        Dim R As Recorder = Recorder()
        ' Old holds records 1, 2 and 4; the new file keeps 1, changes 2's data from 02 to 03, adds
        ' 3 and drops 4.
        Dim Old As String = WriteDataFile(Path.Combine(OutDir, "old.xrdb4"), "18.08.51", Rec(7, 1, {1}), Rec(7, 2, {2}), Rec(7, 4, {4}))
        Dim File1 As String = WriteDataFile(Path.Combine(OutDir, "new.xrdb4"), "18.08.52", Rec(7, 1, {1}), Rec(7, 2, {3}), Rec(7, 3, {3}))
        Assert.Equal(Parser.ParserReturns.Success, Parse(File1, Old))
        ' Records come in the new file's order and are then followed by the removed ones with
        ' their old data; Other_Begin logs the type before the ID.
        Assert.Equal({"Begin 18.08.52.00 False cmd",
                      "Other_Begin 7 1 NoChange", "Other 01", "Other_End",
                      "Other_Begin 7 2 Changed", "Other 03", "Other_End",
                      "Other_Begin 7 3 Added", "Other 03", "Other_End",
                      "Other_Begin 7 4 Removed", "Other 04", "Other_End",
                      "End False"}, R.Calls)
        ' TotalParsed counts the removed record too: three from the new file plus one.
        Assert.Equal(4, TotalParsed)
        ' The plugin asked for BelowNormal; cmbPri lists Highest first.
        Assert.Equal(3, Form.cmbPri.SelectedIndex)
    End Sub

    <Fact>
    Public Sub Declined_Records_Get_No_Further_Calls()
        ' A declined record gets only its Begin call; the nano is flagged IsNano True, and both
        ' records are Added because there is no old file.
        Dim R As Recorder = Recorder(Sub(P) P.Accept = False)
        Dim File1 As String = WriteDataFile(Path.Combine(OutDir, "new.xrdb4"), "18.08.52", Rec(RDB_NANO, 5, New Payload().Head("N", "").Bytes), Rec(7, 1, {1}))
        Assert.Equal(Parser.ParserReturns.Success, Parse(File1))
        Assert.Equal({"Begin 18.08.52.00 True cmd", "ItemNano_Begin 5 True Added", "Other_Begin 7 1 Added", "End False"}, R.Calls)
    End Sub

    <Fact>
    Public Sub Items_Are_Handed_On_In_Order_With_Folded_Requirements_And_Every_Argument_Layout()
        Dim R As Recorder = Recorder()
        ' These are four Latin-1 bytes, the last a NUL; the expected arguments end at Hé, so the
        ' trailing NUL is not passed on.
        Dim Latin() As Byte = System.Text.Encoding.GetEncoding(28591).GetBytes("Hi" & ChrW(233) & ChrW(0))
        ' Head's attribute pairs 0=1 and 54=2 come back in order as 0=1,54=2.
        Dim Item() As Byte = New Payload().Head("Name", "Desc", 0, 1, 54, 2) _
            .Ints(14, 0).N3F1(1).Ints(6).N3F1(2).Ints(1, 2) _
            .Ints(2, 0).N3F1(6) _
            .Ints(53019, 0, 0, 0, 0, 0, 1, 0, 11) _
            .Ints(53012, 0, 0, 0, 0, 0, 1, 0, 21, 22) _
            .Ints(53014, 0, 0, 0, 0, 0, 1, 0, 31, 32, 33) _
            .Ints(53002, 0, 0, 0, 0, 0, 1, 0, 41, 42, 43, 44) _
            .Ints(53048, 0, 0, 0, 0, 0, 1, 0, Latin.Length).Raw(Latin) _
            .Ints(53045, 0, 0, 3, 0, 0, 26, 16, 5, 2, 7, 7, 0, 2, 3, 1, 0, 1, 2) _
            .Ints(4, 0).N3F1(2).Ints(12).N3F1(1).Ints(113, 50).Ints(13).N3F1(0) _
            .Ints(6, 0).N3F1(1).Ints(9, 9) _
            .Ints(20, 0).N3F1(1).Ints(6).N3F1(1).Ints(3) _
            .Ints(22, 0).N3F1(2).Ints(6).N3F1(7) _
            .Ints(0, 0, 26, 16, 5, 2, 0, 0, 4, 17, 5, 2, 0, 0, 42, 0, 0, 100, 18, 1, 22).Ints(8).N3F1(1).Ints(0, 0, 3).Bytes
        Assert.Equal(Parser.ParserReturns.Success, Parse(ItemFile(Item)))
        ' In every expected requirement list here, the last entry ends with ChildOp 999, as in
        ' actions 6 and 8 and in function 53045.
        Assert.Equal({"Begin 18.08.52.00 True cmd",
                      "ItemNano_Begin 1001 False Added",
                      "ItemNano Name|Desc|0=1,54=2",
                      "Action 6 26 16 2 5 4;19 17 2 5 42;100 18 22 1 999",
                      "Action 8 19 0 3 0 999",
                      "AttackDefense 1/0",
                      "Event 0 53019 1 0 0 [] (11);53012 1 0 0 [] (21,22);53014 1 0 0 [] (31,32,33);53002 1 0 0 [] (41,42,43,44);53048 1 0 0 [] (Hi" & ChrW(233) & ");53045 1 2 3 [26 16 2 5 999;19 7 0 7 999] (1,2)",
                      "Anim 6 1,2",
                      "Sound 6 3",
                      "ItemNano_End", "End False"}, R.Calls)
    End Sub

    <Theory>
    <InlineData(99, 0, "Unknown chunk 99")>
    <InlineData(2, 53999, "Unknown function 53999")>
    Public Sub A_Payload_That_Breaks_The_Format_Fails_With_A_Trace(ByVal Chunk As Integer, ByVal Func As Integer, ByVal Reason As String)
        Dim R As Recorder = Recorder()
        ' The second record carries either an unknown chunk number or an unknown function number.
        Dim Item() As Byte = New Payload().Head("Bad", "").Ints(Chunk, 0).N3F1(1).Ints(Func, 0, 0, 0, 0, 0, 1, 0).Bytes
        ' The old trace is deleted so that only this parse's trace can satisfy the checks.
        File.Delete(AppPath() & "XRDB4-DebugTrace.htm")
        ' A good record 1001 comes first, so the failure is tied to record 1002.
        Assert.Equal(Parser.ParserReturns.Failed, Parse(ItemFile(New Payload().Head("Good", "").Bytes, Item)))
        Dim Trace As String = File.ReadAllText(AppPath() & "XRDB4-DebugTrace.htm")
        Assert.Contains(Reason, Trace)
        Assert.Contains("Record ID: 1002", Trace)
        ' 42 61 64 are the Latin-1 bytes of the name "Bad", which shows that the trace holds the
        ' payload in hex.
        Assert.Contains("42 61 64", Trace)
        ' A failed parse still ends the plugin with Aborted True.
        Assert.Equal("End True", R.Calls.Last)
    End Sub

    <Fact>
    Public Sub A_Data_File_That_Ends_Before_Its_End_Record_Fails()
        Dim R As Recorder = Recorder()
        CurrentPatch = "18.08.52"
        Dim FN As String = Path.Combine(OutDir, "cut.xrdb4")
        Dim G As New gzbFile(FN, FileMode.Create, Compression.CompressionMode.Compress)
        G.WriteHeader()
        ' No end record is written before Close, so the file stops right after record 1.
        G.WriteRecord(New gzbFile.FileXRDB4Record With {.RecordType = 7, .RecordNum = 1, .RecordLen = 1, .RecordData = {1}})
        G.Close()
        ' Reaching the end of the data without the end record counts as a failure.
        Assert.Equal(Parser.ParserReturns.Failed, Parse(FN))
        Assert.Equal("End True", R.Calls.Last)
    End Sub

    <Fact>
    Public Sub The_Debug_Trace_Holds_Every_Step()
        Recorder()
        ' The 3 after chunk 2 shows up in the trace as Event 3.
        Dim Item() As Byte = New Payload().Head("Traced", "").Ints(2, 3).N3F1(1).Ints(53019, 0, 0, 0, 0, 0, 1, 0, 11).Bytes
        Assert.Equal(Parser.ParserReturns.Success, Parse(ItemFile(Item), Trace:=True))
        Dim Trace As String = File.ReadAllText(AppPath() & "XRDB4-DebugTrace.htm")
        Assert.Contains("Record Type 1000020, ID 1001", Trace)
        Assert.Contains("Name: Traced", Trace)
        Assert.Contains("Function 53019", Trace)
        Assert.Contains("Event 3: 1 functions", Trace)
    End Sub

    <Fact>
    Public Sub An_Abort_From_The_Plugin_Stops_After_That_Call()
        ' The trailing space makes the prefix match ItemNano but neither ItemNano_Begin nor
        ' ItemNano_End.
        Dim R As Recorder = Recorder(Sub(P) P.AbortOn = "ItemNano ")
        Assert.Equal(Parser.ParserReturns.Aborted, Parse(ItemFile(New Payload().Head("A", "").Bytes, New Payload().Head("B", "").Bytes)))
        ' The message comes from Recorder's Abort event, "stop at " plus the logged call; ItemNano
        ' A|| means name A, an empty description and no attributes.
        Assert.Equal("stop at ItemNano A||", Parser.AbortMsg)
        ' Record 1001 gets no calls after ItemNano, and record 1002 never begins.
        Assert.Equal({"Begin 18.08.52.00 True cmd", "ItemNano_Begin 1001 False Added", "ItemNano A||", "End True"}, R.Calls)
    End Sub

    <Fact>
    Public Sub A_Plugin_That_Throws_Crashes_The_Parse()
        Dim R As Recorder = Recorder(Sub(P) P.ThrowOn = "ItemNano_Begin")
        ' A plugin that throws gives Crashed, not Failed, and Parse_End still runs with True.
        Assert.Equal(Parser.ParserReturns.Crashed, Parse(ItemFile(New Payload().Head("A", "").Bytes)))
        Assert.Equal("End True", R.Calls.Last)
    End Sub
End Class
