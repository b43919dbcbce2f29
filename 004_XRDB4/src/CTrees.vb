' Dumps records of one type from a c-tree database into a compressed .xrdb4 file through the
' CTREESTD.DLL ISAM calls. The constructor reads the c-tree layout from a config file, builds the
' native structures, initializes and opens the database and writes the output header. Export can
' then run once per record type, walking the records whose key begins with that type. Dispose must
' come last: it closes the database, frees every pinned buffer and writes the end marker. Native
' pointer fields are filled through AddrOf, whose pins are held in Pins until FreePins releases
' them.
Imports System.IO
Imports System.Runtime.InteropServices
Imports XRDB4_Extras
Imports System.Security.Cryptography
Imports System.IO.Compression

Public NotInheritable Class CTrees

#Region "P/Invoke"
    ''' <summary>
    ''' Each call returns a Short status; the code treats zero as success and any other value as an
    ''' error or as the end of a set.
    ''' </summary>
    Private Declare Ansi Function CloseDB Lib "CTREESTD.DLL" Alias "CLIFIL" (ByRef ifilptr As IFIL) As Short
    Private Declare Ansi Function FirstInSet Lib "CTREESTD.DLL" Alias "FRSSET" (ByVal keyno As Short, ByRef target As DWORDKey, ByRef recptr As RecData, ByVal siglen As Short) As Short
    ''' <summary>
    ''' The Integer overload is the one used, so the record pointer is a pinned address from AddrOf.
    ''' </summary>
    Private Declare Ansi Function FirstInSet Lib "CTREESTD.DLL" Alias "FRSSET" (ByVal keyno As Short, ByRef target As DWORDKey, ByRef recptr As Integer, ByVal siglen As Short) As Short
    Private Declare Ansi Function FirstKey Lib "CTREESTD.DLL" Alias "FRSKEY" (ByVal keyno As Short, ByVal idxval As Integer) As Short
    Private Declare Ansi Function GetVariableRecLength Lib "CTREESTD.DLL" Alias "GETVLEN" (ByVal datno As Short) As Integer
    Private Declare Ansi Function InitializeCtree Lib "CTREESTD.DLL" Alias "INTISAM" (ByVal buffers As Short, ByVal Files As Short, ByVal sectors As Short) As Short
    Private Declare Ansi Function NextInSet Lib "CTREESTD.DLL" Alias "NXTSET" (ByVal keyno As Short, ByRef recptr As Integer) As Short
    Private Declare Ansi Function NextKey Lib "CTREESTD.DLL" Alias "NXTKEY" (ByVal keyno As Short, ByVal idxval As Integer) As Short
    Private Declare Ansi Function OpenCtreeDB Lib "CTREESTD.DLL" Alias "OPNIFIL" (ByRef ifilptr As IFIL) As Short
    Private Declare Ansi Function ReadVariableLengthRec Lib "CTREESTD.DLL" Alias "REDVREC" (ByVal datno As Short, ByVal recptr As Integer, ByVal bufsiz As Integer) As Short
    Private Declare Ansi Function UnInitialize Lib "CTREESTD.DLL" Alias "CLISAM" () As Short

#End Region

#Region "Structures"

    Private Structure DWORDKey : Dim Bytes As Integer : End Structure
    Private Structure ICT : Dim buffers, files, sectors As Integer : End Structure
    ''' <summary>
    ''' The ix field holds the address of a pinned copy of the index structure, and pfilnam is the
    ''' database path.
    ''' </summary>
    Private Structure IFIL : Dim pfilnam As String, dfilno As Short, dreclen As Short, dxtdsiz As Short, dfilmod As Short, dnumidx As Short, ixtdsiz As Short, ifilmod As Short, ix As Integer, rfstfld As String, rlstfld As String, tfilno As Short : End Structure
    Private Structure IIDX : Dim ikeylen As Short, ikeytyp As Short, ikeydup As Short, inulkey As Short, iempchr As Short, inumseg As Short, seg As Integer, ridxnam As Integer, aidxnam As Integer, altseq As Integer, pvbyte As Integer : End Structure
    Private Structure ISEG2 : Dim soffset As Short, slength As Short, segmode As Short, soffset2 As Short, slength2 As Short, segmode2 As Short : End Structure
    Private Structure RecData : Dim Data() As Byte : End Structure

#End Region

    ''' <summary>
    ''' Kept as a string so it can be turned into NUL-terminated ANSI bytes before its address goes
    ''' into ridxnam.
    ''' </summary>
    Private strIndexName As String

    Private udtAODBfile As IFIL
    Private udtAODBindex As IIDX
    Private udtAODBseg As ISEG2
    Private udtAODBinit As ICT

    Private GZB As gzbFile
    Private PB As ProgressBar
    ''' <summary>
    ''' Holds every handle taken by AddrOf in order, so FreePins can release them from the end back
    ''' to a saved count.
    ''' </summary>
    Private Pins As New List(Of GCHandle)

    ''' <summary>
    ''' Each config value is converted to the width of its native field, so a value too big for
    ''' Int16 throws here.
    ''' </summary>
    Public Sub New(ByVal pbMarqee As ProgressBar)
        'Grab Ctree settings from cfg.
        Dim cfg As New cfgFile(AppPath() & "Config\CTreeSTD.cfg"), lngCTreeError As Integer, strOutFile As String
        Dim sec As cfgFile.cfgSection = cfg.GetSection("seg")

        udtAODBseg.soffset = CType(sec.KeyValue("soffset"), Int16)
        udtAODBseg.slength = CType(sec.KeyValue("slength"), Int16)
        udtAODBseg.segmode = CType(sec.KeyValue("segmode"), Int16)
        udtAODBseg.soffset2 = CType(sec.KeyValue("soffset2"), Int16)
        udtAODBseg.slength2 = CType(sec.KeyValue("slength2"), Int16)
        udtAODBseg.segmode2 = CType(sec.KeyValue("segmode2"), Int16)

        sec = cfg.GetSection("index")

        strIndexName = sec.KeyValue("ridxnam")

        udtAODBindex.ikeylen = CType(sec.KeyValue("ikeylen"), Int16)
        udtAODBindex.ikeytyp = CType(sec.KeyValue("ikeytyp"), Int16)
        udtAODBindex.ikeydup = CType(sec.KeyValue("ikeydup"), Int16)
        udtAODBindex.inulkey = CType(sec.KeyValue("inulkey"), Int16)
        udtAODBindex.iempchr = CType(sec.KeyValue("iempchr"), Int16)
        udtAODBindex.inumseg = CType(sec.KeyValue("inumseg"), Int16)
        udtAODBindex.aidxnam = CType(sec.KeyValue("aidxnam"), Int32)
        udtAODBindex.altseq = CType(sec.KeyValue("altseq"), Int32)
        udtAODBindex.pvbyte = CType(sec.KeyValue("pvbyte"), Int32)

        sec = cfg.GetSection("file")

        udtAODBfile.dfilno = CType(sec.KeyValue("dfilno"), Int16)
        udtAODBfile.dreclen = CType(sec.KeyValue("dreclen"), Int16)
        udtAODBfile.dxtdsiz = CType(sec.KeyValue("dxtdsiz"), Int16)
        udtAODBfile.dfilmod = CType(sec.KeyValue("dfilmod"), Int16)
        udtAODBfile.dnumidx = CType(sec.KeyValue("dnumidx"), Int16)
        udtAODBfile.ixtdsiz = CType(sec.KeyValue("ixtdsiz"), Int16)
        udtAODBfile.ifilmod = CType(sec.KeyValue("ifilmod"), Int16)
        udtAODBfile.rfstfld = sec.KeyValue("rfstfld")
        udtAODBfile.rlstfld = sec.KeyValue("rlstfld")
        udtAODBfile.tfilno = CType(sec.KeyValue("tfilno"), Int16)

        sec = cfg.GetSection("init")

        udtAODBinit.buffers = CType(sec.KeyValue("buffers"), Int32)
        udtAODBinit.files = CType(sec.KeyValue("files"), Int32)
        udtAODBinit.sectors = CType(sec.KeyValue("sectors"), Int32)

        'Start setting up Ctree
        udtAODBfile.pfilnam = AOPath & RDBPATH

        ' Order matters here: assigning a structure to an Object copies it, so ridxnam and seg
        ' must be set before udtAODBindex is copied and pinned, or the pinned copy would carry
        ' empty pointers.
        With udtAODBindex
            Dim tmp As Object

            ' The ANSI library reads the name as bytes ending in a NUL, not as the UTF-16 string.
            tmp = Text.Encoding.Default.GetBytes(strIndexName & vbNullChar)
            .ridxnam = AddrOf(tmp)

            tmp = udtAODBseg
            .seg = AddrOf(tmp)

            tmp = udtAODBindex
            udtAODBfile.ix = AddrOf(tmp)
        End With

        'Setup Ctree Files, etc
        lngCTreeError = InitializeCtree(CType(udtAODBinit.buffers, Int16), CType(udtAODBinit.files, Int16), CType(udtAODBinit.sectors, Int16))
        If lngCTreeError <> 0 Then Throw New Exception("Failed to initalize CTrees!" & vbCrLf & "CTrees Error Code: " & lngCTreeError)

        lngCTreeError = OpenCtreeDB(udtAODBfile)
        ' If the open fails, the library is uninitialized before throwing, so a failed constructor
        ' does not leave it initialized.
        If lngCTreeError <> 0 Then UnInitialize() : Throw New Exception("Failed to open AO Database!" & vbCrLf & "CTrees Error Code: " & lngCTreeError)

        ' Dots become dashes, so plugin "a.b" and patch "1.2" give "a-b_1-2.xrdb4" in the extract
        ' folder.
        strOutFile = Main.ExtractPath & "\" & Replace(Main.LastPlugin, ".", "-") & "_" & Replace(Main.CurrentPatch, ".", "-") & ".xrdb4"

        GZB = New gzbFile(strOutFile, FileMode.Create, CompressionMode.Compress)
        GZB.WriteHeader()

        ' The marquee runs for as long as the export lasts and goes back to blocks in Dispose.
        PB = pbMarqee : PB.Style = ProgressBarStyle.Marquee
    End Sub

    ''' <summary>
    ''' Returns how many records were written; a record whose read fails is skipped and not counted.
    ''' </summary>
    Public Function Export(ByVal RecType As Integer) As Integer

        Dim MD5 As New MD5CryptoServiceProvider
        ' Kept saves the pin count from before this export, so the pins taken inside the loop can
        ' be freed afterwards while the constructor's pins stay.
        Dim lngTotalFound As Integer = 0, keypos As New DWORDKey, intSuccess As Short = 0, Kept As Integer = Pins.Count
        ' One buffer of &HFFFFFF + 1 = 16,777,216 bytes is reused for every record.
        Dim b(&HFFFFFF) As Byte

        ' The key holds the type in big-endian order, and a significant length of 4 makes the set
        ' hold only keys whose first four bytes equal it.
        keypos.Bytes = SwapEndian(RecType)

        Dim vardoc As String = ""
        Dim len As Integer
        Dim h As Byte()

        Dim a1, a2, hash As ULong
        Dim ilen As Integer

        ' The index is addressed as tfilno + 1, while the data reads below use tfilno itself.
        intSuccess = FirstInSet(CType(udtAODBfile.tfilno + 1, Int16), keypos, AddrOf(vardoc), 4)

        While intSuccess = 0
            len = GetVariableRecLength(udtAODBfile.tfilno)

            If ReadVariableLengthRec(udtAODBfile.tfilno, AddrOf(b), len) = 0 Then
                ' The first 24 bytes are a header; bytes 0 to 7 are kept and bytes 8 to 23 are
                ' dropped, while the hash covers all len bytes.
                ilen = len - 24
                h = MD5.ComputeHash(b, 0, len)

                a1 = BitConverter.ToUInt64(h, 0)
                a2 = BitConverter.ToUInt64(h, 8)
                ' The 16-byte MD5 digest is split into two UInt64 halves and XORed, giving a
                ' 64-bit hash.
                hash = a1 Xor a2

                ' Each entry is the DEADC0DE marker, the first 8 header bytes, the payload length,
                ' the hash and then the payload.
                GZB.Write(DEADC0DE)
                GZB.Write(b, 0, 8)
                GZB.Write(ilen)
                GZB.Write(hash)
                GZB.Write(b, 24, ilen)

                lngTotalFound += 1
            End If

            intSuccess = NextInSet(CType(udtAODBfile.tfilno + 1, Int16), AddrOf(vardoc))
            ' Lets the UI process messages so the marquee keeps moving during a long export.
            DoEvents()

        End While
        ' The buffer and the record pins of this export are no longer used by the library.
        FreePins(Kept)

        Return lngTotalFound
    End Function

    Public Sub Dispose()
        Dim Zero As Integer = 0
        ' The database is closed and the library uninitialized before the pins go, since the
        ' library may still hold those addresses until then.
        CloseDB(udtAODBfile)

        UnInitialize()
        FreePins(0)

        ' The marker followed by five zero Integers ends the file, telling a reader that no record
        ' follows.
        GZB.Write(DEADC0DE)
        GZB.Write(Zero)
        GZB.Write(Zero)
        GZB.Write(Zero)
        GZB.Write(Zero)
        GZB.Write(Zero)

        GZB.Close()
        PB.Style = ProgressBarStyle.Blocks
    End Sub

#Region "Internal Functions"
    ''' <summary>
    ''' On a little-endian machine 0x12345678 becomes 0x78563412; on a big-endian one the value
    ''' comes back unchanged.
    ''' </summary>
    Private Function SwapEndian(ByVal lngIn As Integer) As Integer
        Dim bytIn() As Byte = BitConverter.GetBytes(lngIn)
        If BitConverter.IsLittleEndian Then Array.Reverse(bytIn)
        Return BitConverter.ToInt32(bytIn, 0)
    End Function

    ''' <summary>
    ''' The object stays pinned until FreePins frees the handle. The returned 32-bit address matches
    ''' the Integer pointer parameters of the declarations.
    ''' </summary>
    Private Function AddrOf(ByRef objIn As Object) As Integer
        Dim hndl As GCHandle = GCHandle.Alloc(objIn, GCHandleType.Pinned)
        Pins.Add(hndl)
        Return hndl.AddrOfPinnedObject.ToInt32
    End Function

    ''' <summary>Frees the pins taken after the first Kept of them.</summary>
    Private Sub FreePins(ByVal Kept As Integer)
        ' Frees from the end of the list, so the first Kept handles survive.
        Do While Pins.Count > Kept
            Pins(Pins.Count - 1).Free()
            Pins.RemoveAt(Pins.Count - 1)
        Loop
    End Sub

#End Region

End Class
