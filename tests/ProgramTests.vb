Imports XRDB4

Public Class ProgramTests
    <Fact>
    Public Sub The_Program_Starts_With_Its_Config_And_Quits_With_NoError()
        Dim AO As String = MakeAOInstall("version 18.08.52")
        Dim Folder As String = ProgramFolder("[Settings]" & vbCrLf & "AOPath = """ & AO & """" & vbCrLf)
        ' Without the config's AO path the start would stop at the "Invalid AO Install Path" box.
        Assert.Equal(ExitCodes.NoError, CType(Run(Path.Combine(Folder, "XRDB4.exe"), "-Q", 30), ExitCodes))
    End Sub

    <Fact>
    Public Sub A_Batch_Extract_Without_ResourceDatabase_Files_Ends_With_InvalidAOFolder()
        Dim AO As String = MakeAOInstall("version 18.08.52")
        File.Delete(Path.Combine(AO, "cd_image", "data", "db", "ResourceDatabase.dat"))
        Dim Folder As String = ProgramFolder("")
        Assert.Equal(ExitCodes.InvalidAOFolder, CType(RunXRDB4(Folder, "-A """ & AO & """ -L " & SimpleSQL & " -E """ & TempDir() & """ -X -Q"), ExitCodes))
    End Sub

    <Fact>
    Public Sub Plugins_Are_Found_And_The_Last_One_Is_Reselected()
        ' The tests' own plugin is a second DLL, under a name that the folder lists after
        ' XRDB4_SimpleSQL.dll, while the sorted list shows it first.
        Dim Plugins As String = Path.Combine(XRDB4.AppPath(), "Plugins"), Copy As String = ""
        For i As Integer = 1 To 50
            Copy = Path.Combine(Plugins, "Tests" & i & ".dll")
            File.Copy(GetType(Recorder).Assembly.Location, Copy)
            If Path.GetFileName(Directory.GetFiles(Plugins, "*.dll").Last) = Path.GetFileName(Copy) Then Exit For
            File.Delete(Copy)
        Next
        Try
            Dim F As frmXRDB4 = NewForm()
            Assert.Equal({"Tests Recorder", "Three Part", "XRDB4_SimpleSQL XRDB4_SimpleSQL"}, F.lvPlugins.Items.Cast(Of ListViewItem).Select(Function(I) I.Text & " " & I.SubItems(1).Text))
            For Each Name As String In {"Tests.Recorder", SimpleSQL}
                LastPlugin = Name
                Assert.True(F.LoadPlugins())
                Assert.Equal(Name, Main.Plugin.GetType.FullName)
                Assert.Equal(Name, LastPlugin)
            Next
            Assert.Equal({"Items 0xF4254", "NanoPrograms 0xFDE85"}, F.lvExtractTypes.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(1).Text & " " & I.SubItems(2).Text))
            Assert.True(F.btnExtract.Enabled)
            ' A plugin of three name parts is found by its whole name. It gives no types, so Extract
            ' is disabled, and a click that reaches it stops at the plugin check.
            LastPlugin = "Three.Part.Recorder"
            Assert.True(F.LoadPlugins())
            Assert.Equal(LastPlugin, Main.Plugin.GetType.FullName)
            Assert.False(F.btnExtract.Enabled)
            AOPath = MakeAOInstall("version 18.08.52") : ExtractPath = TempDir()
            Dim Seen As New List(Of String)
            AnswerMessageBox(Seen, "OK")
            F.btnExtract_Click(Nothing, Nothing)
            Assert.Contains("Plugin required for ExtractInfo", Seen)
            ' A plugin that is gone falls back to the first one listed.
            LastPlugin = "Gone.Plugin"
            Assert.False(F.LoadPlugins())
            Assert.Equal(0, F.lvPlugins.SelectedIndices(0))
            Assert.Equal("Tests.Recorder", LastPlugin)
        Finally
            File.Delete(Copy)
        End Try
    End Sub

    <Fact>
    Public Sub Data_Files_Are_Listed_By_Version_And_Plugin()
        ExtractPath = TempDir() : LastPlugin = SimpleSQL
        ' With no data file only the NONE line is listed, and there is nothing to parse.
        Assert.False(NewForm().btnParse.Enabled)
        Dim Mine As String = Path.Combine(ExtractPath, "XRDB4_SimpleSQL-XRDB4_SimpleSQL_")
        Dim Old As String = WriteDataFile(Mine & "18-08-51-00.xrdb4", "18.08.51")
        Dim Newer As String = WriteDataFile(Mine & "18-08-52-00.xrdb4", "18.08.52")
        Dim Other As String = WriteDataFile(Path.Combine(ExtractPath, "Other-Plugin_18-08-53-00.xrdb4"), "18.08.53")
        Using G As New Compression.GZipStream(File.Create(Path.Combine(ExtractPath, "XRDB4_SimpleSQL-XRDB4_SimpleSQL_old.xrdb4")), Compression.CompressionMode.Compress)
            G.Write(New Byte(15) {}, 0, 16)
        End Using
        Dim Corrupt As String = Path.Combine(ExtractPath, "XRDB4_SimpleSQL-XRDB4_SimpleSQL_corrupt.xrdb4")
        File.WriteAllBytes(Corrupt, {1, 2, 3})
        Dim F As frmXRDB4 = NewForm()
        Assert.True(F.btnParse.Enabled)
        ' The newest file is the newer one, the next newest the older one; the bad header and the
        ' corrupt file, closed again, are left out.
        File.Open(Corrupt, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        Assert.Equal(Newer, NewData)
        Assert.Equal(Old, OldData)
        Assert.Equal(2, F.lbParseNew.Items.Count)
        Assert.Equal(2, F.lbParseOld.Items.Count)
        F.chkParsePluginOnly.Checked = False
        Assert.Equal(Other, NewData)
        Assert.Equal(Newer, OldData)
        Assert.Equal(3, F.lbParseNew.Items.Count)
    End Sub

    <Fact>
    Public Sub Patch_Versions_Pack_And_Unpack()
        Assert.Equal(18085200, pvInt(" 18.8.52_EP1" & vbCrLf))
        Assert.Equal(14020103, pvInt("14.2.1.3"))
        Assert.Equal("18.08.52.00", pvStr(18085200))
        Assert.Equal("01-02-03-04", pvStr(1020304, "-"))
        AOPath = MakeAOInstall("version 18.08.52_EP1")
        Assert.Equal("18-08-52-00", PatchVersion("-"))
    End Sub

    <Fact>
    Public Sub Data_Files_Are_Checked_By_Their_Header()
        Dim D As String = TempDir()
        Assert.True(CheckDataFile(WriteDataFile(Path.Combine(D, "ok.xrdb4"), "01.02.03")))
        Assert.False(CheckDataFile(Path.Combine(D, "missing.xrdb4")))
        ' A corrupt file fails and is closed again; a data file open for reading can be checked.
        Dim Corrupt As String = Path.Combine(D, "corrupt.xrdb4")
        File.WriteAllBytes(Corrupt, {1, 2, 3})
        Assert.False(CheckDataFile(Corrupt))
        File.Open(Corrupt, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        Dim G As New gzbFile(Path.Combine(D, "ok.xrdb4"), FileMode.Open, Compression.CompressionMode.Decompress)
        Assert.True(CheckDataFile(Path.Combine(D, "ok.xrdb4")))
        G.Close()
        Assert.False(CheckDataFile(New gzbFile.FileXRDB4Header With {.Marker = DEADC0DE, .IDTag = XRDB, .Version = VerNum - 1}))
        Assert.False(CheckDataFile(New gzbFile.FileXRDB4Header With {.Marker = DEADC0DE, .IDTag = 0, .Version = VerNum}))
    End Sub
End Class
