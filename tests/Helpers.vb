Imports XRDB4_Extras

' The program keeps its state in Main's fields, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers
    ''' <summary>
    ''' The plugin name, in the Namespace.Class form, that the tests assign to LastPlugin to select
    ''' the SimpleSQL plugin.
    ''' </summary>
    Public Const SimpleSQL As String = "XRDB4_SimpleSQL.XRDB4_SimpleSQL"

    Function TempDir() As String
        ' A new GUID in the 32-digit N format gives every call an empty folder of its own; nothing
        ' here deletes it.
        Dim D As String = Path.Combine(Path.GetTempPath, "xrdb4-tests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(D)
        Return D
    End Function

    ''' <summary>A program under Mono, in its own folder, with the environment the README's start command uses.</summary>
    Function Mono(ByVal Exe As String, ByVal Args As String) As ProcessStartInfo
        ' UseShellExecute must be False for EnvironmentVariables to apply, the exe path is quoted
        ' so that spaces survive, and the working directory is the exe's own folder so that
        ' relative paths resolve there.
        Dim P As New ProcessStartInfo("mono", """" & Exe & """ " & Args) With {.UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(Exe)}
        ' MONO_IOMAP=all has Mono map Windows-style paths, with backslashes and case differences,
        ' onto the file system.
        P.EnvironmentVariables("MONO_IOMAP") = "all"
        Return P
    End Function

    Function Run(ByVal Exe As String, ByVal Args As String, Optional ByVal Seconds As Integer = 60) As Integer
        Using Proc As Process = Process.Start(Mono(Exe, Args))
            ' The single-line If runs both Kill and Throw on timeout only, so a hung process never
            ' outlives the test; the default of 60 seconds waits 60000 ms.
            If Not Proc.WaitForExit(Seconds * 1000) Then Proc.Kill() : Throw New TimeoutException(Exe & " " & Args)
            Return Proc.ExitCode
        End Using
    End Function

    ''' <summary>Writes an AO install folder with the stand-in from the given lines.</summary>
    Function MakeAOInstall(ByVal ParamArray Lines() As String) As String
        Dim D As String = TempDir()
        File.WriteAllLines(Path.Combine(D, "records.txt"), Lines)
        ' AOInstall.exe runs from the program's folder with the spec file and the target AO folder
        ' as quoted arguments, and any exit code other than 0 fails the calling test.
        Assert.Equal(0, Run(Path.Combine(XRDB4.AppPath(), "AOInstall.exe"), """" & Path.Combine(D, "records.txt") & """ """ & Path.Combine(D, "AO") & """"))
        Return Path.Combine(D, "AO")
    End Function

    ''' <summary>A payload writer: Int32 values, N3F1 counts and Latin-1 text.</summary>
    Class Payload
        ''' <summary>
        ''' Every method appends through BW to this one stream, so chained calls land in call order
        ''' and Bytes returns all of them.
        ''' </summary>
        Private MS As New MemoryStream
        Private BW As New BinaryWriter(MS)
        Function Ints(ByVal ParamArray V() As Integer) As Payload
            For Each I As Integer In V
                ' BinaryWriter writes each Int32 as four little-endian bytes.
                BW.Write(I)
            Next
            Return Me
        End Function
        Function N3F1(ByVal Count As Integer) As Payload
            ' The count is written as (Count + 1) * 1009, so Count 1 gives 2018 and Count 0 gives
            ' 1009.
            Return Ints((Count + 1) * 1009)
        End Function
        Function Raw(ByVal B() As Byte) As Payload
            ' Writing a Byte array through BinaryWriter adds no length prefix.
            BW.Write(B)
            Return Me
        End Function
        ''' <summary>The fixed start of an item: attributes, name and description.</summary>
        Function Head(ByVal Name As String, ByVal Desc As String, ByVal ParamArray Attrs() As Integer) As Payload
            ' Attrs holds key/value pairs, so the count is half its length: Head("Gun", "", 54,
            ' 12) writes 16 zeros, N3F1(1) = 2018, 54, 12 and then 8 zeros.
            Raw(New Byte(15) {}).N3F1(Attrs.Length \ 2).Ints(Attrs).Raw(New Byte(7) {})
            ' The lengths are Char counts, and they equal the bytes written below because code
            ' page 28591 turns each Char up to U+00FF, such as ChrW(252), into one byte.
            BW.Write(CShort(Name.Length)) : BW.Write(CShort(Desc.Length))
            Return Raw(Text.Encoding.GetEncoding(28591).GetBytes(Name & Desc))
        End Function
        Function Bytes() As Byte()
            Return MS.ToArray
        End Function
    End Class

    ''' <summary>Writes a data file the way XTrees does: header, records, end record.</summary>
    Function WriteDataFile(ByVal FileName As String, ByVal Patch As String, ByVal ParamArray Records() As Tuple(Of Integer, Integer, Byte())) As String
        ' CurrentPatch is shared program state that the writer runs with, so it is set before the
        ' gzbFile is opened; the parser tests expect 18.08.52 here to reach plugins as
        ' 18.08.52.00.
        XRDB4.CurrentPatch = Patch
        Dim G As New XRDB4.gzbFile(FileName, FileMode.Create, Compression.CompressionMode.Compress)
        G.WriteHeader()
        For Each R As Tuple(Of Integer, Integer, Byte()) In Records
            ' The CRC folds the 16-byte MD5 of the payload into 64 bits by XORing its two UInt64
            ' halves.
            Dim Hash() As Byte = Security.Cryptography.MD5.Create.ComputeHash(R.Item3)
            G.WriteRecord(New XRDB4.gzbFile.FileXRDB4Record With {.RecordType = R.Item1, .RecordNum = R.Item2, .RecordLen = R.Item3.Length, .RecordCRC = BitConverter.ToUInt64(Hash, 0) Xor BitConverter.ToUInt64(Hash, 8), .RecordData = R.Item3})
        Next
        ' The end record leaves type, number and length at 0 with an empty payload, which is the
        ' record ReadDataFile stops at.
        G.WriteRecord(New XRDB4.gzbFile.FileXRDB4Record With {.RecordData = New Byte() {}})
        G.Close()
        Return FileName
    End Function

    ''' <summary>
    ''' Builds the (type, ID, payload) tuple that WriteDataFile takes.
    ''' </summary>
    Function Rec(ByVal Type As Integer, ByVal ID As Integer, ByVal Data() As Byte) As Tuple(Of Integer, Integer, Byte())
        Return Tuple.Create(Type, ID, Data)
    End Function

    ''' <summary>Reads every record of a data file up to the end record.</summary>
    Function ReadDataFile(ByVal FileName As String) As List(Of XRDB4.gzbFile.FileXRDB4Record)
        Dim L As New List(Of XRDB4.gzbFile.FileXRDB4Record)
        Dim G As New XRDB4.gzbFile(FileName, FileMode.Open, Compression.CompressionMode.Decompress)
        ' The header must pass the program's own check before any record is read.
        Assert.True(XRDB4.CheckDataFile(G.ReadHeader))
        Do
            Dim R As XRDB4.gzbFile.FileXRDB4Record = G.ReadRecord
            ' The loop stops at the first record whose type, number and length are all zero, so
            ' the end record is never returned.
            If R.RecordType = 0 AndAlso R.RecordNum = 0 AndAlso R.RecordLen = 0 Then Exit Do
            L.Add(R)
        Loop
        G.Close()
        Return L
    End Function

    ''' <summary>Clicks these buttons, in turn, on the message boxes the test thread shows next; Seen gets their texts.</summary>
    Sub AnswerMessageBox(ByVal Seen As List(Of String), ByVal ParamArray Buttons() As String)
        ' Buttons are matched in the given order; Peek always has an item, because the timer stops
        ' as the last one is taken.
        Dim Queue As New Queue(Of String)(Buttons)
        ' A Forms timer ticks on the test thread's message loop, so it has to be started before
        ' the call that shows the box, and it then fires while that box's modal loop runs.
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               For Each F As Form In Application.OpenForms
                                   If Not F.GetType.Name.Contains("MessageBox") Then Continue For
                                   ' Mono's message box draws its text; it keeps it in msgbox_text.
                                   Seen.Add(CStr(F.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F)))
                                   For Each C As Control In F.Controls
                                       ' Button texts may carry '&' mnemonics, which are removed
                                       ' before the comparison.
                                       If TypeOf C Is Button AndAlso C.Text.Replace("&", "") = Queue.Peek Then
                                           Queue.Dequeue()
                                           ' The timer stops before the click, so no further tick
                                           ' runs once every button has been pressed.
                                           If Queue.Count = 0 Then T.Stop()
                                           CType(C, Button).PerformClick()
                                           ' Only one click happens per tick, which leaves any
                                           ' following box to later ticks.
                                           Return
                                       End If
                                   Next
                               Next
                           End Sub
        T.Start()
    End Sub

    ''' <summary>A form as the program makes it, with its plugins loaded, never shown or disposed.</summary>
    Function NewForm() As XRDB4.frmXRDB4
        Dim F As New XRDB4.frmXRDB4
        ' Under Mono a list raises its selection events only once it has a handle.
        For Each C As Control In {F.lvPlugins, F.lvExtractTypes, F.lbParseNew, F.lbParseOld}
            ' Reading Handle forces each control's native handle to be created; ToString only
            ' discards the value.
            C.Handle.ToString()
        Next
        ' The handles come first, so selection changes made while the plugins load raise their
        ' events.
        F.LoadPlugins()
        Return F
    End Function
End Module

''' <summary>A test plugin that writes down every call, and can abort or throw on one.</summary>
Public Class Recorder
    Implements Plugin
    ''' <summary>
    ''' Every logged call in order; the tests compare the whole list.
    ''' </summary>
    Public Calls As New List(Of String)
    ''' <summary>
    ''' Empty AbortOn and ThrowOn turn those triggers off, and Accept is what both Begin callbacks
    ''' return, so False declines every record.
    ''' </summary>
    Public AbortOn As String = "", ThrowOn As String = "", Accept As Boolean = True
    Public Event Abort(ByVal Message As String) Implements Plugin.Abort
    Public Event ChangePriority(ByVal Priority As Threading.ThreadPriority) Implements Plugin.ChangePriority
    Private Sub Log(ByVal S As String)
        ' The call is recorded before it throws or aborts, so the call that triggers either one
        ' still appears in Calls; matching is by prefix, and ThrowOn is checked first.
        Calls.Add(S)
        If ThrowOn <> "" AndAlso S.StartsWith(ThrowOn) Then Throw New InvalidOperationException("test")
        If AbortOn <> "" AndAlso S.StartsWith(AbortOn) Then RaiseEvent Abort("stop at " & S)
    End Sub
    Public Function ExtractInfo() As ExtractRecordDictionary.ExtractRecord() Implements Plugin.ExtractInfo
        Return {}
    End Function
    Public Sub Parse_Begin(ByVal OutputPath As String, ByVal AOVersion As String, ByVal SkippedCompare As Boolean, ByVal CommandLine As String) Implements Plugin.Parse_Begin
        Log(String.Format("Begin {0} {1} {2}", AOVersion, SkippedCompare, CommandLine))
        ' The BelowNormal request lets the tests check that the parser moves cmbPri.
        RaiseEvent ChangePriority(Threading.ThreadPriority.BelowNormal)
    End Sub
    Public Sub Parse_End(ByVal Aborted As Boolean) Implements Plugin.Parse_End
        ' Parse_End goes round Log, so it never throws or aborts and is always recorded.
        Calls.Add("End " & Aborted)
    End Sub
    Public Function ItemNano_Begin(ByVal AOID As Integer, ByVal IsNano As Boolean, ByVal ChangeState As Plugin.ChangeStates) As Boolean Implements Plugin.ItemNano_Begin
        Log(String.Format("ItemNano_Begin {0} {1} {2}", AOID, IsNano, ChangeState))
        Return Accept
    End Function
    Public Sub ItemNano(ByVal Info As Plugin.ItemNanoInfo, ByVal Attributes() As Plugin.ItemNanoKeyVal) Implements Plugin.ItemNano
        Log(String.Format("ItemNano {0}|{1}|{2}", Info.Name, Info.Description, String.Join(",", Array.ConvertAll(Attributes, Function(A) A.AttrKey & "=" & A.AttrVal))))
    End Sub
    Public Sub ItemNanoAction(ByVal ActionNum As Integer, ByVal Requirements() As Plugin.ItemNanoRequirement) Implements Plugin.ItemNanoAction
        Log(String.Format("Action {0} {1}", ActionNum, Reqs(Requirements)))
    End Sub
    Public Sub ItemNanoAttackAndDefense(ByVal Attack() As Plugin.ItemNanoKeyVal, ByVal Defense() As Plugin.ItemNanoKeyVal) Implements Plugin.ItemNanoAttackAndDefense
        Log(String.Format("AttackDefense {0}/{1}", Attack.Length, Defense.Length))
    End Sub
    Public Sub ItemNanoEventAndFunctions(ByVal EventNum As Integer, ByVal Functions() As Plugin.ItemNanoFunction) Implements Plugin.ItemNanoEventAndFunctions
        ' Each function prints as FunctionNum Target TickCount TickInterval [requirements]
        ' (arguments).
        Log(String.Format("Event {0} {1}", EventNum, String.Join(";", Array.ConvertAll(Functions, Function(F) String.Format("{0} {1} {2} {3} [{4}] ({5})", F.FunctionNum, F.Target, F.TickCount, F.TickInterval, Reqs(F.FunctionReqs), String.Join(",", F.FunctionArgs))))))
    End Sub
    Public Sub ItemNanoAnimSets(ByVal ActionNum As Integer, ByVal AnimData() As Integer) Implements Plugin.ItemNanoAnimSets
        Log(String.Format("Anim {0} {1}", ActionNum, String.Join(",", AnimData)))
    End Sub
    Public Sub ItemNanoSoundSets(ByVal ActionNum As Integer, ByVal AnimData() As Integer) Implements Plugin.ItemNanoSoundSets
        Log(String.Format("Sound {0} {1}", ActionNum, String.Join(",", AnimData)))
    End Sub
    Public Sub ItemNano_End() Implements Plugin.ItemNano_End
        Log("ItemNano_End")
    End Sub
    Public Function OtherData_Begin(ByVal AOID As Integer, ByVal RecordType As Integer, ByVal ChangeState As Plugin.ChangeStates) As Boolean Implements Plugin.OtherData_Begin
        ' The record type is logged before the ID, the reverse of the parameter order.
        Log(String.Format("Other_Begin {0} {1} {2}", RecordType, AOID, ChangeState))
        Return Accept
    End Function
    Public Sub OtherData(ByVal BinaryData() As Byte) Implements Plugin.OtherData
        Log("Other " & BitConverter.ToString(BinaryData))
    End Sub
    Public Sub OtherData_End() Implements Plugin.OtherData_End
        Log("Other_End")
    End Sub
    Private Function Reqs(ByVal R() As Plugin.ItemNanoRequirement) As String
        ' Each requirement prints as Target AttrNum MainOp AttrValue ChildOp, and requirements are
        ' joined with ';'.
        Return String.Join(";", Array.ConvertAll(R, Function(Q) String.Format("{0} {1} {2} {3} {4}", Q.Target, Q.AttrNum, Q.MainOp, Q.AttrValue, Q.ChildOp)))
    End Function
End Class

Namespace Global.Three.Part
    ''' <summary>A plugin with a three-part name whose ExtractInfo gives nothing.</summary>
    Public Class Recorder
        Inherits Global.Tests.Recorder
        Implements Plugin
        ''' <summary>
        ''' Shadows hides the base method and the Implements clause maps Plugin.ExtractInfo to this
        ''' one, so calls through the interface get Nothing instead of an empty array.
        ''' </summary>
        Public Shadows Function ExtractInfo() As ExtractRecordDictionary.ExtractRecord() Implements Plugin.ExtractInfo
            Return Nothing
        End Function
    End Class
End Namespace

Module Programs
    ''' <summary>A copy of the program's folder (exe, libraries, Config, Plugins) with this config.</summary>
    Function ProgramFolder(ByVal Config As String) As String
        Dim D As String = TempDir()
        ' Only top-level files and the files directly in Config and Plugins are copied; deeper
        ' subfolders are not.
        For Each F As String In Directory.GetFiles(XRDB4.AppPath())
            File.Copy(F, Path.Combine(D, Path.GetFileName(F)))
        Next
        For Each Sub_ As String In {"Config", "Plugins"}
            Directory.CreateDirectory(Path.Combine(D, Sub_))
            For Each F As String In Directory.GetFiles(Path.Combine(XRDB4.AppPath(), Sub_))
                File.Copy(F, Path.Combine(D, Sub_, Path.GetFileName(F)))
            Next
        Next
        ' This is written after the copy, so the given text replaces the copied XRDB4.cfg.
        File.WriteAllText(Path.Combine(D, "Config", "XRDB4.cfg"), Config)
        Return D
    End Function

    ''' <summary>Starts XRDB4.exe from that folder and presses Enter on whatever it shows until it exits.</summary>
    Function RunXRDB4(ByVal Folder As String, ByVal Args As String) As Integer
        Using Proc As Process = Process.Start(Mono(Path.Combine(Folder, "XRDB4.exe"), Args))
            ' 120 waits of 500 ms allow about 60 seconds, and on every fourth wait, about every 2
            ' seconds, xdotool sends Return to the focused window to dismiss whatever the program
            ' shows.
            For i As Integer = 1 To 120
                If Proc.WaitForExit(500) Then Return Proc.ExitCode
                If i Mod 4 = 0 Then Process.Start(New ProcessStartInfo("xdotool", "key Return") With {.UseShellExecute = False}).WaitForExit()
            Next
            ' The process is killed before the throw, so a stuck program does not outlive the
            ' test.
            Proc.Kill()
            Throw New TimeoutException(Args)
        End Using
    End Function
End Module
