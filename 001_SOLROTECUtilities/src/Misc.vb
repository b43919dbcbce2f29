''' <summary>
''' Helpers that format bytes as text, test one bit of a value, and count records in a file by
''' hopping between 32-bit length fields.
''' </summary>
Public Class Misc
   Private Function byteArrayToString(ByVal b() As Byte) As String
      Dim strArray As System.Text.StringBuilder = New System.Text.StringBuilder
      Dim i As Integer
      For i = 0 To b.Length - 1
         If i <> b.Length - 1 Then
            ' All bytes but the last get a trailing space, so {1,2,3} gives "1 2 3".
            strArray.Append(b(i) & " ")
         Else
            strArray.Append(b(i))
         End If
      Next
      Return strArray.ToString
   End Function

   Public Function CheckBit(ByVal InputValue As Long, ByVal Position As Integer) As Boolean
      ' Position 0 = 1
      '          1 = 2
      '          2 = 4
      '          3 = 8 etc...
      '          31 = max
      CheckBit = False
      ' Bit 31 uses a Long literal, while lower positions use 2 ^ Position; for example value 5 at
      ' position 2 gives 5 And 4 = 4, so True. Higher positions return False.
      If Position = 31 Then
         If (InputValue And &H80000000L) = &H80000000L Then CheckBit = True
      ElseIf Position < 31 Then
         If (InputValue And 2 ^ Position) = 2 ^ Position Then CheckBit = True
      End If
   End Function

   Private Function CountRows(ByVal strFilePath As String) As Long
      ' SOLROTEC check function, not an extract-able one
      ' Use this to get the number of records in a DBF
      Dim fs As IO.FileStream
      Dim br As IO.BinaryReader
      Dim lngVar As Long
      Dim lngMax As Long
      fs = New IO.FileStream(strFilePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
      br = New System.IO.BinaryReader(fs)
      lngVar = 1 ' start counting at 1 since a non-existsing file returns back 0
      lngMax = fs.Length
      fs.Seek(8, IO.SeekOrigin.Current)
      Try
         While 1
            ' Each pass reads a length, then skips that many bytes plus 9. Only a failed read past
            ' the end stops the loop, and the empty Catch swallows that failure.
            fs.Seek(br.ReadInt32 + 9, IO.SeekOrigin.Current)
            lngVar = lngVar + 1
         End While
      Catch
      End Try
      br.Close()
      fs.Close()
      CountRows = lngVar
   End Function
End Class
