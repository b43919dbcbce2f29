' Indexes the resource database's records by type and copies the records of a requested type into
' one compressed output file. The constructor lists the data files in name order, follows the
' index file's chain of blocks to build IDX, and writes the output header. Export reads each
' record's header and body through SegRead, can decode the body, folds an MD5 hash into a checksum
' and writes a framed record. Dispose writes a closing frame and closes the files. SegRead keeps
' the current data file in dat_file_index, so each body read depends on the header read just
' before it.
Imports System.IO
Imports System.IO.Compression
Imports System.BitConverter
Imports System.Math
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Public Class XTrees
    Dim GZB As gzbFile
    Dim PB As ProgressBar
    ''' <summary>
    ''' Maps a record type, held as a decimal string, to its positions in the order the index lists
    ''' them.
    ''' </summary>
    Dim IDX As New Dictionary(Of String, List(Of Integer))
    Dim DAT As New List(Of bFile)
    ''' <summary>
    ''' Read from the index header and used as the start position inside every data file after the
    ''' first.
    ''' </summary>
    Dim BlockOffset As Integer
    ''' <summary>
    ''' The share of the combined offset space that each data file covers.
    ''' </summary>
    Dim DataFileSize As Integer
    Dim SizeFix As Integer = 12

    ''' <summary>
    ''' Set by a header read in SegRead and reused by the reads that follow it.
    ''' </summary>
    Dim dat_file_index As Integer
    Public Sub New(ByVal pbMarqee As ProgressBar)
        PB = pbMarqee
        PB.Style = ProgressBarStyle.Marquee
        ' The dot is a regex wildcard and the match may fall anywhere in the full path.
        Dim DatFileRegex As New Regex("ResourceDatabase.dat")

        Dim idx_file As bFile
        Dim files As System.IO.DirectoryInfo = _
            New System.IO.DirectoryInfo(AOPath & "\cd_image\data\db")

        ' OPEN DATABASE.DAT COMPONENT
        For Each dbf As FileInfo In files.GetFiles("ResourceDatabase.*").OrderBy(Function(f) f.Name, StringComparer.Ordinal)
            If DatFileRegex.IsMatch(dbf.FullName) Then
                DAT.Add(New bFile(dbf.FullName))
            End If
        Next

        idx_file = New bFile(AOPath & RDBPATH & ".idx")
        idx_file.Stream.BaseStream.Seek(12, SeekOrigin.Begin)
        BlockOffset = idx_file.Stream.ReadInt32

        idx_file.Stream.BaseStream.Seek(184, SeekOrigin.Begin)
        DataFileSize = idx_file.Stream.ReadInt32
        ' A stored -1 means the first data file's length is used as the span.
        If DataFileSize = -1 Then DataFileSize = DAT(0).Stream.BaseStream.Length
        Dim FirstOffset As Integer
        idx_file.Stream.BaseStream.Seek(72, SeekOrigin.Begin)
        FirstOffset = idx_file.Stream.ReadInt32

        ' Each block starts with the position of the next block, and a zero there ends the chain.
        idx_file.Stream.BaseStream.Seek(FirstOffset, SeekOrigin.Begin)
        Dim NextBlock, Records As Integer
        Dim EntryCount As Short
        Dim RecID As String
        Do
            Main.DoEvents()
            NextBlock = idx_file.Stream.ReadInt32
            If NextBlock = 0 Then
                Exit Do
            End If
            idx_file.Stream.ReadInt32()
            EntryCount = idx_file.Stream.ReadInt16
            idx_file.Stream.ReadBytes(8)
            ' Each entry is a position and a big-endian type, plus one more int only when the
            ' position is positive.
            For Records = EntryCount To 1 Step -1
                Dim RecPos As Integer = idx_file.Stream.ReadInt32
                RecID = SwapEndian(idx_file.Stream.ReadInt32)
                If RecPos > 0 Then
                    idx_file.Stream.ReadInt32()
                    ' A repeated type appends to its list, so its positions stay in index order.
                    If IDX.ContainsKey(RecID) Then
                        IDX.Item(RecID).Add(RecPos)
                    Else
                        Dim TempList As New List(Of Integer)
                        TempList.Add(RecPos)
                        IDX.Add(RecID, TempList)
                    End If
                End If
            Next
            idx_file.Stream.BaseStream.Seek(NextBlock, SeekOrigin.Begin)
        Loop
        idx_file.Stream.Close()

        ' Dots become dashes in both parts, so a value of 1.2 is written as 1-2.
        Dim FN As String = String.Format("{0}\{1}_{2}.xrdb4", ExtractPath, LastPlugin.Replace(".", "-"), CurrentPatch.Replace(".", "-"))
        GZB = New gzbFile(FN, FileMode.Create, CompressionMode.Compress)
        GZB.WriteHeader()
    End Sub

    Public Function Export(ByVal RecType As Integer, ByVal Decode As Boolean) As Integer
        Dim MD5 As New MD5CryptoServiceProvider()
        Dim Counter As Integer = 0

        Dim myKey As String = CStr(RecType)
        ' A type that is not in the index exports nothing.
        If IDX.ContainsKey(myKey) = False Then Return 0
        Dim KeyList As List(Of Integer) = IDX.Item(myKey)

        For Each ItemOffset As Integer In KeyList
            ' Under Mono each DoEvents waits about 15 ms, so the form is served every 256 records.
            If Counter Mod 256 = 0 Then Main.DoEvents()

            Dim lOffset As ULong = Abs(ItemOffset)
            ' A 34-byte header read with CalcDF picks the data file and seeks to the record.
            Dim lHD As Byte() = SegRead(34, lOffset, True)
            Dim ItemInstance As Integer = BitConverter.ToInt32(lHD, 10)
            Dim ItemID As Integer = BitConverter.ToInt32(lHD, 14)
            ' The stored length is reduced by SizeFix to give the number of body bytes that
            ' follow.
            Dim Length As Integer = BitConverter.ToInt32(lHD, 18) - SizeFix
            ' Reads on from the end of the header and may cross into the next data file.
            Dim Data As Byte() = SegRead(Length)
            If Decode Then Decode_Item_Data(lHD, Data)

            ' The two 8-byte halves of the hash are XORed into a single 64-bit checksum.
            Dim hash As Byte() = MD5.ComputeHash(Data, 0, Length)
            Dim hPart0 As UInt64 = BitConverter.ToUInt64(hash, 0)
            Dim hPart1 As UInt64 = BitConverter.ToUInt64(hash, 8)
            Dim Checksum As UInt64 = hPart0 Xor hPart1

            GZB.Write(&HDEADF00D)
            GZB.Write(ItemInstance)
            GZB.Write(ItemID)
            GZB.Write(Length)
            GZB.Write(Checksum)
            GZB.Write(Data, 0, Length)

            Counter += 1
        Next
        Return Counter
    End Function

    Public Sub Dispose()
        Dim Zero As Integer = 0
        ' Ends the output with the marker followed by zero fields.
        GZB.Write(&HDEADF00D)
        GZB.Write(Zero)
        GZB.Write(Zero)
        GZB.Write(Zero)
        GZB.Write(Zero)
        GZB.Write(Zero)
        GZB.Close()
        For Each F As bFile In DAT
            F.Stream.Close()
        Next
        PB.Style = ProgressBarStyle.Blocks
    End Sub

    Private Function SwapEndian(ByVal lngIn As Integer) As Integer
        Dim SwapBuffer As Byte() = GetBytes(lngIn)
        If IsLittleEndian Then Array.Reverse(SwapBuffer)
        Return ToInt32(SwapBuffer, 0)
    End Function

    Private Function SwapEndian(ByVal lngIn As UInteger) As UInteger
        Dim SwapBuffer As Byte() = GetBytes(lngIn)
        If IsLittleEndian Then Array.Reverse(SwapBuffer)
        Return ToUInt32(SwapBuffer, 0)
    End Function

    Private Function SegRead(ByVal Count As Integer, Optional ByVal Offset As ULong = 0, Optional ByVal CalcDF As Boolean = False) As Byte()
        Dim CurLen As Integer
        Dim NextLen As Integer

        Dim CurBuff As Byte()
        Dim NextBuff As Byte()

        If CalcDF Then
            ' With DataFileSize 1000 and BlockOffset 16, offset 2500 gives file 2 and local
            ' position 2500 - 2000 + 16 = 516. In file 0 the offset is used as it is.
            dat_file_index = Floor(Offset / DataFileSize)
            If dat_file_index > 0 Then
                Offset = Offset - (DataFileSize * dat_file_index) + BlockOffset
            End If
            DAT(dat_file_index).Stream.BaseStream.Seek(Offset, SeekOrigin.Begin)
        End If
        Dim eofSeek As ULong = DAT(dat_file_index).Stream.BaseStream.Length
        Dim CurrSeek As ULong = DAT(dat_file_index).Stream.BaseStream.Position
        ' When the read would pass the end of the file, it takes the remainder from the current
        ' file and the rest from the next file, starting at BlockOffset. For example, at position
        ' 990 in a 1000-byte file, a 34-byte read takes 10 bytes here and 24 from the next file.
        If CurrSeek + Count <= eofSeek Then
            Return DAT(dat_file_index).Stream.ReadBytes(Count)
        Else
            CurLen = eofSeek - CurrSeek
            CurBuff = DAT(dat_file_index).Stream.ReadBytes(CurLen)
            DAT(dat_file_index + 1).Stream.BaseStream.Seek(BlockOffset, SeekOrigin.Begin)
            NextLen = Count - CurLen
            NextBuff = DAT(dat_file_index + 1).Stream.ReadBytes(NextLen)
            ' The next read without CalcDF goes on in the file this one ended in.
            dat_file_index += 1
            Return ArrayMerge(CurBuff, NextBuff)
        End If
    End Function

    Private Function ArrayMerge(ByVal Buffer1 As Byte(), ByVal Buffer2 As Byte()) As Byte()
        Dim Buffer3(Buffer1.Length + Buffer2.Length - 1) As Byte
        Array.Copy(Buffer1, 0, Buffer3, 0, Buffer1.Length)
        Array.Copy(Buffer2, 0, Buffer3, Buffer1.Length, Buffer2.Length)
        Return Buffer3
    End Function

    ''' <summary>
    ''' Seeds a key from the item ID at header offset 14. For each byte it multiplies the key,
    ''' reduces it by the modulus, and XORs the key's low byte into the data. The key stays below
    ''' the modulus, so the product fits in a ULong. Applying the same steps again gives back the
    ''' input.
    ''' </summary>
    Private Sub Decode_Item_Data(ByVal Header As Byte(), ByRef rData As Byte())
        Dim y As Integer
        Dim DecodeKey As ULong

        Dim ItemID = BitConverter.ToInt32(Header, 14)
        DecodeKey = ItemID
        For y = 0 To rData.Length - 1
            DecodeKey = DecodeKey * 16850947
            DecodeKey = DecodeKey Mod 21023087759UL
            rData(y) = rData(y) Xor (DecodeKey And &HFF)
        Next
    End Sub
End Class

''' <summary>
''' Opens a file read-only while still letting other readers share it. Callers read and close the
''' file through the BinaryReader.
''' </summary>
Public Class bFile
    Private FS As FileStream
    Private BR As BinaryReader

    Public Sub New(ByVal FileName As String)
        FS = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        BR = New BinaryReader(FS)
    End Sub

    Public ReadOnly Property Stream As BinaryReader
        Get
            Return BR
        End Get
    End Property
End Class
