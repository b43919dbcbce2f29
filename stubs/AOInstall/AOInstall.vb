' Stand-in for the game's install folder, which this machine lacks: writes anarchy.exe, version.id,
' cd_image\data\db\ResourceDatabase.idx and ResourceDatabase.dat (split in several files when a
' split size is given) from a plain text file, in the layout that XTrees and CheckAOPath read.
'
' Usage: AOInstall.exe <records.txt> <folder>
'
' records.txt, one entry a line ("#" starts a comment):
'   version 18.08.52_EP1        patch in version.id; items and nanos before 14.02.01 are XOR coded
'   split 4096                  optional: the data space is split into .dat files of this size
'   item 1001 | nano 2001       starts an item or nano record with its id
'     attr KEY VALUE            an attribute
'     name TEXT | desc TEXT     name and description
'     action NUM                an action; "req" lines after it are its raw requirements
'     req ATTR VALUE OPERATOR   a raw requirement of the last action or function
'     event NUM                 an event; "func" lines after it are its functions
'     func NUM TICKS INTERVAL TARGET   a function of the last event
'     arg NUMBER | text TEXT    an Int32 or a text argument of the last function
'     attack KEY VALUE | defense KEY VALUE   attack and defense lists
'     anim ACTION V1 V2 ... | sound ACTION V1 V2 ...   anim and sound sets
'   record TYPE ID HEXBYTES     a record of another type with raw bytes
Imports System.IO
Imports System.Text

Module AOInstall
    Const BlockOffset As Integer = 64

    Class Func
        Public Num, Ticks, Interval, Target As Integer
        Public Reqs As New MemoryStream, ReqCount As Integer, Args As New MemoryStream
    End Class

    Class Rec
        Public Type, ID As Integer, Raw() As Byte
        Public Attrs As New List(Of Integer()), Name As String = "", Desc As String = ""
        Public Actions As New List(Of KeyValuePair(Of Integer, MemoryStream)), ActionReqs As New List(Of Integer)
        Public Events As New List(Of KeyValuePair(Of Integer, List(Of Func)))
        Public Attack As New List(Of Integer()), Defense As New List(Of Integer())
        Public Anims As New List(Of Integer()), Sounds As New List(Of Integer())
    End Class

    Function Main(ByVal Args() As String) As Integer
        If Args.Length <> 2 Then Console.WriteLine("Usage: AOInstall.exe <records.txt> <folder>") : Return 2
        Dim Version As String = "18.08.52", Split As Integer = -1
        Dim Recs As New List(Of Rec), R As Rec = Nothing, F As Func = Nothing, Reqs As MemoryStream = Nothing
        For Each Line As String In File.ReadAllLines(Args(0))
            Line = Line.Trim
            If Line = "" OrElse Line.StartsWith("#") Then Continue For
            Dim W() As String = Line.Split(New Char() {" "c}, 2)
            Dim Rest As String = If(W.Length > 1, W(1).Trim, "")
            Dim N() As Integer = Array.ConvertAll(Rest.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries), Function(S) If(Integer.TryParse(S, 0), CInt(S), 0))
            Select Case W(0).ToLower
                Case "version" : Version = Rest
                Case "split" : Split = N(0)
                Case "item", "nano"
                    R = New Rec With {.Type = If(W(0).ToLower = "item", 1000020, 1040005), .ID = N(0)} : Recs.Add(R)
                Case "record"
                    Dim P() As String = Rest.Split(" "c)
                    Dim Hex As String = If(P.Length > 2, P(2), "")
                    Dim B(Hex.Length \ 2 - 1) As Byte
                    For i As Integer = 0 To B.Length - 1
                        B(i) = Convert.ToByte(Hex.Substring(i * 2, 2), 16)
                    Next
                    R = New Rec With {.Type = CInt(P(0)), .ID = CInt(P(1)), .Raw = B} : Recs.Add(R)
                Case "attr" : R.Attrs.Add(N)
                Case "name" : R.Name = Rest
                Case "desc" : R.Desc = Rest
                Case "action"
                    Reqs = New MemoryStream : F = Nothing
                    R.Actions.Add(New KeyValuePair(Of Integer, MemoryStream)(N(0), Reqs)) : R.ActionReqs.Add(0)
                Case "req"
                    Dim Target As MemoryStream = If(F IsNot Nothing, F.Reqs, Reqs)
                    For Each V As Integer In N
                        Target.Write(BitConverter.GetBytes(V), 0, 4)
                    Next
                    If F IsNot Nothing Then F.ReqCount += 1 Else R.ActionReqs(R.ActionReqs.Count - 1) += 1
                Case "event" : R.Events.Add(New KeyValuePair(Of Integer, List(Of Func))(N(0), New List(Of Func)))
                Case "func"
                    F = New Func With {.Num = N(0), .Ticks = N(1), .Interval = N(2), .Target = N(3)}
                    R.Events(R.Events.Count - 1).Value.Add(F)
                Case "arg" : F.Args.Write(BitConverter.GetBytes(N(0)), 0, 4)
                Case "text"
                    Dim T() As Byte = Encoding.GetEncoding(28591).GetBytes(Rest)
                    F.Args.Write(BitConverter.GetBytes(T.Length), 0, 4) : F.Args.Write(T, 0, T.Length)
                Case "attack" : R.Attack.Add(N)
                Case "defense" : R.Defense.Add(N)
                Case "anim" : R.Anims.Add(N)
                Case "sound" : R.Sounds.Add(N)
                Case Else : Console.WriteLine("Unknown line: " & Line) : Return 2
            End Select
        Next

        ' The data space: a header of BlockOffset bytes, then each record's 34-byte header and payload.
        Dim Data As New MemoryStream, Index As New List(Of Integer())
        Data.Write(New Byte(BlockOffset - 1) {}, 0, BlockOffset)
        Dim OldPatch As Boolean = PatchNumber(Version) < 14020100
        For Each R In Recs
            Dim Payload() As Byte = If(R.Raw, ItemPayload(R))
            If OldPatch AndAlso R.Raw Is Nothing Then XorCode(R.ID, Payload)
            Index.Add(New Integer() {CInt(Data.Position), R.Type})
            Dim H(33) As Byte
            BitConverter.GetBytes(R.Type).CopyTo(H, 10)
            BitConverter.GetBytes(R.ID).CopyTo(H, 14)
            BitConverter.GetBytes(Payload.Length + 12).CopyTo(H, 18)
            Data.Write(H, 0, 34) : Data.Write(Payload, 0, Payload.Length)
        Next

        Dim Db As String = Path.Combine(Args(1), "cd_image", "data", "db")
        Directory.CreateDirectory(Db)
        File.WriteAllBytes(Path.Combine(Args(1), "anarchy.exe"), New Byte() {})
        File.WriteAllText(Path.Combine(Args(1), "version.id"), Version)
        Dim All() As Byte = Data.ToArray
        If Split = -1 Then
            File.WriteAllBytes(Path.Combine(Db, "ResourceDatabase.dat"), All)
        Else
            ' File k > 0 starts with its own BlockOffset-byte header, then the next Split bytes.
            For k As Integer = 0 To (All.Length - 1) \ Split
                Dim Part As New MemoryStream
                If k > 0 Then Part.Write(New Byte(BlockOffset - 1) {}, 0, BlockOffset)
                Part.Write(All, k * Split, Math.Min(Split, All.Length - k * Split))
                File.WriteAllBytes(Path.Combine(Db, "ResourceDatabase.dat" & If(k > 0, "." & k.ToString("000"), "")), Part.ToArray)
            Next
        End If

        ' The index: blocks of up to 1000 entries, then a block whose next-block field is 0.
        Dim Idx As New BinaryWriter(File.Create(Path.Combine(Db, "ResourceDatabase.idx")))
        Idx.Write(New Byte(255) {})
        Idx.Seek(12, SeekOrigin.Begin) : Idx.Write(BlockOffset)
        Idx.Seek(72, SeekOrigin.Begin) : Idx.Write(256)
        Idx.Seek(184, SeekOrigin.Begin) : Idx.Write(Split)
        Idx.Seek(256, SeekOrigin.Begin)
        For First As Integer = 0 To Index.Count - 1 Step 1000
            Dim Count As Integer = Math.Min(1000, Index.Count - First)
            Idx.Write(CInt(Idx.BaseStream.Position) + 18 + Count * 12) : Idx.Write(0) : Idx.Write(CShort(Count)) : Idx.Write(New Byte(7) {})
            For Each E As Integer() In Index.GetRange(First, Count)
                Dim T() As Byte = BitConverter.GetBytes(E(1))
                Array.Reverse(T)
                Idx.Write(E(0)) : Idx.Write(T) : Idx.Write(0)
            Next
        Next
        Idx.Write(0)
        Idx.Close()
        Console.WriteLine("{0} records written to {1}", Recs.Count, Args(1))
        Return 0
    End Function

    Function N3F1(ByVal Count As Integer) As Byte()
        Return BitConverter.GetBytes((Count + 1) * 1009)
    End Function

    Function ItemPayload(ByVal R As Rec) As Byte()
        Dim MS As New MemoryStream, BW As New BinaryWriter(MS)
        BW.Write(New Byte(15) {})
        BW.Write(N3F1(R.Attrs.Count))
        For Each A As Integer() In R.Attrs
            BW.Write(A(0)) : BW.Write(A(1))
        Next
        Dim Name() As Byte = Encoding.GetEncoding(28591).GetBytes(R.Name)
        Dim Desc() As Byte = Encoding.GetEncoding(28591).GetBytes(R.Desc)
        BW.Write(New Byte(7) {}) : BW.Write(CShort(Name.Length)) : BW.Write(CShort(Desc.Length)) : BW.Write(Name) : BW.Write(Desc)
        If R.Actions.Count > 0 Then
            BW.Write(22) : BW.Write(0) : BW.Write(N3F1(R.Actions.Count))
            For i As Integer = 0 To R.Actions.Count - 1
                BW.Write(R.Actions(i).Key) : BW.Write(N3F1(R.ActionReqs(i))) : BW.Write(R.Actions(i).Value.ToArray)
            Next
        End If
        If R.Attack.Count + R.Defense.Count > 0 Then
            BW.Write(4) : BW.Write(0) : BW.Write(N3F1(2))
            For Each L As KeyValuePair(Of Integer, List(Of Integer())) In {New KeyValuePair(Of Integer, List(Of Integer()))(12, R.Attack), New KeyValuePair(Of Integer, List(Of Integer()))(13, R.Defense)}
                BW.Write(L.Key) : BW.Write(N3F1(L.Value.Count))
                For Each A As Integer() In L.Value
                    BW.Write(A(0)) : BW.Write(A(1))
                Next
            Next
        End If
        For Each E As KeyValuePair(Of Integer, List(Of Func)) In R.Events
            BW.Write(2) : BW.Write(E.Key) : BW.Write(N3F1(E.Value.Count))
            For Each F As Func In E.Value
                BW.Write(F.Num) : BW.Write(New Byte(7) {}) : BW.Write(F.ReqCount) : BW.Write(F.Reqs.ToArray)
                BW.Write(F.Ticks) : BW.Write(F.Interval) : BW.Write(F.Target) : BW.Write(0) : BW.Write(F.Args.ToArray)
            Next
        Next
        For Each S As KeyValuePair(Of Integer, List(Of Integer())) In {New KeyValuePair(Of Integer, List(Of Integer()))(14, R.Anims), New KeyValuePair(Of Integer, List(Of Integer()))(20, R.Sounds)}
            If S.Value.Count = 0 Then Continue For
            BW.Write(S.Key) : BW.Write(0) : BW.Write(N3F1(S.Value.Count))
            For Each V As Integer() In S.Value
                BW.Write(V(0)) : BW.Write(N3F1(V.Length - 1))
                For i As Integer = 1 To V.Length - 1
                    BW.Write(V(i))
                Next
            Next
        Next
        Return MS.ToArray
    End Function

    ''' <summary>The XOR stream of old patches; applying it twice gives the bytes back.</summary>
    Sub XorCode(ByVal ID As Integer, ByVal Data() As Byte)
        Dim Key As ULong = CULng(ID)
        For i As Integer = 0 To Data.Length - 1
            Key = (Key * 16850947UL) Mod 21023087759UL
            Data(i) = Data(i) Xor CByte(Key And &HFFUL)
        Next
    End Sub

    Function PatchNumber(ByVal Version As String) As Integer
        Dim P As New List(Of String)(Version.Replace("_EP1", "").Trim.Split("."c))
        Do While P.Count < 4 : P.Add("0") : Loop
        Return CInt(P(0)) * 1000000 + CInt(P(1)) * 10000 + CInt(P(2)) * 100 + CInt(P(3))
    End Function
End Module
