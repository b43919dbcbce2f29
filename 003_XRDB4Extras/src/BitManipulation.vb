''' <summary>
''' Tests, sets, clears and toggles single bits of a 64-bit Long, and shifts or rotates it. Every
''' bit index or count is first masked to 0–63, so 64 acts as 0. ClearBit and ToggleBit are built on
''' SetBit and CheckBit, and OnBits/OffBits scan all 64 positions with CheckBit.
''' </summary>
Public Class BitManipulation

#Region "Bit Manipulation"

    Public Function CheckBit(ByVal Num As Long, ByVal Bit As Byte) As Boolean

        Bit = Bit And 63

        Return (Num And 1L << Bit) <> 0

    End Function

    Public Function SetBit(ByVal Num As Long, ByVal Bit As Byte) As Long

        Bit = Bit And 63

        Return Num Or 1L << Bit

    End Function

    Public Function ClearBit(ByVal Num As Long, ByVal Bit As Byte) As Long

        Bit = Bit And 63

        ' Inverting the one-bit mask leaves every bit set except the target; bit 3 gives 8 Xor -1.
        Dim tmp As Long = SetBit(0, Bit) Xor -1

        Return Num And tmp

    End Function

    Public Function ToggleBit(ByVal Num As Long, ByVal Bit As Byte) As Long

        Bit = Bit And 63

        Return IIf(CheckBit(Num, Bit), ClearBit(Num, Bit), SetBit(Num, Bit))

    End Function

    Public Function ShiftLeft(ByVal Num As Long, ByVal Count As Byte) As Long

        Count = Count And 63

        Return Num << Count

    End Function

    Public Function ShiftRight(ByVal Num As Long, ByVal Count As Byte) As Long

        Count = Count And 63

        Return Num >> Count

    End Function

    Public Function RotateLeft(ByVal Num As Long, ByVal Count As Byte) As Long

        Count = Count And 63

        Dim tmp1 As Long = Num << Count
        ' Right shift sign-extends, so the mask keeps only the Count bits that wrap around;
        ' &H8000000000000001 rotated by 1 gives 2 Or 1 = 3. For Count 0 the shift by 64 acts as a
        ' shift by 0, and the zero mask leaves Num unchanged.
        Dim tmp2 As Long = (Num >> 64 - Count) And Not (-1L << Count)

        Return tmp1 Or tmp2

    End Function

    Public Function RotateRight(ByVal Num As Long, ByVal Count As Byte) As Long

        Count = Count And 63

        Dim tmp1 As Long = (Num >> Count) And Not (-1L << 64 - Count)
        Dim tmp2 As Long = Num << 64 - Count

        Return tmp1 Or tmp2

    End Function

    Public Function OnBits(ByVal Num As Long) As Byte()

        Dim list As List(Of Byte) = New List(Of Byte)

        ' Indices come out in ascending order; 5 gives {0, 2}.
        For i As Integer = 0 To 63

            If CheckBit(Num, i) Then

                list.Add(i)

            End If

        Next

        Return list.ToArray

    End Function

    Public Function OffBits(ByVal Num As Long) As Byte()

        Dim list As List(Of Byte) = New List(Of Byte)

        For i As Integer = 0 To 63

            If Not CheckBit(Num, i) Then

                list.Add(i)

            End If

        Next

        Return list.ToArray

    End Function

#End Region

End Class
