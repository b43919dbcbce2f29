Imports System.IO
Imports System.Text
Imports System.Threading
Imports XRDB4_Extras

''' <summary>
''' Reads the new data file, and the old one unless the compare is skipped, and hands every record
''' to the selected plugin. The work runs on its own thread; Parse keeps the form alive and shows
''' status, progress and priority until the work ends. No control is touched from the work thread.
''' </summary>
Public Class Parser
    ''' <summary>
    ''' Result stays Parsing while the worker runs. Parse returns whatever value the worker leaves
    ''' in it.
    ''' </summary>
    Public Enum ParserReturns
        Parsing
        Success
        Aborted
        Crashed
        Failed
    End Enum

    ''' <summary>
    ''' Set by ForceAbort from either the caller or the plugin's Abort event.
    ''' </summary>
    Public AbortMsg As String = ""

    Private lblStatus As Label
    Private pbProgress As ProgressBar
    Private cmbPriority As ComboBox
    Private DebugTrace As Boolean
    Private Worker As Thread
    ''' <summary>
    ''' Written only by the worker thread. Parse reads it after the thread has stopped.
    ''' </summary>
    Private Result As ParserReturns = ParserReturns.Parsing
    ''' <summary>
    ''' Kept so that ShowState can mirror it in cmbPriority and a later Parse can start the worker
    ''' with it.
    ''' </summary>
    Private Priority As ThreadPriority = ThreadPriority.Normal
    ''' <summary>
    ''' Set from the UI thread or a plugin event. The worker checks it only when a plugin call
    ''' returns, in CallPlugin.
    ''' </summary>
    Private AbortRequested As Boolean
    ''' <summary>
    ''' True only while a plugin call runs, so Work's exception filter can tell a plugin crash from
    ''' a data error.
    ''' </summary>
    Private InPlugin As Boolean
    ''' <summary>
    ''' Status and Progress are written by the worker and copied to the controls by ShowState on the
    ''' UI thread.
    ''' </summary>
    Private Status As String = ""
    Private Progress As Integer
    Private NewGZB, OldGZB As gzbFile
    Private TraceFile As StreamWriter
    ''' <summary>
    ''' Holds the trace lines of one record. It is cleared at the start of each record.
    ''' </summary>
    Private Steps As New StringBuilder
    ''' <summary>
    ''' Code page 28591 maps every byte to exactly one character, so names and descriptions decode
    ''' without failures.
    ''' </summary>
    Private Latin1 As Encoding = Encoding.GetEncoding(28591)

    ''' <summary>
    ''' Thrown by CallPlugin to leave the nested record loops and reach Work's Aborted handler.
    ''' </summary>
    Private Class AbortFault
        Inherits Exception
    End Class

    Public Sub New(ByVal Status As Label, ByVal Progress As ProgressBar, ByVal Priority As ComboBox, ByVal DebugTrace As Boolean)
        lblStatus = Status
        pbProgress = Progress
        cmbPriority = Priority
        Me.DebugTrace = DebugTrace
    End Sub

    Public Function Parse() As ParserReturns
        ' Reset for each parse and raised once for every record that reaches its Begin call.
        TotalParsed = 0
        ' The handlers are attached before the thread starts, so an abort raised during
        ' Parse_Begin is caught.
        AddHandler Plugin.Abort, AddressOf Plugin_Abort
        AddHandler Plugin.ChangePriority, AddressOf Plugin_ChangePriority
        Worker = New Thread(AddressOf Work)
        Worker.IsBackground = True
        Worker.Priority = Priority
        Worker.Start()
        ' Join(20) waits at most 20 ms, so the form keeps processing messages and the status
        ' display updates about fifty times a second.
        Do While Worker.IsAlive
            ShowState()
            DoEvents()
            Worker.Join(20)
        Loop
        ' One last update after the worker ends shows its final status and progress.
        ShowState()
        ' After this, the plugin's events no longer reach this instance.
        RemoveHandler Plugin.Abort, AddressOf Plugin_Abort
        RemoveHandler Plugin.ChangePriority, AddressOf Plugin_ChangePriority
        Return Result
    End Function

    Private Sub ShowState()
        lblStatus.Text = Status
        pbProgress.Value = Progress
        ' ThreadPriority runs from Lowest=0 to Highest=4, so the box lists Highest first; for
        ' example, Normal (2) maps to item 2 and AboveNormal (3) to item 1. The index is set only
        ' when it differs.
        If cmbPriority.SelectedIndex <> 4 - Priority Then cmbPriority.SelectedIndex = 4 - Priority
    End Sub

    ''' <summary>
    ''' This only sets a flag. Decoding goes on until the next plugin call returns, and then the
    ''' parse stops as Aborted.
    ''' </summary>
    Public Sub ForceAbort(ByVal Msg As String)
        AbortMsg = Msg
        AbortRequested = True
    End Sub

    ''' <summary>
    ''' When no worker is running, the value takes effect at the next Parse.
    ''' </summary>
    Public Sub ForcePriority(ByVal Priority As ThreadPriority)
        Me.Priority = Priority
        If Worker IsNot Nothing AndAlso Worker.IsAlive Then Worker.Priority = Priority
    End Sub

    ''' <summary>Ends an Aborted, Crashed or Failed parse: the plugin gets Parse_End(True).</summary>
    Public Sub Close(ByVal Msg As String)
        ' Exceptions from Parse_End are swallowed, so the trace and files still get closed.
        Try
            Plugin.Parse_End(True)
        Catch ex As Exception
        End Try
        WriteTrace("<h2>" & Msg & "</h2>")
        ' Work closes its files only on success. After any other result the caller must call Close
        ' to release them.
        CloseFiles()
    End Sub

    Private Sub Plugin_Abort(ByVal Message As String)
        ForceAbort(Message)
    End Sub

    Private Sub Plugin_ChangePriority(ByVal Priority As ThreadPriority)
        ForcePriority(Priority)
    End Sub

    Private Sub Work()
        Dim R As gzbFile.FileXRDB4Record = Nothing
        ' Position of the current record, used only in trace and failure reports. It starts at 16
        ' and grows by 24 + RecordLen, so a 100-byte first record puts the second at 140.
        Dim Offset As Long = 16
        Try
            ' The trace is opened before anything is read, so a failure while opening the files
            ' can still be written to it.
            If DebugTrace Then OpenTrace()
            NewGZB = New gzbFile(NewData, FileMode.Open, Compression.CompressionMode.Decompress)
            Dim H As gzbFile.FileXRDB4Header = NewGZB.ReadHeader()
            ' Keys have the form type:number, for example 1000020:1001.
            Dim OldCRC As New Dictionary(Of String, ULong)
            ' The whole old file is read for its CRCs and closed before the plugin hears of any
            ' record.
            If OldData <> "" Then
                OldGZB = New gzbFile(OldData, FileMode.Open, Compression.CompressionMode.Decompress)
                OldGZB.ReadHeader()
                R = OldGZB.ReadRecord()
                Do Until IsEnd(R)
                    OldCRC(R.RecordType & ":" & R.RecordNum) = R.RecordCRC
                    R = OldGZB.ReadRecord()
                Loop
                ' Closed now and opened again later, so the pass for removed records reads from
                ' the first record.
                OldGZB.Close() : OldGZB = Nothing
            End If
            ' Parse_Begin runs through CallPlugin, so an abort raised inside it stops the parse
            ' before any record is handed over.
            CallPlugin(Sub() Plugin.Parse_Begin(ParsePath, pvStr(H.FileVer), OldData = "", PCMD))

            Dim Seen As New HashSet(Of String)
            R = NewGZB.ReadRecord()
            Do Until IsEnd(R)
                Dim Key As String = R.RecordType & ":" & R.RecordNum
                ' A key missing from the old file means Added. A matching CRC means NoChange; any
                ' other CRC means Changed.
                Dim State As XRDB4_Extras.Plugin.ChangeStates = XRDB4_Extras.Plugin.ChangeStates.Added
                If OldCRC.ContainsKey(Key) Then
                    State = IIf(OldCRC(Key) = R.RecordCRC, XRDB4_Extras.Plugin.ChangeStates.NoChange, XRDB4_Extras.Plugin.ChangeStates.Changed)
                End If
                ' Keys from the new file are collected so the second pass over the old file can
                ' find the removed records.
                Seen.Add(Key)
                Progress = ProgressValue(NewGZB.Position, NewGZB.Length)
                ParseRecord(R, State, Offset)
                ' Offset is advanced before the next read, so a failure is reported at the offset
                ' of the record that failed.
                Offset += 24 + R.RecordLen
                R = NewGZB.ReadRecord()
            Loop

            ' Records only in the old file come last, parsed from the old file's payload.
            If OldData <> "" Then
                OldGZB = New gzbFile(OldData, FileMode.Open, Compression.CompressionMode.Decompress)
                OldGZB.ReadHeader()
                Offset = 16
                R = OldGZB.ReadRecord()
                Do Until IsEnd(R)
                    ' Only keys missing from the new file are handed over, marked Removed and
                    ' decoded from the old file's payload.
                    If Not Seen.Contains(R.RecordType & ":" & R.RecordNum) Then ParseRecord(R, XRDB4_Extras.Plugin.ChangeStates.Removed, Offset)
                    Offset += 24 + R.RecordLen
                    R = OldGZB.ReadRecord()
                Loop
            End If

            ' The second pass does not update Progress, so it jumps to 100 only here.
            Progress = 100
            CallPlugin(Sub() Plugin.Parse_End(False))
            ' Files are closed inside Work only on this path.
            CloseFiles()
            Result = ParserReturns.Success
        Catch ex As AbortFault
            ' Nothing is written to the trace for an abort. The caller's Close call writes its
            ' message.
            Result = ParserReturns.Aborted
        Catch ex As Exception When InPlugin
            WriteTrace("<h2>Plugin Crashed!</h2><pre>" & Html(ex.ToString) & "</pre>")
            Result = ParserReturns.Crashed
        Catch ex As Exception
            ' A failure report is written even when tracing is off, by opening the trace file
            ' here. R is the last record read, which during the CRC pass comes from the old file.
            If TraceFile Is Nothing Then OpenTrace()
            WriteTrace(String.Format("<h2>Parse Failed!</h2><p>Reason: {0}<br>Record Type: {1}<br>Record ID: {2}<br>Offset: {3}</p>", Html(ex.Message), R.RecordType, R.RecordNum, Offset))
            If R.RecordData IsNot Nothing Then WriteTrace("<pre>" & HexDump(R.RecordData) & "</pre>")
            Result = ParserReturns.Failed
        End Try
    End Sub

    ''' <summary>Calls the plugin; an exception inside it means Crashed, an abort after it stops the parse.</summary>
    Private Sub CallPlugin(ByVal PluginCall As Action)
        ' A Sub is wrapped as a Function, so both overloads share one flag-and-abort path.
        CallPlugin(Function()
                       PluginCall()
                       Return True
                   End Function)
    End Sub

    Private Function CallPlugin(ByVal PluginCall As Func(Of Boolean)) As Boolean
        InPlugin = True
        ' If the call throws, the next line never runs and the exception reaches Work with
        ' InPlugin still set.
        Dim B As Boolean = PluginCall()
        InPlugin = False
        ' The abort flag is checked after every plugin call, including one whose own code raised
        ' the Abort event.
        If AbortRequested Then Throw New AbortFault
        Return B
    End Function

    Private Sub ParseRecord(ByVal R As gzbFile.FileXRDB4Record, ByVal State As XRDB4_Extras.Plugin.ChangeStates, ByVal Offset As Long)
        ' Shown on the form by ShowState, for example "Parsing 1000020 1001 (Added)".
        Status = String.Format("Parsing {0} {1} ({2})", R.RecordType, R.RecordNum, State)
        Steps.Clear()
        TraceStep("Record Type {0}, ID {1}, Length {2}, Offset {3}, {4}", R.RecordType, R.RecordNum, R.RecordLen, Offset, State)
        If R.RecordType = RDB_ITEM OrElse R.RecordType = RDB_NANO Then
            ParseItemNano(R, State)
        Else
            TotalParsed += 1
            If CallPlugin(Function() Plugin.OtherData_Begin(R.RecordNum, R.RecordType, State)) Then
                CallPlugin(Sub() Plugin.OtherData(R.RecordData))
                CallPlugin(Sub() Plugin.OtherData_End())
            End If
        End If
        ' A record that throws never gets here, so a failed record's steps are not written. Its
        ' failure report and hex dump appear instead.
        If DebugTrace Then WriteTrace("<pre>" & Html(Steps.ToString) & "</pre>")
    End Sub

    Private Sub ParseItemNano(ByVal R As gzbFile.FileXRDB4Record, ByVal State As XRDB4_Extras.Plugin.ChangeStates)
        ' The whole payload is decoded into lists before any plugin call, so a data error fails
        ' the parse without a partial set of ItemNano calls for that record.
        Dim BR As New BinaryReader(New MemoryStream(R.RecordData))
        Dim Info As New XRDB4_Extras.Plugin.ItemNanoInfo
        Dim Actions As New List(Of KeyValuePair(Of Integer, XRDB4_Extras.Plugin.ItemNanoRequirement()))
        Dim Attack As New List(Of XRDB4_Extras.Plugin.ItemNanoKeyVal)
        Dim Defense As New List(Of XRDB4_Extras.Plugin.ItemNanoKeyVal)
        Dim Events As New List(Of KeyValuePair(Of Integer, XRDB4_Extras.Plugin.ItemNanoFunction()))
        Dim AnimSets As New List(Of KeyValuePair(Of Integer, Integer()))
        Dim SoundSets As New List(Of KeyValuePair(Of Integer, Integer()))

        ' Payload layout: 16 skipped bytes, attribute pairs, 8 skipped bytes, Int16 name and
        ' description lengths, the two texts, then tagged chunks up to the end of the payload.
        BR.ReadBytes(16)
        Dim Attributes() As XRDB4_Extras.Plugin.ItemNanoKeyVal = ReadKeyVals(BR)
        TraceStep("Attributes: {0}", Attributes.Length)
        BR.ReadBytes(8)
        Dim NameLen As Short = BR.ReadInt16
        Dim DescLen As Short = BR.ReadInt16
        Info.Name = ReadText(BR, NameLen)
        Info.Description = ReadText(BR, DescLen)
        TraceStep("Name: {0}", Info.Name)
        TraceStep("Description: {0}", Info.Description)

        ' Every chunk starts with an Int32 tag. A chunk that runs past the end makes BinaryReader
        ' throw EndOfStreamException, and the parse fails.
        Do While BR.BaseStream.Position < BR.BaseStream.Length
            Dim Chunk As Integer = BR.ReadInt32
            TraceStep("Chunk {0} at {1}", Chunk, BR.BaseStream.Position - 4)
            Select Case Chunk
                ' Chunk 2 holds an event number, a count of functions, and the functions in the
                ' layout read by ReadFunction.
                Case 2
                    Dim EventNum As Integer = BR.ReadInt32
                    Dim Funcs(N3F1(BR) - 1) As XRDB4_Extras.Plugin.ItemNanoFunction
                    For i As Integer = 0 To Funcs.Length - 1
                        Funcs(i) = ReadFunction(BR)
                    Next
                    TraceStep("Event {0}: {1} functions", EventNum, Funcs.Length)
                    Events.Add(New KeyValuePair(Of Integer, XRDB4_Extras.Plugin.ItemNanoFunction())(EventNum, Funcs))
                ' Chunk 4 holds 4 skipped bytes and a count of lists, each with a key and its
                ' pairs. Key 12 goes to Attack and any other key goes to Defense.
                Case 4
                    BR.ReadBytes(4)
                    For i As Integer = 1 To N3F1(BR)
                        Dim ListKey As Integer = BR.ReadInt32
                        Dim Pairs() As XRDB4_Extras.Plugin.ItemNanoKeyVal = ReadKeyVals(BR)
                        TraceStep("Attack/Defense list {0}: {1} pairs", ListKey, Pairs.Length)
                        If ListKey = 12 Then Attack.AddRange(Pairs) Else Defense.AddRange(Pairs)
                    Next
                Case 6
                    BR.ReadBytes(4)
                    ' Chunk 6 is skipped: 8 bytes for each counted entry.
                    BR.ReadBytes(N3F1(BR) * 8)
                ' Chunks 14 (anim) and 20 (sound) share one layout: a count of sets, each an
                ' action number, a value count and Int32 values.
                Case 14, 20
                    BR.ReadBytes(4)
                    For i As Integer = 1 To N3F1(BR)
                        Dim ActionNum As Integer = BR.ReadInt32
                        Dim Values(N3F1(BR) - 1) As Integer
                        For v As Integer = 0 To Values.Length - 1
                            Values(v) = BR.ReadInt32
                        Next
                        TraceStep("{0} set {1}: {2} values", IIf(Chunk = 14, "Anim", "Sound"), ActionNum, Values.Length)
                        If Chunk = 14 Then AnimSets.Add(New KeyValuePair(Of Integer, Integer())(ActionNum, Values)) Else SoundSets.Add(New KeyValuePair(Of Integer, Integer())(ActionNum, Values))
                    Next
                ' Chunk 22 holds a count of actions, each an action number, a requirement count
                ' and raw requirements.
                Case 22
                    BR.ReadBytes(4)
                    For i As Integer = 1 To N3F1(BR)
                        Dim ActionNum As Integer = BR.ReadInt32
                        Dim Reqs() As XRDB4_Extras.Plugin.ItemNanoRequirement = ReadRequirements(BR, N3F1(BR))
                        TraceStep("Action {0}: {1} requirements", ActionNum, Reqs.Length)
                        Actions.Add(New KeyValuePair(Of Integer, XRDB4_Extras.Plugin.ItemNanoRequirement())(ActionNum, Reqs))
                    Next
                Case Else
                    ' The length of an unknown chunk is not known, so the rest of the payload
                    ' cannot be found and the whole parse fails.
                    Throw New InvalidDataException("Unknown chunk " & Chunk & " at payload offset " & (BR.BaseStream.Position - 4))
            End Select
        Loop

        ' The record is counted before Begin, even if the plugin then declines it.
        TotalParsed += 1
        If Not CallPlugin(Function() Plugin.ItemNano_Begin(R.RecordNum, R.RecordType = RDB_NANO, State)) Then Exit Sub
        ' Calls go in a fixed order: ItemNano, the actions, attack and defense (only when either
        ' list has pairs), the events, the anim sets, the sound sets, then ItemNano_End.
        CallPlugin(Sub() Plugin.ItemNano(Info, Attributes))
        For Each A As KeyValuePair(Of Integer, XRDB4_Extras.Plugin.ItemNanoRequirement()) In Actions
            CallPlugin(Sub() Plugin.ItemNanoAction(A.Key, A.Value))
        Next
        If Attack.Count + Defense.Count > 0 Then CallPlugin(Sub() Plugin.ItemNanoAttackAndDefense(Attack.ToArray, Defense.ToArray))
        For Each E As KeyValuePair(Of Integer, XRDB4_Extras.Plugin.ItemNanoFunction()) In Events
            CallPlugin(Sub() Plugin.ItemNanoEventAndFunctions(E.Key, E.Value))
        Next
        For Each S As KeyValuePair(Of Integer, Integer()) In AnimSets
            CallPlugin(Sub() Plugin.ItemNanoAnimSets(S.Key, S.Value))
        Next
        For Each S As KeyValuePair(Of Integer, Integer()) In SoundSets
            CallPlugin(Sub() Plugin.ItemNanoSoundSets(S.Key, S.Value))
        Next
        CallPlugin(Sub() Plugin.ItemNano_End())
    End Sub

    ''' <summary>
    ''' Function layout: number, 8 skipped bytes, a plain Int32 requirement count (not encoded like
    ''' N3F1), the requirements, ticks, interval, target, 4 skipped bytes, then arguments that
    ''' depend on the function number.
    ''' </summary>
    Private Function ReadFunction(ByVal BR As BinaryReader) As XRDB4_Extras.Plugin.ItemNanoFunction
        Dim F As New XRDB4_Extras.Plugin.ItemNanoFunction
        F.FunctionNum = BR.ReadInt32
        BR.ReadBytes(8)
        F.FunctionReqs = ReadRequirements(BR, BR.ReadInt32)
        F.TickCount = BR.ReadInt32
        F.TickInterval = BR.ReadInt32
        F.Target = BR.ReadInt32
        BR.ReadBytes(4)
        Dim Args As New List(Of String)
        Select Case F.FunctionNum
            Case 53019, 53051, 53066, 53201
                ' The Int32 value is stored in the string list as its decimal text.
                Args.Add(BR.ReadInt32)
            Case 53012, 53026, 53028, 53033, 53035, 53037, 53038, 53039, 53045, 53055, 53162, 53175, 53184
                Args.Add(BR.ReadInt32) : Args.Add(BR.ReadInt32)
            Case 53014
                Args.Add(BR.ReadInt32) : Args.Add(BR.ReadInt32) : Args.Add(BR.ReadInt32)
            Case 53002, 53016, 53073, 53185
                Args.Add(BR.ReadInt32) : Args.Add(BR.ReadInt32) : Args.Add(BR.ReadInt32) : Args.Add(BR.ReadInt32)
            Case 53044, 53048, 53057, 53134
                ' A text argument is an Int32 byte length followed by that many Latin-1 bytes.
                Args.Add(ReadText(BR, BR.ReadInt32))
            Case Else
                ' The argument count is fixed per function number, so an unlisted number leaves
                ' the rest of the payload unreadable and fails the parse.
                Throw New InvalidDataException("Unknown function " & F.FunctionNum & " at payload offset " & (BR.BaseStream.Position - 4))
        End Select
        F.FunctionArgs = Args.ToArray
        TraceStep("Function {0}: {1} requirements, ticks {2} every {3}, target {4}, args ({5})", F.FunctionNum, F.FunctionReqs.Length, F.TickCount, F.TickInterval, F.Target, Join(F.FunctionArgs, ", "))
        Return F
    End Function

    ''' <summary>
    ''' Folds raw (AttrNum, AttrValue, Operator) entries: target operators give the Target of the
    ''' next entry, And/Or/Not become the ChildOp of the entry before them, the rest are listed.
    ''' </summary>
    Private Function ReadRequirements(ByVal BR As BinaryReader, ByVal Count As Integer) As XRDB4_Extras.Plugin.ItemNanoRequirement()
        Dim Reqs As New List(Of XRDB4_Extras.Plugin.ItemNanoRequirement)
        ' Target defaults to 19 and goes back to 19 after each listed or folded entry, so a target
        ' operator applies to the next entry only.
        Dim Target As Integer = 19
        For i As Integer = 1 To Count
            ' A ChildOp of 999 means no And/Or/Not follows this entry.
            Dim Req As New XRDB4_Extras.Plugin.ItemNanoRequirement With {.AttrNum = BR.ReadInt32, .AttrValue = BR.ReadInt32, .MainOp = BR.ReadInt32, .ChildOp = 999}
            Select Case Req.MainOp
                Case 18, 19, 21, 26, 100, 110
                    ' Worked example: raw (0,0,18) then (54,100,2) give one requirement, AttrNum
                    ' 54, AttrValue 100, MainOp 2, with Target 18.
                    Target = Req.MainOp
                    Continue For
                Case 3, 4, 42
                    ' Worked example: (54,100,2), (55,5,2), (0,0,4) give two requirements, the
                    ' second with ChildOp 4. A 3, 4 or 42 arriving before any entry is listed as a
                    ' requirement of its own.
                    If Reqs.Count > 0 Then
                        Dim Last As XRDB4_Extras.Plugin.ItemNanoRequirement = Reqs(Reqs.Count - 1)
                        Last.ChildOp = Req.MainOp
                        ' The list indexer returns a copy of the structure, so the changed copy
                        ' must be stored back.
                        Reqs(Reqs.Count - 1) = Last
                        Target = 19
                        Continue For
                    End If
            End Select
            Req.Target = Target
            Target = 19
            Reqs.Add(Req)
        Next
        Return Reqs.ToArray
    End Function

    ''' <summary>The end record: type, id and length all 0.</summary>
    Private Function IsEnd(ByVal R As gzbFile.FileXRDB4Record) As Boolean
        Return R.RecordType = 0 AndAlso R.RecordNum = 0 AndAlso R.RecordLen = 0
    End Function

    ''' <summary>A count stored as (count + 1) * 1009.</summary>
    Private Function N3F1(ByVal BR As BinaryReader) As Integer
        ' Worked example: 3027 \ 1009 = 3, minus 1 gives a count of 2, and 1009 gives 0. The
        ' division truncates any remainder.
        Return BR.ReadInt32 \ 1009 - 1
    End Function

    Private Function ReadKeyVals(ByVal BR As BinaryReader) As XRDB4_Extras.Plugin.ItemNanoKeyVal()
        Dim KV(N3F1(BR) - 1) As XRDB4_Extras.Plugin.ItemNanoKeyVal
        For i As Integer = 0 To KV.Length - 1
            KV(i).AttrKey = BR.ReadInt32
            KV(i).AttrVal = BR.ReadInt32
        Next
        Return KV
    End Function

    Private Function ReadText(ByVal BR As BinaryReader, ByVal Length As Integer) As String
        ' ReadBytes returns fewer bytes at the end of the stream instead of throwing, so a short
        ' read is turned into an EndOfStreamException here. Trailing NULs are then trimmed.
        Dim B() As Byte = BR.ReadBytes(Length)
        If B.Length < Length Then Throw New EndOfStreamException()
        Return Latin1.GetString(B).TrimEnd(ChrW(0))
    End Function

    Private Sub TraceStep(ByVal Format As String, ByVal ParamArray Args() As Object)
        ' The text is formatted only when tracing is on, so normal runs skip the formatting cost.
        If DebugTrace Then Steps.AppendLine(String.Format(Format, Args))
    End Sub

    Private Sub OpenTrace()
        ' The file is overwritten at each parse that opens it.
        TraceFile = New StreamWriter(AppPath() & "XRDB4-DebugTrace.htm", False)
        TraceFile.WriteLine("<html><head><title>XRDB4 Debug Trace</title></head><body>")
    End Sub

    Private Sub WriteTrace(ByVal Text As String)
        ' Flushing after each write keeps everything written so far on disk if the process dies.
        If TraceFile IsNot Nothing Then TraceFile.WriteLine(Text) : TraceFile.Flush()
    End Sub

    Private Sub CloseFiles()
        ' Fields are set to Nothing after closing, so a second CloseFiles call from Close does
        ' nothing more.
        If NewGZB IsNot Nothing Then NewGZB.Close() : NewGZB = Nothing
        If OldGZB IsNot Nothing Then OldGZB.Close() : OldGZB = Nothing
        If TraceFile IsNot Nothing Then
            TraceFile.WriteLine("</body></html>")
            TraceFile.Close()
            TraceFile = Nothing
        End If
    End Sub

    Private Function Html(ByVal Text As String) As String
        ' & is replaced first, so the entities made by the later replacements are not escaped
        ' again.
        Return Text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    Private Function HexDump(ByVal Data() As Byte) As String
        Dim SB As New StringBuilder
        ' Each line shows an 8-digit hex offset and up to 16 bytes. The last line holds whatever
        ' bytes remain.
        For i As Integer = 0 To Data.Length - 1 Step 16
            SB.AppendFormat("{0:X8} ", i)
            For j As Integer = i To Math.Min(i + 15, Data.Length - 1)
                SB.AppendFormat(" {0:X2}", Data(j))
            Next
            SB.AppendLine()
        Next
        Return SB.ToString
    End Function
End Class
