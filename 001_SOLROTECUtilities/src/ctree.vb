Public Module ctree

    ''' <summary>
    ''' Wraps the c-tree ISAM calls that read the ResourceDatabase files, plus readers for raw data
    ''' files that need no database.
    ''' </summary>
    Public Class RDBInterface
        Private Declare Function InitializeCtree Lib "CTREESTD.Dll" Alias "INTISAM" (ByVal buffers As Int16, ByVal Files As Int16, ByVal sectors As Int16) As Short
        Private Declare Function OpenCtreeDB Lib "CTREESTD.Dll" Alias "OPNIFIL" (ByRef ifilptr As IFIL) As Short
        Private Declare Function UnInitialize Lib "CTREESTD.Dll" Alias "CLISAM" () As Short
        Private Declare Function CloseDB Lib "CTREESTD.Dll" Alias "CLIFIL" (ByRef ifilptr As IFIL) As Short
        Private Declare Function FirstInSet Lib "CTREESTD.Dll" Alias "FRSSET" (ByVal keyno As Int16, ByRef target As DWORDKey, ByRef recptr As RecData, ByVal siglen As Int16) As Short
        Private Declare Function FirstInSet Lib "CTREESTD.Dll" Alias "FRSSET" (ByVal keyno As Int16, ByRef target As DWORDKey, ByRef recptr As Int32, ByVal siglen As Int16) As Short
        Private Declare Function NextInSet Lib "CTREESTD.Dll" Alias "NXTSET" (ByVal keyno As Int16, ByRef recptr As Int32) As Int16
        Private Declare Function GetVariableRecLength Lib "CTREESTD.Dll" Alias "GETVLEN" (ByVal datno As Int16) As Int32
        Private Declare Function ReadVariableLengthRec Lib "CTREESTD.Dll" Alias "REDVREC" (ByVal datno As Int16, ByVal recptr As Int32, ByVal bufsiz As Int32) As Int16
        Private Declare Function FirstKey Lib "CTREESTD.Dll" Alias "FRSKEY" (ByVal keyno As Int16, ByVal idxval As Int32) As Short
        Private Declare Function NextKey Lib "CTREESTD.Dll" Alias "NXTKEY" (ByVal keyno As Int16, ByVal idxval As Int32) As Short

        Private udtAODBfile As New IFIL
        Private udtAODBindex As New IIDX
        Private udtAODBseg As New ISEG2
        Private strIndexName As String
        Private Pins As New List(Of Runtime.InteropServices.GCHandle)

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Returns the count from Export. Returns 0 when the database fails to open and when
        ''' lngRecType is -1, because GenerateKeyList's result is not assigned.
        ''' </summary>
        Public Function DoExport(ByVal strAOPath As String, ByVal strDestPath As String, ByVal lngRecType As Integer) As Integer
            Dim intResult As Short
            ' ctree must be initialised before the file is opened and shut down only after it is
            ' closed. The calls below keep that order.
            intResult = InitializeCtree(6, 4, 4)
            ' Fills the structures that OPNIFIL reads, so it must run before the open.
            InitObjects(strAOPath & "\ResourceDatabase")
            intResult = OpenCtreeDB(udtAODBfile)
            If intResult <> 0 Then
                ' On a failed open only ctree is shut down, and no output file is created.
                intResult = UnInitialize()
                FreePins()
                Exit Function
            End If
            If lngRecType = -1 Then
                Call GenerateKeyList(strDestPath)
            Else
                DoExport = Export(strDestPath, lngRecType)
            End If
            CloseDB(udtAODBfile)
            UnInitialize()
            FreePins()
        End Function

        ''' <summary>
        ''' Each record has 4 skipped bytes, an Int32 name, an Int32 payload size, then the payload.
        ''' The first 12 payload bytes are dropped and the rest is saved under the record name.
        ''' strOutputPath is joined to the name as is, so it must end with a path separator.
        ''' </summary>
        Public Function SplitImages(ByVal strInputFile As String, ByVal strOutputPath As String)
            Dim farisBin As System.IO.FileStream
            Dim Reader As System.IO.BinaryReader
            Dim farisImage As System.IO.FileStream
            Dim ImageWriter As System.IO.BinaryWriter
            Dim lngSignature As Integer
            Dim bytBuffer() As Byte
            Dim lngSize As Integer
            Dim lngName As Integer
            Dim lngEndPos As Integer

            farisBin = New System.IO.FileStream(strInputFile, System.IO.FileMode.Open)
            Reader = New System.IO.BinaryReader(farisBin)       'read from the file
            Do While Reader.BaseStream.Position < Reader.BaseStream.Length
                bytBuffer = Reader.ReadBytes(4)
                lngName = Reader.ReadInt32
                lngSize = Reader.ReadInt32
                lngEndPos = Reader.BaseStream.Position
                bytBuffer = Reader.ReadBytes(12)
                bytBuffer = Reader.ReadBytes(6)
                ' This reads payload offsets 18 to 21 as a little-endian Int32.
                lngSignature = Reader.ReadInt32
                If lngSignature = &H4649464A Then
                    'ok, this is a .jfif file
                    Reader.BaseStream.Seek(-10, IO.SeekOrigin.Current)
                    farisImage = New System.IO.FileStream(strOutputPath & lngName & ".jfif", System.IO.FileMode.Create)
                    ImageWriter = New System.IO.BinaryWriter(farisImage)
                    ImageWriter.Write(Reader.ReadBytes(lngSize - 12))
                    farisImage.Close()
                    ImageWriter.Close()
                Else
                    'back up 10 bytes and then write the remainder of the file (size minus 12).
                    Reader.BaseStream.Seek(-10, IO.SeekOrigin.Current)
                    ' Any payload without that signature is saved as PNG unchecked.
                    farisImage = New System.IO.FileStream(strOutputPath & lngName & ".png", System.IO.FileMode.Create)
                    ImageWriter = New System.IO.BinaryWriter(farisImage)
                    ImageWriter.Write(Reader.ReadBytes(lngSize - 12))
                    farisImage.Close()
                    ImageWriter.Close()
                End If
                ' Seeking from the recorded start keeps records aligned, whatever the reads above
                ' consumed.
                Reader.BaseStream.Seek(lngEndPos + lngSize, IO.SeekOrigin.Begin)
            Loop
            farisBin.Close()
            Reader.Close()
        End Function

        ''' <summary>
        ''' Uses the same record header as SplitImages and writes one "name,value" line per marker
        ''' found in each payload. If Progress is given, it must sit on a parent control and accept
        ''' values 0 to 100.
        ''' </summary>
        Public Sub RipMeshes(ByVal inputfile As String, ByVal outputfile As String, Optional ByVal Progress As System.Windows.Forms.ProgressBar = Nothing)
            Dim farisBin As System.IO.FileStream
            Dim Reader As System.IO.BinaryReader
            Dim farisText As System.IO.FileStream
            Dim TextWriter As System.IO.StreamWriter
            Dim bytBuffer() As Byte
            Dim bytByte As Byte
            Dim intSection As Integer
            Dim lngName As Integer
            Dim lngSize As Integer
            Dim lngEndPos As Integer
            Dim intProgress As Integer

            farisBin = New System.IO.FileStream(inputfile, System.IO.FileMode.Open)
            Reader = New System.IO.BinaryReader(farisBin)       'read from the file
            farisText = New System.IO.FileStream(outputfile, System.IO.FileMode.Create)
            TextWriter = New System.IO.StreamWriter(farisText)
            Do While Reader.BaseStream.Position < Reader.BaseStream.Length
                If Reader.BaseStream.Position > 0 Then
                    Dim intNewProgress As Integer
                    ' This is the rounded percent of input read, e.g. 3,000 of 10,000 bytes gives
                    ' 30.
                    intNewProgress = Math.Round(Math.Round((Reader.BaseStream.Position / Reader.BaseStream.Length) * 100, 0))
                    ' Only rising multiples of 10 are shown. A jump past one, say 29 to 31, shows
                    ' nothing for that step.
                    If intNewProgress > intProgress AndAlso intNewProgress Mod 10 = 0 Then
                        intProgress = intNewProgress
                        If Progress IsNot Nothing Then
                            Progress.Value = intProgress
                            Progress.Refresh()
                            Progress.Parent.Refresh()
                        End If
                        Console.WriteLine(intProgress & "%")
                    End If
                End If
                bytBuffer = Reader.ReadBytes(4)
                lngName = Reader.ReadInt32
                lngSize = Reader.ReadInt32
                lngEndPos = Reader.BaseStream.Position
                ' Scans for the byte sequence 54 69 0F 00. A byte that breaks the sequence resets
                ' it, and a 54 always starts a new match.
                Do While Reader.BaseStream.Position < lngEndPos + lngSize
                    bytByte = Reader.ReadByte
                    If bytByte = &H54 Then
                        intSection = 1
                    ElseIf intSection = 1 AndAlso bytByte = &H69 Then
                        intSection = 2
                    ElseIf intSection = 2 AndAlso bytByte = 15 Then
                        intSection = 3
                    ElseIf intSection = 3 AndAlso bytByte = 0 Then
                        'skip 13 bytes, then the next int32 is written out with the name
                        bytBuffer = Reader.ReadBytes(13)
                        TextWriter.WriteLine(lngName & "," & Reader.ReadInt32)
                        intSection = 0
                    Else
                        intSection = 0
                    End If
                Loop
                ' A match near the payload end reads past it, so this seek is what realigns to the
                ' next record.
                Reader.BaseStream.Seek(lngEndPos + lngSize, IO.SeekOrigin.Begin)
            Loop
            Reader.Close()
            farisBin.Close()
            TextWriter.Close()
            farisText.Close()
        End Sub
        ''' <summary>
        ''' Reads records of 16 skipped bytes and seven Int32 fields, groups perks into lines, and
        ''' writes a tab-separated table sorted by PerkID.
        ''' </summary>
        Public Sub RipPerks(ByVal strInputFile As String, ByVal strOutputFile As String)
            Dim Reader As System.IO.BinaryReader
            Dim FS As System.IO.FileStream
            Dim SL As System.Collections.SortedList
            Dim de As System.Collections.DictionaryEntry
            Dim sb As New System.Text.StringBuilder
            ' Ten slots, of which only slots 0 to 8 are written, matching the nine header columns.
            Dim iRec() As Integer = New Integer(9) {}
            Dim enu As System.Collections.IDictionaryEnumerator
            Dim i As Integer
            Dim sw As System.IO.StreamWriter

            FS = New System.IO.FileStream(strInputFile, System.IO.FileMode.Open)
            Reader = New System.IO.BinaryReader(FS)

            SL = New System.Collections.SortedList()

            While Reader.BaseStream.Length > Reader.BaseStream.Position
                Try
                    Reader.ReadBytes(16)
                    iRec(0) = Reader.ReadInt32()
                    Reader.ReadInt32()
                    iRec(1) = Reader.ReadInt32()
                    iRec(2) = Reader.ReadInt32()
                    If SL.ContainsKey(iRec(2)) Then
                        iRec(3) = SL.Item(iRec(2))(3)
                    Else
                        iRec(3) = iRec(0)
                    End If
                    If SL.ContainsKey(iRec(2)) Then
                        iRec(4) = SL.Item(iRec(2))(4) + 1
                    Else
                        iRec(4) = 1
                    End If

                    ' The file stores ExtReq before ProfReq, and the slots follow the header's
                    ' column order.
                    iRec(6) = Reader.ReadInt32()
                    iRec(5) = Reader.ReadInt32()
                    iRec(7) = Reader.ReadInt32()
                    iRec(8) = Reader.ReadInt32()
                    ' The first record with a given PerkID wins; later duplicates are dropped.
                    If Not SL.ContainsKey(iRec(0)) Then
                        ' Clone is needed because iRec is reused for every record. Without it,
                        ' every entry would share the last values read.
                        SL.Add(iRec(0), iRec.Clone)
                    End If
                Catch ex As Exception

                End Try
            End While

            Reader.Close()
            FS.Close()

            sb.Append("PerkID" & vbTab & "ItemID" & vbTab & "ReqID" & vbTab & "LineID" & vbTab & "LinePos" & vbTab & "ProfReq" & vbTab & "ExtReq" & vbTab & "Special" & vbTab & "Cost" & vbNewLine)
            enu = SL.GetEnumerator
            While enu.MoveNext
                de = enu.Current
                iRec = CType(de.Value, Integer())
                For i = 0 To iRec.GetUpperBound(0) - 1
                    If i > 0 Then sb.Append(vbTab)
                    sb.Append(iRec(i))
                Next
                sb.Append(vbNewLine)
            End While

            FS = New System.IO.FileStream(strOutputFile, System.IO.FileMode.Create)
            sw = New System.IO.StreamWriter(FS)
            sw.Write(sb.ToString)
            sw.Close()
            FS.Close()

        End Sub

        Private Structure RecData
            Public Data() As Byte
        End Structure

        Private Structure DWORDKey
            Public Bytes As Int32
        End Structure

        ''' <summary>
        ''' Reverses the byte order on a little-endian host and leaves the value unchanged on a
        ''' big-endian one. Example: 1 becomes 16777216.
        ''' </summary>
        Private Function SwapEndian(ByVal lngIn As Int32) As Int32
            Dim bytInput() As Byte
            bytInput = BitConverter.GetBytes(lngIn)
            If BitConverter.IsLittleEndian Then
                Array.Reverse(bytInput)
            End If
            Return BitConverter.ToInt32(bytInput, 0)
        End Function

        ''' <summary>
        ''' Writes the raw bytes of every record of type lngRecType back to back into one file.
        ''' Returns one more than the records visited: 3 records give 4, none give 1.
        ''' </summary>
        Private Function Export(ByVal strPath As String, ByVal lngRecType As Integer) As Integer
            'just dump everything to disk
            Dim idx As DWORDKey
            Dim lngSize As Int32
            Dim lngCount As Integer
            Dim intResult As Int16
            Dim intSuccess As Int16
            Dim fs As IO.FileStream
            Dim bwrite As IO.BinaryWriter
            Dim bytTemp() As Byte
            Dim tmpAddr As Int32
            Dim lngPtr As Int32
            Dim item As String

            fs = New IO.FileStream(strPath, IO.FileMode.Create)
            bwrite = New IO.BinaryWriter(fs)
            lngCount = 1
            intSuccess = 0
            ' The type is swapped to big-endian before it is used as the key value.
            idx.Bytes = SwapEndian(lngRecType)
            ' This holds 1,000,001 bytes.
            ReDim bytTemp(1000000)  'initial size
            item = ""
            tmpAddr = AddrOf(item)
            ' Significant length 4 matches only the first key segment, so the set is every record
            ' of this type. The key number is the data file number plus one.
            intSuccess = FirstInSet(udtAODBfile.tfilno + 1, idx, tmpAddr, 4)
            Do While intSuccess = 0
                lngSize = GetVariableRecLength(udtAODBfile.tfilno)
                If lngSize > bytTemp.Length Then ReDim bytTemp(lngSize - 1)
                lngPtr = AddrOf(bytTemp)
                intResult = ReadVariableLengthRec(udtAODBfile.tfilno, lngPtr, lngSize)
                ' A record that fails to read is skipped but still counted.
                If intResult = 0 Then
                    bwrite.Write(bytTemp, 0, lngSize)
                End If
                lngCount += 1
                tmpAddr = AddrOf(item)
                intSuccess = NextInSet(udtAODBfile.tfilno + 1, tmpAddr)
            Loop
            bwrite.Close()
            Export = lngCount
        End Function
        ''' <summary>
        ''' Walks the index in key order and writes one "type&lt;TAB&gt;count" line per run of keys
        ''' with the same type. Example: types 5, 5, 7 give "5 2" and "7 1". When no first key is
        ''' found, one "0 0" line is written. Always returns -1.
        ''' </summary>
        Private Function GenerateKeyList(ByVal strPath As String) As Integer
            Dim fs As IO.FileStream
            Dim swrite As IO.StreamWriter
            Dim lngType As Integer
            Dim lngCount As Integer
            ' keys(0) receives the type and keys(1) the second segment, both big-endian.
            Dim keys(2) As Int32
            Dim lngNext As Int16
            Dim lngInt As Int32
            fs = New IO.FileStream(strPath, IO.FileMode.Create)
            swrite = New IO.StreamWriter(fs)

            lngCount = 0
            lngNext = 0
            If FirstKey(udtAODBfile.tfilno + 1, AddrOf(keys)) = 0 Then
                lngType = SwapEndian(keys(0))
                lngCount = 1

                lngNext = NextKey(udtAODBfile.tfilno + 1, AddrOf(keys))
                ' The loop ends when NextKey finds no further key.
                Do While lngNext = 0
                    lngInt = SwapEndian(keys(0))
                    If lngInt <> lngType Then
                        swrite.WriteLine(lngType & vbTab & lngCount)
                        lngType = lngInt
                        lngCount = 0
                    End If
                    lngCount += 1
                    lngNext = NextKey(udtAODBfile.tfilno + 1, AddrOf(keys))
                    'in case of infinite loop, kill it here
                    If lngCount > 500000 Then
                        MsgBox("Too big!!")
                        Exit Do
                    End If
                Loop
            End If
            ' Writes the last run, which the loop itself never flushes.
            swrite.WriteLine(lngType & vbTab & lngCount)
            swrite.Close()
            fs.Close()
            GenerateKeyList = -1
        End Function

        Private Function DecodeDataChunk(ByVal strIn As String) As Object
            Dim lngR As Long
            Dim lngWorking As Long
            Dim strOutput As String
            lngWorking = CLng(Mid(strIn, 5, 4))
            strOutput = Mid(strIn, 1, 24)
            For lngR = 25 To Len(strIn)
                lngWorking *= 16850947
                lngWorking = lngWorking Mod 21023087759
                strOutput = CLng(strOutput & Mid(strIn, lngR, 1)) Xor lngWorking
            Next lngR
        End Function

        ''' <summary>
        ''' The segment and index must be filled before their addresses are stored in the index and
        ''' file structures.
        ''' </summary>
        Private Sub InitObjects(ByVal strDBPath As String)
            'Set data structures and decl things
            strIndexName = "ItemIdx"
            udtAODBseg.soffset = 0          'start at 0
            udtAODBseg.slength = 4          'length of 4
            udtAODBseg.segmode = 1          'descending
            udtAODBseg.soffset2 = 4
            udtAODBseg.slength2 = 4
            udtAODBseg.segmode2 = 1

            'INDEX DECLARATION
            udtAODBindex.ikeylen = 8            '4 bytes for each of the two int32s
            udtAODBindex.ikeytyp = 0            'standard
            udtAODBindex.ikeydup = 0            'no duplicates
            udtAODBindex.inulkey = 0            'nope, nulls not allowed
            udtAODBindex.iempchr = 0            'always 0
            udtAODBindex.inumseg = 2            'two segments
            udtAODBindex.ridxnam = AddrOf(Text.Encoding.Default.GetBytes(strIndexName & vbNullChar)) 'address of the index name, as ANSI bytes
            udtAODBindex.aidxnam = 0            'isam, don't set it at all...
            udtAODBindex.altseq = 0             'not using an alternate collating sequence
            udtAODBindex.pvbyte = 0             'no unique values either
            udtAODBindex.seg = AddrOf(udtAODBseg)       'address of the whole segment structure

            'FILE DECLARATION 
            udtAODBfile.pfilnam = strDBPath 'sets the path to the file
            udtAODBfile.dfilno = -1             'latest...
            udtAODBfile.dreclen = 4             'record size
            udtAODBfile.dxtdsiz = 4096          'set extended file size to 4 kb 
            udtAODBfile.dfilmod = 199           '199 = (128+64+4+2+1) = a+b
            udtAODBfile.dnumidx = 1             'A single index, but IIRC, more than 1 can be specified
            udtAODBfile.ixtdsiz = 4096          'extended index size in bytes, must be power of 2 
            udtAODBfile.ifilmod = 67            ' 67 = (64 + 2 + 1) = a+(c+d)
            udtAODBfile.ix = AddrOf(udtAODBindex)
            udtAODBfile.rfstfld = "Type"
            udtAODBfile.rlstfld = "Blob"
            udtAODBfile.tfilno = 0              'just because   
        End Sub

        ''' <summary>
        ''' Passed by reference to the DLL, so field order and widths must stay as they are.
        ''' </summary>
        Private Structure IFIL
            Public pfilnam As String            'pointer to zero terminated filename
            Public dfilno As Int16              'set to NOVALUE (-1) to use latest version of data file
            Public dreclen As Int16             'record length
            Public dxtdsiz As Int16             'Extent length data file
            Public dfilmod As Int16             'file mode-not yet used for data file
            Public dnumidx As Int16             'number of indexes on file
            Public ixtdsiz As Int16             'extent length for index file
            Public ifilmod As Int16             'mode for the file
            Public ix As Int32                  'address of the index, see VB doc chapter 4 for more info
            Public rfstfld As String            'first field
            Public rlstfld As String            'last field
            Public tfilno As Int16              'temp file number, always just set it to 0
        End Structure

        ''' <summary>
        ''' Referenced by address from IFIL.ix, so the layout must stay as it is.
        ''' </summary>
        Private Structure IIDX
            Public ikeylen As Int16     'key length
            Public ikeytyp As Int16     'key type
            Public ikeydup As Int16     'duplicates flag
            Public inulkey As Int16     'null key flag
            Public iempchr As Int16     'empty character
            Public inumseg As Int16     'number of segments
            Public seg As Int32         'address of the segment structure (whole structure not first index)
            Public ridxnam As Int32     'address of the index name
            Public aidxnam As Int32     'alternate key name (see reference doc)
            Public altseq As Int32      'pointer to an alternate collating sequence (not using it)
            Public pvbyte As Int32      'unique value... ? (doc says reserved for future use)
        End Structure

        ''' <summary>
        ''' Two segments in one structure, matching inumseg = 2.
        ''' </summary>
        Private Structure ISEG2
            Public soffset As Int16     'offset from first byte in the data record, this is the first segment - counting starts at 0!
            Public slength As Int16     'length of segment starting at seg offset
            Public segmode As Int16     'mode of comparison 0 = ascending order, 1 = descending order
            Public soffset2 As Int16    'offset of second segment in the bytes
            Public slength2 As Int16    'length of second segment
            Public segmode2 As Int16    'mode of comparison for second segment
        End Structure

        ''' <summary>
        ''' Pins the object until FreePins and returns its address. ToInt32 throws OverflowException
        ''' on an address above 32 bits, so this assumes a 32-bit process.
        ''' </summary>
        Private Function AddrOf(ByRef objIn As Object) As Int32
            Dim Pin As Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(objIn, Runtime.InteropServices.GCHandleType.Pinned)
            Pins.Add(Pin)
            Return Pin.AddrOfPinnedObject.ToInt32
        End Function

        ''' <summary>
        ''' Frees every pin that AddrOf took; DoExport calls it once ctree no longer uses them.
        ''' </summary>
        Private Sub FreePins()
            For Each Pin As Runtime.InteropServices.GCHandle In Pins
                Pin.Free()
            Next
            Pins.Clear()
        End Sub

    End Class


End Module
