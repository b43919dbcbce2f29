Imports System.IO
Imports System.IO.Compression

Public NotInheritable Class gzbFile
    Private FS As FileStream
    Private BR As BinaryReader
    Private BW As BinaryWriter
    Private GZ As GZipStream

    ''' <summary>Constructor</summary>
    ''' <param name="FileName">Path to GZ file</param>
    ''' <param name="FileMode">FileMode.Open for reading; FileMode.Create for writing</param>
    ''' <param name="CompressionMode">CompressionMode.Decompress for reading; CompressionMode.Compress for writing</param>
    Public Sub New(ByVal FileName As String, ByVal FileMode As FileMode, ByVal CompressionMode As CompressionMode)
        ' FileShare.Read lets other processes read the file while it is open, but not write it. A
        ' file opened to decompress is only read, so it can be read-only or open elsewhere too.
        FS = New FileStream(FileName, FileMode, IIf(CompressionMode = CompressionMode.Compress, FileAccess.ReadWrite, FileAccess.Read), FileShare.Read)
        BR = New BinaryReader(FS)
        If FS.CanWrite Then BW = New BinaryWriter(FS)
        ' Every Read and Write method goes through GZ, so all fields are compressed; BR and BW sit
        ' on the raw file stream.
        GZ = New GZipStream(FS, CompressionMode)
    End Sub
    Public Sub Close()
        ' GZ closes first so a compressing stream can flush its final block into FS before FS is
        ' closed.
        GZ.Close()
        GZ.Dispose()
        BR.Close()
        If BW IsNot Nothing Then BW.Close()
        FS.Close()
        FS.Dispose()
        MyBase.Finalize()
    End Sub

    ''' <summary>Write Byte Array to gzb File</summary>
    ''' <param name="Buffer">Array of bytes to write</param>
    ''' <param name="Offset">(Optional) Buffer Read Offset</param>
    ''' <param name="Count">(Optional) Number of bytes to write (-1 for entire length)</param>
    Public Sub Write(ByVal Buffer() As Byte, Optional ByVal Offset As Integer = 0, Optional ByVal Count As Integer = -1)
        ' A Count of -1 writes from Offset to the end, e.g. a 10-byte buffer at Offset 4 writes 6
        ' bytes.
        GZ.Write(Buffer, Offset, IIf(Count = -1, Buffer.Length - Offset, Count))
    End Sub
    ''' <summary>Write 32 bit Integer to gzb File</summary>
    ''' <param name="Value">Number to Write</param>
    Public Sub Write(ByVal Value As Integer)
        ' BitConverter uses the platform byte order; ReadInt32 must decode with the same order.
        Dim B() As Byte = BitConverter.GetBytes(Value)
        GZ.Write(B, 0, B.Length)
    End Sub
    ''' <summary>Write 64 bit UInteger to gzb File</summary>
    ''' <param name="Value">Number to Write</param>
    Public Sub Write(ByVal Value As ULong)
        Dim B() As Byte = BitConverter.GetBytes(Value)
        GZ.Write(B, 0, B.Length)
    End Sub

    ''' <summary>Write File Header to gzb File</summary>
    ''' <remarks>Write File Header to gzb File for each new DB File Version</remarks>
    Public Sub WriteHeader()
        ' The header is four Int32s (16 bytes) in the order Marker, IDTag, Version, FileVer, which
        ' is the order ReadHeader expects. FileVer packs CurrentPatch, e.g. "18.08.52" becomes
        ' 18085200.
        Dim H As New FileXRDB4Header
        With H
            .Marker = DEADC0DE
            .IDTag = XRDB
            .Version = VerNum
            .FileVer = pvInt(CurrentPatch)
            Write(.Marker) : Write(.IDTag) : Write(.Version) : Write(.FileVer)
        End With
    End Sub
    ''' <summary>Write Disk Record to gzb File</summary>
    ''' <param name="fXRDB4">A FileXRDB4Record Structure to write</param>
    Public Sub WriteRecord(ByVal fXRDB4 As FileXRDB4Record)
        ' The marker is overwritten whatever the caller set. The record layout is four Int32s and
        ' one UInt64 (24 bytes), then the whole RecordData array, so RecordLen must equal
        ' RecordData.Length or later reads lose alignment.
        fXRDB4.MarkerTag = DEADC0DE
        Write(fXRDB4.MarkerTag)
        Write(fXRDB4.RecordType)
        Write(fXRDB4.RecordNum)
        Write(fXRDB4.RecordLen)
        Write(fXRDB4.RecordCRC)
        Write(fXRDB4.RecordData)
    End Sub

    ''' <summary>Read Byte Array from gzb File</summary>
    ''' <param name="Count">Number of Bytes to read</param>
    ''' <returns>Array of Bytes</returns>
    Public Function Read(ByVal Count As Integer) As Byte()
        ' A negative count, such as one from a corrupt RecordLen, is rejected before any buffer is
        ' allocated.
        If Count < 0 Then Throw New InvalidDataException("Invalid byte count: " & Count)
        Using MS As New MemoryStream
            ' The chunk size is capped at 81920 bytes no matter how large Count is.
            Dim Chunk(Math.Min(Count, 81920)) As Byte
            Dim Remaining As Integer = Count
            Do While Remaining > 0
                ' GZipStream.Read can return fewer bytes than asked for, so this loops until Count
                ' bytes are gathered; a zero return before then means the stream ended inside a
                ' record.
                Dim N As Integer = GZ.Read(Chunk, 0, Math.Min(Remaining, Chunk.Length))
                If N <= 0 Then Throw New EndOfStreamException()
                MS.Write(Chunk, 0, N)
                Remaining -= N
            Loop
            Dim B(Count - 1) As Byte
            ' GetBuffer returns the stream's internal array, which can be longer than the data
            ' written, so only the first Count bytes are copied out.
            Array.Copy(MS.GetBuffer(), B, Count)
            Return B
        End Using
    End Function
    ''' <summary>Fills B from the GZip stream, which can return fewer bytes than asked for; a stream that ends first throws, as Read does.</summary>
    Private Sub Fill(ByVal B() As Byte)
        Dim N As Integer = 0, R As Integer
        Do While N < B.Length
            R = GZ.Read(B, N, B.Length - N) : N += R
            If R <= 0 Then Throw New EndOfStreamException()
        Loop
    End Sub
    ''' <summary>Read 32 bit Integer from gzb File</summary>
    ''' <returns>32 bit Integer</returns>
    Public Function ReadInt32() As Integer
        Dim B(3) As Byte
        Fill(B)
        Return BitConverter.ToInt32(B, 0)
    End Function
    ''' <summary>Read 64 bit UInteger from gzb File</summary>
    ''' <returns>64 bit UInteger</returns>
    Public Function ReadUInt64() As ULong
        Dim B(7) As Byte
        Fill(B)
        Return BitConverter.ToUInt64(B, 0)
    End Function

    ''' <summary>Read File Header from gzb File</summary>
    ''' <returns>A FileXRDB4Header structure</returns>
    Public Function ReadHeader() As FileXRDB4Header
        ' Member initializers run in the order written, so the four reads consume the header in
        ' file order.
        Return New FileXRDB4Header With { _
            .Marker = ReadInt32(), _
            .IDTag = ReadInt32(), _
            .Version = ReadInt32(), _
            .FileVer = ReadInt32() _
        }
    End Function
    ''' <summary>Read Disk Record from gzb File</summary>
    Public Function ReadRecord() As FileXRDB4Record
        Dim R As New FileXRDB4Record
        With R
            .MarkerTag = ReadInt32()
            .RecordType = ReadInt32()
            .RecordNum = ReadInt32()
            .RecordLen = ReadInt32()
            .RecordCRC = ReadUInt64()
            ' RecordLen must be read before RecordData because it sizes the data read; the field
            ' order here must match WriteRecord.
            .RecordData = Read(.RecordLen)
        End With
        Return R
    End Function

    Public ReadOnly Property FileStream() As FileStream
        Get
            Return FS
        End Get
    End Property
    Public ReadOnly Property BinaryReader() As BinaryReader
        Get
            Return BR
        End Get
    End Property
    Public ReadOnly Property BinaryWriter() As BinaryWriter
        Get
            Return BW
        End Get
    End Property
    Public ReadOnly Property GZipStream() As GZipStream
        Get
            Return GZ
        End Get
    End Property
    ''' <summary>
    ''' These report the compressed file stream, not the position within the decompressed data.
    ''' </summary>
    Public ReadOnly Property Position() As Integer
        Get
            Return FS.Position
        End Get
    End Property
    Public ReadOnly Property Length() As Integer
        Get
            Return FS.Length
        End Get
    End Property

    Public Structure FileXRDB4Header
        Dim Marker As Integer
        Dim IDTag As Integer
        Dim Version As Integer
        Dim FileVer As Integer
    End Structure
    Public Structure FileXRDB4Record
        Dim MarkerTag As Integer
        Dim RecordType As Integer
        Dim RecordNum As Integer
        Dim RecordLen As Integer
        Dim RecordCRC As ULong
        Dim RecordData() As Byte
    End Structure
End Class
