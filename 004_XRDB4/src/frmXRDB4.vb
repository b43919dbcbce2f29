' Runs the tool's three stages from one window: choosing a plugin, extracting record types with
' it, and parsing the extracted data files. Plugin DLLs fill PluginDLLs, and selecting a plugin in
' the list creates the Plugin and reads its ExtractRecords, which fill the extract list and enable
' or disable the Extract button. Extraction exports each checked record type through XTrees, and
' FindDataFiles then rescans ExtractPath and rebuilds the old and new data-file lists, whose
' selection handlers set OldData and NewData for the Parser. State is shared through values
' declared outside this class, such as AOPath, ExtractPath, ParsePath, LastPlugin, Plugin and
' DataFiles. When the Job flags are set, the load handler runs extract, then parse, then quit, and
' a failed check calls Shutdown with a matching exit code.
Imports System
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.IO
Imports XRDB4_Extras
Imports System.Threading
Imports System.Activator
Imports System.Text.RegularExpressions

Public Class frmXRDB4

#Region "Form Handling"
   ''' <summary>
   ''' Parser for the parse in progress, created in btnParse_Click and set back to Nothing when it
   ''' returns; while it is Nothing, the priority handler's call throws and the exception is
   ''' swallowed.
   ''' </summary>
   Private cParse As Parser
   ''' <summary>
   ''' True while Parse() is running, so a second click on the button (labelled Abort by then) takes
   ''' the abort branch instead of starting another parse.
   ''' </summary>
   Private Parsing As Boolean
   ''' <summary>
   ''' Set on each mouse press in the plugin list: True when the press hits empty space, so the
   ''' deselection that follows is undone. It starts True so that selection clears made by code are
   ''' also undone.
   ''' </summary>
   Private RestoreSelection As Boolean = True
   ''' <summary>
   ''' Index of the plugin selected last, used to reselect it when a click on empty space clears the
   ''' selection.
   ''' </summary>
   Private SelectedPluginIndex As Integer = 0

   ''' <summary>
   ''' The order matters: Startup runs before the paths are shown, and plugins load before the data
   ''' files are found because the file filter uses LastPlugin. The jobs run as extract, then parse,
   ''' so a parse sees files written by the extract.
   ''' </summary>
   Private Sub frmXRDB4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ' Shows and paints the form before startup and any job, which can take a while.
      Show()
      Refresh()
      ' Setting the index fires cmbPri_SelectedIndexChanged before any parser exists. Through 4 -
      ' index, index 2 maps to ThreadPriority 2 (Normal), and index 0 maps to 4 (Highest).
      cmbPri.SelectedIndex = 2
      Startup()

      lblAOPath.Text = AOPath
      lblExtractPath.Text = ExtractPath
      lblOutputPath.Text = ParsePath

      lblAOVersion.Text = PatchVersion(".")
      ' Puts the executing assembly's ProductVersion in place of the {VER} placeholder in the
      ' legal text.
      lblLegal.Text = lblLegal.Text.Replace("{VER}", FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion)

      LoadPlugins()
      FindDataFiles()
      If JobExtract Then
         btnExtract_Click(Nothing, Nothing)
      End If

      If JobParse Then
         ' Any non-empty ODF or NDF overrides the stored data file, and SKIP in any case clears
         ' the old file. FindDF then selects the matching entries, because FindDataFiles has
         ' already reset both selections (and with them OldData and NewData). If no entry matches,
         ' the selection stays as it was.
         OldData = IIf(ODF <> "", ODF, OldData)
         If OldData.ToUpper = "SKIP" Then
            OldData = ""
         End If
         NewData = IIf(NDF = "", NewData, NDF)
         FindDF(lbParseOld, OldData)
         FindDF(lbParseNew, NewData)
         btnParse_Click(Nothing, Nothing)
      End If

      If JobQuit Then
         Shutdown(ExitCodes.NoError)
      End If
   End Sub

   ''' <summary>
   ''' Disposing the form ends the program with the no-error exit code.
   ''' </summary>
   Private Sub frmXRDB4_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
      Shutdown(ExitCodes.NoError)
   End Sub
#End Region

#Region "Tab: Settings"
   Private Sub btnFindPlugins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindPlugins.Click
      LoadPlugins()
   End Sub

   ''' <summary>
   ''' Rebuilds PluginDLLs (full type name to DLL path) and the plugin list from every DLL in the
   ''' Plugins folder, which is created if missing. Public classes that derive from Plugin are
   ''' listed, and when two DLLs hold the same type name, the DLL scanned first keeps it. An
   ''' exception traces the failure and ends the scan of that DLL only, while entries already added
   ''' stay. Returns True when LastPlugin was found.
   ''' </summary>
   Public Function LoadPlugins() As Boolean
      Diagnostics.Trace.WriteLine("Looking for Plugins...")
      ' AppPath is joined with no separator, so it must already end with one.
      Dim plug_dir As String = String.Format("{0}Plugins", AppPath)
      Dim plug_item As ListViewItem = Nothing
      PluginDLLs.Clear()
      lvPlugins.Items.Clear()

      If My.Computer.FileSystem.DirectoryExists(plug_dir) = False Then
         Trace.WriteLine("Created plugin dir")
         My.Computer.FileSystem.CreateDirectory(plug_dir)
      End If

      Dim PluginFolder As DirectoryInfo = New DirectoryInfo(plug_dir)
      For Each CurrentFile As FileInfo In PluginFolder.GetFiles("*.dll")
         Try
            Trace.WriteLine(String.Format("Loading {0}{1}{0}...", Chr(34), CurrentFile.FullName))
            Dim PluginAssembly As Reflection.Assembly = System.Reflection.Assembly.LoadFrom(CurrentFile.FullName)
            For Each asmType As Type In PluginAssembly.GetTypes
               If asmType.IsPublic Then ' added check to see if class is public
                  If asmType.IsClass Then ' added check to see if type is a class 
                     If GetType(XRDB4_Extras.Plugin).IsAssignableFrom(asmType) = True Then
                        If Not PluginDLLs.ContainsKey(asmType.FullName) Then
                           PluginDLLs.Add(asmType.FullName, CurrentFile.FullName)

                           ' A name such as "Foo.Bar.Baz" gives "Foo" for the text column and
                           ' "Bar" for the next column, so the type needs at least one dot.
                           Dim LV_Data() As String = asmType.FullName.Split("."c)
                           Dim LV_Item As New ListViewItem
                           LV_Item.Text = LV_Data(0)
                           LV_Item.SubItems.Add(LV_Data(1))
                           LV_Item.SubItems.Add(PluginAssembly.GetName.Version.ToString())
                           LV_Item.Tag = asmType.FullName
                           lvPlugins.Items.Add(LV_Item)

                           ' The case-insensitive match reselects the plugin used last. The list
                           ' is sorted, so its index is read once every plugin is in.
                           If LCase(asmType.FullName) = LCase(LastPlugin) Then
                              plug_item = LV_Item
                           End If
                        Else
                           Trace.WriteLine(String.Format("Dupe Plugin Ignored: {0}{1}{0} in dll {0}{2}{0}.", Chr(34), asmType.FullName, CurrentFile.FullName))
                        End If
                     Else
                        Trace.WriteLine(String.Format("Plugin unassignable: {0}{1}{0} in dll {0}{2}{0}.", Chr(34), asmType.FullName, CurrentFile.FullName))
                     End If
                  End If
               End If
            Next
         Catch ex As Exception
            Trace.WriteLine("Load Failed, Exception was thrown")
            Trace.WriteLine(ex.ToString)
         End Try
      Next

      ' If LastPlugin is not found, the first item is selected. Either selection raises
      ' SelectedIndexChanged, which creates the Plugin.
      If plug_item Is Nothing Then
         If lvPlugins.Items.Count > 0 Then
            lvPlugins.SelectedIndices.Clear()
            lvPlugins.SelectedIndices.Add(0)
         End If
      Else
         If lvPlugins.Items.Count > 0 Then
            lvPlugins.SelectedIndices.Clear()
            lvPlugins.SelectedIndices.Add(plug_item.Index)
         End If
      End If
      Return plug_item IsNot Nothing
   End Function

   Private Sub btnAOPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAOPath.Click
      Dim AOPathFB As New FolderBrowserDialog()
      With AOPathFB
         .Description = "Please locate your AO Install Folder."
         .RootFolder = System.Environment.SpecialFolder.Desktop
         .ShowNewFolderButton = False
         ' Cancelling leaves AOPath unchanged; otherwise the patch version is read again from the
         ' new folder.
         If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
         End If
         AOPath = .SelectedPath
         lblAOPath.Text = AOPath
      End With
      lblAOVersion.Text = PatchVersion(".")
   End Sub
#End Region

#Region "Tab: Extract"
   Private Sub lvPlugins_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvPlugins.MouseDown
      ' Tells the selection handler whether a coming deselection came from a click on empty space
      ' or from moving to another item.
      RestoreSelection = (lvPlugins.GetItemAt(e.X, e.Y) Is Nothing)
   End Sub

   ''' <summary>
   ''' Clicking another item first raises this event with nothing selected. That pass is ignored,
   ''' and the next pass, with the new item selected, does the work.
   ''' </summary>
   Private Sub lvPlugins_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvPlugins.SelectedIndexChanged
      If lvPlugins.SelectedIndices.Count = 0 Then
         If RestoreSelection Then
            lvPlugins.Items(SelectedPluginIndex).Selected = True
         End If
         Exit Sub
      End If

      Dim LI As ListViewItem = lvPlugins.SelectedItems(0)
      SelectedPluginIndex = LI.Index
      ' PluginDLLs is keyed by full type name, which the item keeps whole, as the list shows only
      ' its first two parts.
      LastPlugin = LI.Tag
      ' The type is loaded again from its recorded DLL path and created through
      ' Activator.CreateInstance, so each change of selection makes a new Plugin instance.
      Dim PluginType As Type = Reflection.Assembly.LoadFrom(PluginDLLs(LastPlugin)).GetType(LastPlugin)
      Plugin = CType(CreateInstance(PluginType), XRDB4_Extras.Plugin)

      lvExtractTypes.Items.Clear()

      Try
         ExtractRecords = Plugin.ExtractInfo()
      Catch ex As Exception
         ExtractRecords = Nothing
      End Try

      btnExtract.Enabled = EnableExtract()
      ' A plugin that throws in ExtractInfo or returns nothing leaves the type list empty and
      ' Extract disabled.
      If ExtractRecords Is Nothing Then Return
      If IsArray(ExtractRecords) = False Then Return

      ' Row i mirrors ExtractRecords(i), which the ItemCheck handler relies on. RecordType is
      ' shown in hex, for example 26 as "0x1A", and the count column starts blank.
      For i As Integer = 0 To ExtractRecords.Length - 1
         LI = lvExtractTypes.Items.Add("")
         LI.Checked = ExtractRecords(i).Checked
         LI.SubItems.Add(ExtractRecords(i).TypeName)
         LI.SubItems.Add(String.Format("0x{0:X}", ExtractRecords(i).RecordType))
         LI.SubItems.Add("")
         LI.ImageIndex = ExtractImageBlank
      Next

      ' The data-file filter depends on LastPlugin, so the lists are rebuilt for the new plugin.
      FindDataFiles()
   End Sub

   Private Sub btnExtractPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExtractPath.Click
      Dim ExtractPathFB As New FolderBrowserDialog()
      With ExtractPathFB
         .Description = "Please locate where you want to extract data."
         .RootFolder = System.Environment.SpecialFolder.Desktop
         .ShowNewFolderButton = True
         If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
         End If
         ExtractPath = .SelectedPath
         lblExtractPath.Text = ExtractPath
         FindDataFiles()
      End With
   End Sub

   Private Sub btnCheckAOVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckAOVersion.Click
      lblAOVersion.Text = PatchVersion(".")
   End Sub

   ''' <summary>
   ''' Checks the AO path, the plugin and the extract path in that order. In job mode a failure
   ''' calls Shutdown with its own exit code; otherwise the handler returns.
   ''' </summary>
   Public Sub btnExtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExtract.Click
      TabControl1.SelectedIndex = 1
      If CheckAOPath(Nothing) = False Then
         If JobExtract Then
            Shutdown(ExitCodes.InvalidAOFolder)
         Else
            Exit Sub
         End If
      End If

      If Plugin Is Nothing OrElse ExtractRecords Is Nothing Then
         MsgBox("Plugin required for ExtractInfo", MsgBoxStyle.Critical)
         If JobExtract Then
            Shutdown(ExitCodes.InvalidPlugin)
         Else
            Exit Sub
         End If
      End If

      Try
         ' The Throw sends a missing folder and an exception from DirectoryExists to the same
         ' message.
         If My.Computer.FileSystem.DirectoryExists(ExtractPath) = False Then Throw New Exception("")
      Catch ex As Exception
         MsgBox("Extract path is invalid or missing", MsgBoxStyle.Critical)
         If JobExtract Then
            Shutdown(ExitCodes.InvalidExtractPath)
         Else
            Exit Sub
         End If
      End Try

      Dim dt_start As DateTime = Now

      ' The patch is read again just before export because its integer form decides the flag
      ' passed to Export.
      CurrentPatch = PatchVersion(".")
      lblAOVersion.Text = CurrentPatch

      ' Clears the icons and counts from the previous run, and disables the list and the button so
      ' the checked set cannot change during export.
      For i As Integer = 0 To lvExtractTypes.Items.Count - 1
         lvExtractTypes.Items(i).ImageIndex = ExtractImageBlank
         lvExtractTypes.Items(i).SubItems(3).Text = ""
      Next
      lvExtractTypes.Enabled = False
      btnExtract.Enabled = False

      Dim xp As XTrees = Nothing
      Try
         xp = New XTrees(pbExtractMarqee)
      Catch ex As Exception
         Dim CEx As New CustomException(ex.Message, "Error creating XTrees object")
         If JobExtract Then
            Shutdown(ExitCodes.Unexpected)
         Else
            Exit Sub
         End If
      End Try

      Dim tp As Integer = 0
      Dim pv As Integer = pvInt(CurrentPatch, "."c)
      Dim rt As Integer
      Dim lp As Boolean
      Dim exp As Integer
      For i As Integer = 0 To ExtractRecords.Length - 1
         ' The row is marked as current while it exports. It then gets a green check and its
         ' count, or a red X if it is unchecked, and tp adds up the counts.
         lvExtractTypes.Items(i).ImageIndex = ExtractImageCurrent
         If ExtractRecords(i).Checked Then
            rt = ExtractRecords(i).RecordType
            ' The flag is True for item and nano record types when the patch's integer form is
            ' below 14020100.
            lp = ((rt = RDB_ITEM OrElse rt = RDB_NANO) AndAlso pv < 14020100)
            exp = xp.Export(rt, lp)
            lvExtractTypes.Items(i).ImageIndex = ExtractImageGreenCheck
            lvExtractTypes.Items(i).SubItems(3).Text = FormatNumber(exp, 0)
            tp = tp + exp
         Else
            lvExtractTypes.Items(i).ImageIndex = ExtractImageRedX
         End If
      Next
      xp.Dispose()
      lvExtractTypes.Enabled = True
      btnExtract.Enabled = True

      ' Rescans so the newly written files appear in the parse lists.
      FindDataFiles()

      Dim dt_end As DateTime = Now
      Dim dt_string As String = dt_end.Subtract(dt_start).ToString
      ' Cuts the fraction from TimeSpan.ToString, for example "00:01:23.4567890" becomes
      ' "00:01:23".
      dt_string = dt_string.Substring(0, dt_string.IndexOf("."))
      If JobExtract = False Then
         MsgBox(String.Format("Time Elapsed {0}{1}{2} Records Extracted.", dt_string, vbCrLf, FormatNumber(tp, 0)), MsgBoxStyle.Information)
      End If
   End Sub

   Private Sub lvExtractTypes_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvExtractTypes.ItemCheck
      ' NewValue is the state the item is about to take, since the item's Checked has not changed
      ' yet when this event fires.
      ExtractRecords(e.Index).Checked = (e.NewValue = CheckState.Checked)
      btnExtract.Enabled = EnableExtract()
   End Sub

   ''' <summary>
   ''' True when ExtractRecords is a non-empty array with at least one checked record.
   ''' </summary>
   Private Function EnableExtract() As Boolean
      If ExtractRecords Is Nothing Then Return False
      If IsArray(ExtractRecords) = False Then Return False
      If ExtractRecords.Length = 0 Then Return False

      Dim c As Boolean = False
      For i As Integer = 0 To ExtractRecords.Length - 1
         If ExtractRecords(i).Checked = True Then
            c = True
         End If
      Next
      Return c
   End Function
#End Region

#Region "Tab: Parse"
   Private Sub btnOutputPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutputPath.Click
      Dim OutputPathFB As New FolderBrowserDialog()
      With OutputPathFB
         .Description = "Please locate where output should save."
         .RootFolder = System.Environment.SpecialFolder.Desktop
         .ShowNewFolderButton = True
         If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
         End If
         ParsePath = .SelectedPath
         lblOutputPath.Text = ParsePath
      End With
   End Sub

   Private Sub btnParseFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParseFind.Click
      FindDataFiles()
   End Sub

   ''' <summary>
   ''' Rebuilds both parse lists and DataFiles from the .xrdb4 files in ExtractPath. Each entry is
   ''' "version, tab, file name, tab, full path", and the selection handlers and FindDF split on the
   ''' tabs. Changing the selections here also resets OldData and NewData.
   ''' </summary>
   Private Sub FindDataFiles()
      lbParseNew.Items.Clear()
      lbParseOld.Items.Clear()
      DataFiles.Clear()

      ' The trailing tab gives the placeholder entries a third field, so Split gives at least
      ' three fields for every entry.
      lbParseNew.Items.Add("NONE" & Space(20) & vbTab & "<NO DATA FILE>" & vbTab)
      lbParseOld.Items.Add("SKIP" & Space(20) & vbTab & "<SKIP COMPARE>" & vbTab)

      Try
         ' A missing or unreadable extract path leaves only the placeholders.
         If My.Computer.FileSystem.DirectoryExists(ExtractPath) = False Then Exit Sub
      Catch ex As Exception
         Exit Sub
      End Try

      Dim ExtractData As DirectoryInfo = New DirectoryInfo(ExtractPath)

      Dim DFName As String

      'Find all datafiles
      Dim DataFileRE As New Regex(LastPlugin & ".+?\.xrdb4", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)
      For Each CurrentFile As FileInfo In ExtractData.GetFiles("*.xrdb4")
         Dim CurrentLE As New gzbFile(CurrentFile.FullName, FileMode.Open, System.IO.Compression.CompressionMode.Decompress)
         Dim CurrentHead As gzbFile.FileXRDB4Header
         Try
            ' Catch and Continue For still run the Finally, so the stream is closed on both paths.
            CurrentHead = CurrentLE.ReadHeader
         Catch ex As Exception
            Continue For
         Finally
            CurrentLE.Close()
         End Try

         ' Files whose header cannot be read or fails CheckDataFile are not listed.
         If CheckDataFile(CurrentHead) = False Then Continue For
         If chkParsePluginOnly.Checked AndAlso DataFileRE.IsMatch(CurrentFile.Name) = False Then Continue For

         DFName = pvStr(CurrentHead.FileVer, ".") & Space(10) & vbTab & CurrentFile.Name & vbTab & CurrentFile.FullName
         lbParseNew.Items.Add(DFName)
         lbParseOld.Items.Add(DFName)
         ' DataFiles is keyed by the display string, so an identical string is added only once.
         If DataFiles.ContainsKey(DFName) = False Then
            DataFiles.Add(DFName, CurrentFile.FullName)
         End If
      Next

      If lbParseOld.Items.Count > 1 Then lbParseOld.Items.RemoveAt(lbParseOld.Items.Count - 2)
      If lbParseNew.Items.Count > 1 Then lbParseNew.Items.RemoveAt(lbParseNew.Items.Count - 1)

      lbParseNew.SelectedIndex = lbParseNew.Items.Count - 1
      If lbParseOld.Items.Count > 1 Then
         lbParseOld.SelectedIndex = lbParseOld.Items.Count - 1
         DoEvents()
         lbParseOld.SelectedIndex = lbParseOld.Items.Count - 2
      Else
         lbParseOld.SelectedIndex = 0
      End If
      ' Parse is enabled unless the selected new-data entry is the NONE placeholder.
      btnParse.Enabled = Not lbParseNew.Items(lbParseNew.SelectedIndex).StartsWith("NONE")
   End Sub

   ''' <summary>
   ''' A click during a parse aborts it. Otherwise the handler checks the plugin, the output path
   ''' and the new data file, with the same job-mode exit rule as extraction. It then runs Parse()
   ''' and handles each result.
   ''' </summary>
   Public Sub btnParse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParse.Click
      TabControl1.SelectedIndex = 2
      If Parsing Then
         cParse.ForceAbort("Aborted by user")
         If JobParse Then
            Shutdown(ExitCodes.ParseAborted)
         Else
            Exit Sub
         End If
      End If

      If Plugin Is Nothing Then
         MsgBox("Plugin Required for parsing", MsgBoxStyle.Critical)
         If JobParse Then
            Shutdown(ExitCodes.InvalidPlugin)
         Else
            Exit Sub
         End If
      End If

      Try
         If My.Computer.FileSystem.DirectoryExists(ParsePath) = False Then Throw New Exception("")
      Catch ex As Exception
         MsgBox("Invalid Output Path", MsgBoxStyle.Critical)
         If JobParse Then
            Shutdown(ExitCodes.InvalidOutputPath)
         Else
            Exit Sub
         End If
      End Try

      Try
         If My.Computer.FileSystem.FileExists(NewData) = False Then Throw New Exception("")
      Catch ex As Exception
         MsgBox("New Datafile is invalid or missing", MsgBoxStyle.Critical)
         If JobParse Then
            Shutdown(ExitCodes.InvalidNewData)
         Else
            Exit Sub
         End If
      End Try

      btnParse.Text = "Abort"

      Dim dt_start As DateTime = Now
      cParse = New Parser(lblParseStatus, pbParse, cmbPri, chkDebugTrace.Checked)
      ' Applies the chosen priority through the same 4 - index mapping used by the combo handler.
      cParse.ForcePriority(CType(4 - cmbPri.SelectedIndex, ThreadPriority))
      Parsing = True
      Select Case cParse.Parse()
         Case Parser.ParserReturns.Parsing
            ' Parse() returned while still reporting Parsing, which is handled as an unexpected
            ' state.
            MsgBox("WTF? Still Parsing!", MsgBoxStyle.OkOnly)
            If JobParse Then
               Shutdown(ExitCodes.Unexpected)
            End If

         Case Parser.ParserReturns.Success
            lblParseStatus.Text = "Parse Success!"
            Dim dt_end As DateTime = Now
            Dim dt_string As String = dt_end.Subtract(dt_start).ToString
            dt_string = dt_string.Substring(0, dt_string.IndexOf("."))
            If JobParse = False Then
               MsgBox(String.Format("Time Elapsed {0}{1}{2} Records Parsed.", dt_string, vbCrLf, FormatNumber(TotalParsed, 0)), MsgBoxStyle.Information)
            End If

         Case Parser.ParserReturns.Aborted
            lblParseStatus.Text = "Parse Aborted!"
            cParse.Close("Parse Aborted by User")
            MsgBox("Parse Aborted!" & vbCrLf & cParse.AbortMsg, MsgBoxStyle.Exclamation)
            If JobParse Then
               Shutdown(ExitCodes.ParseAborted)
            End If

         Case Parser.ParserReturns.Crashed
            lblParseStatus.Text = "Plugin Crashed!"
            cParse.Close("Plugin Crashed!")
            MsgBox("Plugin Crashed!", MsgBoxStyle.Exclamation)
            If JobParse Then
               Shutdown(ExitCodes.PluginCrashed)
            End If

         Case Parser.ParserReturns.Failed
            lblParseStatus.Text = "Parse Failed!"
            ' A failed parse loads the trace file into the Debugger tab before the parser is
            ' closed.
            wbDebug.Navigate("file://" & AppPath() & "XRDB4-DebugTrace.htm")
            cParse.Close("Parse Failed!")
            If JobParse Then
               Shutdown(ExitCodes.Unexpected)
            End If
            MsgBox("Parse Failed! Debug Information was dumped to the 'Debugger' tab.", MsgBoxStyle.Exclamation)

      End Select
      ' Resets the shared parse state on every path that reaches this point, so the next click
      ' starts a new parse.
      cParse = Nothing
      btnParse.Text = "Parse"
      Parsing = False
      pbParse.Value = 0
   End Sub
#End Region

#Region "Tab: About"
   Private Sub rtfGPL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles rtfGPL.LinkClicked
      ' Opens the clicked link with the shell's default handler.
      System.Diagnostics.Process.Start(e.LinkText)
   End Sub
#End Region

   ''' <summary>
   ''' Selects the first entry whose full-path field matches DF, ignoring case. If nothing matches,
   ''' the selection is left unchanged.
   ''' </summary>
   Private Sub FindDF(ByVal lb As ListBox, ByVal DF As String)
      For i As Integer = 0 To lb.Items.Count - 1
         Dim lbdf As String = lb.Items(i)
         Dim items() As String = Split(lbdf, vbTab)
         If items(2).ToLower = DF.ToLower Then
            lb.SelectedIndex = i
            Exit For
         End If
      Next
   End Sub

#Region "Update Handlers"
   Private Sub lbParseOld_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbParseOld.SelectedIndexChanged
      ' SelectedIndex is -1 after the list is cleared, and such events are ignored.
      If lbParseOld.SelectedIndex < 0 Then Exit Sub
      Dim lbdf As String = lbParseOld.Items(lbParseOld.SelectedIndex)
      Dim items() As String = Split(lbdf, vbTab)

      ' The third field is the full path used for parsing; the second is the short name shown in
      ' the label.
      OldData = items(2)
      lblOldData.Text = items(1)
   End Sub

   Private Sub lbParseNew_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbParseNew.SelectedIndexChanged
      If lbParseNew.SelectedIndex < 0 Then Exit Sub
      Dim lbdf As String = lbParseNew.Items(lbParseNew.SelectedIndex)
      Dim items() As String = Split(lbdf, vbTab)

      NewData = items(2)
      lblNewData.Text = items(1)
   End Sub
#End Region

   Private Sub cmbPri_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPri.SelectedIndexChanged
      Try
         ' Changes the priority of a running parse. With no parse running, cParse is Nothing and
         ' the exception is swallowed.
         cParse.ForcePriority(CType(4 - cmbPri.SelectedIndex, ThreadPriority))
         DoEvents()
      Catch ex As Exception

      End Try
   End Sub

   Private Sub chkParsePluginOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkParsePluginOnly.CheckedChanged
      ' Rescans so the lists follow the plugin-only filter.
      FindDataFiles()
   End Sub

   Private Sub btnDebuggerReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDebuggerReload.Click
      ' Reloads the debug trace written by a failed parse.
      wbDebug.Navigate("file://" & AppPath() & "XRDB4-DebugTrace.htm")
   End Sub

   Private Sub btnUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdates.Click
      RunUpdater()
   End Sub

   Private Sub rtfGPL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtfGPL.TextChanged

   End Sub
End Class
