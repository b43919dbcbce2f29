' Holds the application's shared state and its startup and shutdown path. Startup loads saved
' settings from a config file beside the executable, then RunCommands applies command-line
' switches that override those values and set the job flags and the old, new and compile inputs.
' Shutdown writes the settings back only for runs without arguments, then ends the process with an
' ExitCodes value. The module also validates the AOPath folder and data file headers, and converts
' between dotted patch strings and eight-digit integers.
Imports XRDB4_Extras
Imports LanteVia

Module Main
    Public Const RDBPATH As String = "\cd_image\data\db\ResourceDatabase"
    ''' <summary>
    ''' Together with XRDB and VerNum, this must match the first three header fields for
    ''' CheckDataFile to accept a data file.
    ''' </summary>
    Public Const DEADC0DE As Integer = &HDEADC0DE
    Public Const XRDB As Integer = &H58524442
    Public Const VerNum As Integer = 40500
    Public Const ExtractImageBlank As Integer = -1
    Public Const ExtractImageGreenCheck As Integer = 0
    Public Const ExtractImageRedX As Integer = 1
    Public Const ExtractImageCurrent As Integer = 2
    Public Const RDB_ITEM As Integer = 1000020
    Public Const RDB_NANO As Integer = 1040005
    Public Plugin As Plugin
    Public ExtractRecords() As ExtractRecordDictionary.ExtractRecord
    Public OldData, NewData As String
    Public TotalParsed As Integer
    Public AOPath As String = ""
    Public ExtractPath As String = ""
    Public ParsePath As String = ""
    Public LastPlugin As String = ""
    Public CurrentPatch As String = ""
    Public UpdaterSite As String = ""
    Public Settings As New cfgFile("")
    Public PluginDLLs As New Hashtable
    Public DataFiles As New Hashtable
    ''' <summary>
    ''' Set when any argument is present; Shutdown then skips saving, so command-line overrides
    ''' never replace the stored settings.
    ''' </summary>
    Public CLine As Boolean
    Public JobExtract As Boolean = False
    Public JobParse As Boolean = False
    Public JobQuit As Boolean = False
    Public ODF As String = ""
    Public NDF As String = ""
    Public PCMD As String = ""

    Public Enum ExitCodes
        Unexpected
        NoError
        InvalidAOFolder
        InvalidPlugin
        InvalidExtractPath
        InvalidOutputPath
        InvalidOldData
        InvalidNewData
        ParsingError
        ParseAborted
        PluginCrashed
        InvalidCommandLine
        UpdatingSoftware
    End Enum

    Public Sub Startup()
        Dim FN As String = AppPath() & "Config\XRDB4.cfg"
        Settings.Load(FN, True)
        With Settings.AddSection("Settings")
            .AddKey("AOPath")
            .AddKey("LastPlugin")
            .AddKey("ExtractPath")
            .AddKey("ParsePath")
            .AddKey("UpdateSite")
            AOPath = .KeyValue("AOPath")
            LastPlugin = .KeyValue("LastPlugin")
            ExtractPath = .KeyValue("ExtractPath")
            ParsePath = .KeyValue("ParsePath")
            UpdaterSite = .KeyValue("UpdateSite")
            ' An empty stored site falls back to the default, so RunUpdater always gets a
            ' non-empty address.
            If UpdaterSite = "" Then _
                UpdaterSite = "http://updates.example"
        End With
        ' Runs after the settings are read, so any switch overrides the value just loaded.
        RunCommands()
    End Sub
    Public Sub RunCommands()
        ' Arguments are consumed from the front: a switch that takes a value reads Item(1) and
        ' removes it, then the shared RemoveAt(0) drops the switch.
        With New List(Of String)
            For Each CMD As String In My.Application.CommandLineArgs
                .Add(CMD)
                CLine = True
            Next
            Try
                ' Example "-A C:\AO -X": [-A, C:\AO, -X] becomes [-A, -X] after the value is
                ' removed, then [-X]; -X sets JobExtract and the list empties.
                Do Until .Count = 0
                    ' Matching ignores case and surrounding spaces; an unrecognised argument falls
                    ' through and is simply removed.
                    Select Case .Item(0).Trim.ToUpper
                        Case "-A" 'AO Working Folder
                            AOPath = .Item(1)
                            If Not CheckAOPath(AOPath) Then Shutdown(ExitCodes.InvalidAOFolder)
                            .RemoveAt(1)
                        Case "-L" 'Last Plugin
                            LastPlugin = .Item(1)
                            If Not frmXRDB4.LoadPlugins() Then
                                MsgBox("Invalid Plugin Specified: " & vbCrLf & .Item(1), MsgBoxStyle.Critical)
                                Shutdown(ExitCodes.InvalidPlugin)
                            End If
                            .RemoveAt(1)
                        Case "-E" 'ExtractPath
                            ExtractPath = .Item(1)
                            If Not My.Computer.FileSystem.DirectoryExists(ExtractPath) Then
                                MsgBox("Invalid Extract Path Specified: " & vbCrLf & .Item(1), MsgBoxStyle.Critical)
                                Shutdown(ExitCodes.InvalidExtractPath)
                            End If
                            .RemoveAt(1)
                        Case "-X" 'Run Extract Job
                            JobExtract = True
                        Case "-T" 'OutputPath
                            ParsePath = .Item(1)
                            If Not My.Computer.FileSystem.DirectoryExists(ParsePath) Then
                                MsgBox("Invalid Output Path Specified: " & vbCrLf & .Item(1), MsgBoxStyle.Critical)
                                Shutdown(ExitCodes.InvalidOutputPath)
                            End If
                            .RemoveAt(1)
                        Case "-O" 'Old Datafile
                            ODF = .Item(1).Trim
                            ' The literal SKIP, after trimming and in capitals, bypasses the old
                            ' file check; the new file has no such bypass.
                            If ODF <> "SKIP" AndAlso Not CheckDataFile(ODF) Then
                                MsgBox("Invalid Old Datafile Specified: " & vbCrLf & .Item(1), MsgBoxStyle.Critical)
                                Shutdown(ExitCodes.InvalidOldData)
                            End If
                            .RemoveAt(1)
                        Case "-N" 'New Datafile
                            NDF = .Item(1).Trim
                            If Not CheckDataFile(NDF) Then
                                MsgBox("Invalid New Datafile Specified: " & vbCrLf & .Item(1), MsgBoxStyle.Critical)
                                Shutdown(ExitCodes.InvalidNewData)
                            End If
                            .RemoveAt(1)
                        Case "-H" 'Historical Value
                            ' Val gives 0 for non-numeric text, and the clamp to 1..5 becomes a
                            ' zero-based index: "7" gives 4, "0" or "x" gives 0. The value is not
                            ' removed here, so the next pass drops it as an unrecognised argument.
                            Dim H As Integer = Math.Max(1, Math.Min(5, Val(.Item(1)))) - 1
                            frmXRDB4.cmbPri.SelectedIndex = H
                        Case "-P" 'Run Parsing Engine
                            JobParse = True
                        Case "-B" 'Run Debug Tracing Engine
                            JobParse = True
                            frmXRDB4.chkDebugTrace.Checked = True
                        Case "-Q" 'Quit After Job
                            JobQuit = True
                        Case "-U" 'Update Software
                            RunUpdater()
                        Case "-Z" 'Compile Parsed Data
                            ' Everything after -Z is joined into PCMD; the placeholder gives the
                            ' shared RemoveAt(0) an item to remove, which ends the loop.
                            .RemoveAt(0)
                            PCMD = Join(.ToArray, " ")
                            .Clear() : .Add("")
                    End Select
                    .RemoveAt(0)
                Loop
            Catch ex As Exception
                MsgBox("Invalid Command Line Arguments Specified: " & vbCrLf & Command, MsgBoxStyle.Critical)
                Shutdown(ExitCodes.InvalidCommandLine)
            End Try
        End With
    End Sub
    Public Sub Shutdown(ByVal ExitCode As ExitCodes)
        ' Settings are saved only for interactive runs.
        If Not CLine Then
            With Settings.GetSection("Settings")
                Dim FN As String = AppPath() & "Config\XRDB4.cfg"
                .KeyValue("AOPath") = AOPath
                .KeyValue("LastPlugin") = LastPlugin
                .KeyValue("ExtractPath") = ExtractPath
                .KeyValue("ParsePath") = ParsePath
                .KeyValue("UpdateSite") = UpdaterSite
                Settings.Save(FN)
            End With
        End If
        ' The exit code is the enum's position, so Unexpected exits with 0 and NoError with 1.
        Environment.Exit(ExitCode)
        End
    End Sub
    Public Function AppPath() As String
        Return My.Application.Info.DirectoryPath & "\"
    End Function
    Public Sub DoEvents()
        Application.DoEvents()
    End Sub
    Public Function CheckAOPath(Optional ByVal strPath As String = Nothing) As Boolean
        ' A VB string compared with Nothing is also equal when empty, so both an omitted and an
        ' empty argument check AOPath.
        Dim s As String = IIf(strPath = Nothing, AOPath, strPath)
        Try
            ' Each missing file throws so that every failure, including errors from FileExists,
            ' reaches the one message and returns False.
            If Not My.Computer.FileSystem.FileExists(s & "\anarchy.exe") Then Throw New Exception("")
            If Not My.Computer.FileSystem.FileExists(s & "\version.id") Then Throw New Exception("")
            ' RDBPATH begins with a backslash, so it is appended straight to the folder.
            If Not My.Computer.FileSystem.FileExists(s & RDBPATH & ".idx") Then Throw New Exception("")
            If Not My.Computer.FileSystem.FileExists(s & RDBPATH & ".dat") Then Throw New Exception("")
        Catch ex As Exception
            MsgBox("Invalid AO Install Path. Please locate your AO Folder.", MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function
    Public Function PatchVersion(Optional ByVal Glue As String = ".") As String
        ' CheckAOPath has already shown its message box before this placeholder is returned.
        If Not CheckAOPath() Then Return "XX.XX.XX.XX"
        Dim pv As String = My.Computer.FileSystem.ReadAllText(AOPath & "\version.id")
        ' The file text is normalised to an integer and formatted back with the requested
        ' separator.
        Return pvStr(pvInt(pv), Glue)
    End Function
    Public Function pvStr(ByVal pvi As Integer, Optional ByVal Glue As String = ".") As String
        Dim si As String
        Dim pva(3) As Integer
        si = String.Format("{0:D8}", pvi)
        pva(0) = Val(si.Substring(0, 2))
        pva(1) = Val(si.Substring(2, 2))
        pva(2) = Val(si.Substring(4, 2))
        pva(3) = Val(si.Substring(6, 2))
        Return String.Format("{1:D2}{0}{2:D2}{0}{3:D2}{0}{4:D2}", Glue, pva(0), pva(1), pva(2), pva(3))
    End Function
    Public Function pvInt(ByVal pvs As String, Optional ByVal Delimiter As Char = "."c) As Integer
        Dim strVers() As String
        ' Surrounding whitespace and line breaks are trimmed and any "_EP1" marker is removed
        ' before splitting.
        pvs = pvs.Trim({ChrW(32), ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}).Replace("_EP1", "")
        strVers = pvs.Split(Delimiter)
        For i As Integer = strVers.Length To 3
            pvs &= Delimiter & "0"
        Next
        strVers = pvs.Split(Delimiter)
        Return Val(String.Format("{0:D2}{1:D2}{2:D2}{3:D2}", CInt(strVers(0)), CInt(strVers(1)), CInt(strVers(2)), CInt(strVers(3))))
    End Function
    Public Function ProgressValue(ByVal Min As Integer, ByVal Max As Integer) As Integer
        ' CInt rounds the percentage, so 1 of 3 gives 33. A Max of 0 gives Infinity or NaN, and
        ' CInt then throws.
        Return CInt(Min / Max * 100)
    End Function
    Public Function CheckDataFile(ByVal H As gzbFile.FileXRDB4Header) As Boolean
        ' All three fields must match; FileVer is not compared, so files built for any patch pass.
        Return (H.Marker = DEADC0DE And H.IDTag = XRDB And H.Version = VerNum)
    End Function
    Public Function CheckDataFile(ByVal FileName As String) As Boolean
        If Not My.Computer.FileSystem.FileExists(FileName) Then Return False
        ' Only the header is decompressed, and the file is closed before the result is returned. A
        ' header that cannot be read, as in a truncated or corrupt file, fails the check.
        Dim GS As New gzbFile(FileName, IO.FileMode.Open, IO.Compression.CompressionMode.Decompress)
        Dim fH As gzbFile.FileXRDB4Header
        Try
            fH = GS.ReadHeader()
        Catch ex As Exception
            Return False
        Finally
            GS.Close()
        End Try
        ' Reached only when the header was read, so fH is always set here.
        Return CheckDataFile(fH)
    End Function
    Public Sub RunUpdater()
        Dim Updater As New Updater
        ' The version of the running assembly is passed in; if Update returns True, the process
        ' exits with UpdatingSoftware.
        Dim V As FileVersionInfo = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location)
        If Updater.Update(UpdaterSite, V) Then
            Shutdown(ExitCodes.UpdatingSoftware)
        End If
    End Sub
End Module
