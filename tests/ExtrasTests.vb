Imports XRDB4_Extras

Public Class ExtrasTests
    <Fact>
    Public Sub Config_Files_Load_And_Save_By_Their_Rules()
        Dim FN As String = Path.Combine(TempDir(), "test.cfg")
        ' The input covers a key before any section, a ';' comment, padded and differently cased
        ' section names, a duplicate key, an unquoted value, an '=' inside quotes, an empty quoted
        ' value and an empty section.
        File.WriteAllLines(FN, {"Orphan = ""no section""", "; Key = ""comment""", "[ Settings ]", "  Key1 = ""a b"" trailing", "key1 = ""second""", "NoQuotes = y",
                                "Other=""x=y""", "[settings]", "Key2 = """"", "[Empty]"})
        Dim Cfg As New cfgFile(FN)
        ' Section names come back trimmed, upper-cased, merged and sorted; the orphan key and the
        ' unquoted NoQuotes value are dropped.
        Assert.Equal({"EMPTY", "SETTINGS"}, Cfg.Sections.Select(Function(S) S.Name))
        With Cfg("settings")
            ' The later key1 overrides Key1, and keys are listed upper-cased and sorted.
            Assert.Equal({"KEY1=second", "KEY2=", "OTHER=x=y"}, .Keys.Select(Function(K) K.Name & "=" & K.Value))
            Assert.Equal("second", .KeyValue(" KEY1 "))
        End With
        Assert.False(Cfg.SectionExists("Orphan"))

        Cfg("Settings").KeyValue("Key2") = "saved"
        Assert.True(Cfg.Save(FN))
        ' Save writes each section as [NAME], each key as KEY = "value", and a blank line after
        ' every section.
        Assert.Equal({"[EMPTY]", "", "[SETTINGS]", "KEY1 = ""second""", "KEY2 = ""saved""", "OTHER = ""x=y""", ""}, File.ReadAllLines(FN))
        Cfg.RemoveSection("Missing")
        ' Removing a missing section does nothing, and section names are matched trimmed and
        ' without regard to case.
        Cfg.RemoveSection(" empty")
        Assert.Equal({"SETTINGS"}, Cfg.Sections.Select(Function(S) S.Name))
        Assert.True(New cfgFile().Load(FN))
        ' Load reports a missing file as False, while the constructor throws for one.
        Assert.False(Cfg.Load(FN & ".missing"))
        Assert.Throws(Of Exception)(Function() New cfgFile(FN & ".missing"))
    End Sub

    <Fact>
    Public Sub Bits_Are_Set_Cleared_And_Rotated()
        Dim B As New BitManipulation
        ' Bit index 65 is expected to act as bit 1, and 2 has bit 1 set.
        Assert.True(B.CheckBit(2, 65))
        Assert.True(B.CheckBit(Long.MinValue, 63))
        Assert.Equal(10L, B.SetBit(8, 1))
        Assert.Equal(8L, B.ClearBit(10, 1))
        Assert.Equal(8L, B.ToggleBit(10, 1))
        ' Rotation carries the sign bit round to bit 0 and back, while ShiftRight keeps the sign,
        ' so -2 becomes -1.
        Assert.Equal(1L, B.RotateLeft(Long.MinValue, 1))
        Assert.Equal(Long.MinValue, B.RotateRight(1, 1))
        Assert.Equal(-1L, B.ShiftRight(-2, 1))
        ' 5 is binary 101, so its on bits are 0 and 2, and 62 of its 64 bits are off.
        Assert.Equal(New Byte() {0, 2}, B.OnBits(5))
        Assert.Equal(62, B.OffBits(5).Length)
    End Sub
End Class
