' An example of the SOLROTEC.Utilities library on files of your own.
'
'   Example.exe gif <image> <out.gif> R G B [tolerance]   a GIF with the R,G,B palette entries cleared
'   Example.exe name <kind> <code> [value]                a name from Lookup; kind is one of
'       attribute, attrnum (code is a name), value (code is the attribute), function, event,
'       action, operator, target, flag, canflag, nanoflag, weaponflag, armorflag, implantflag
'   Example.exe bit <value> <position>                    Misc.CheckBit
'   Example.exe split <records> <folder>                  RDBInterface.SplitImages: .png and .jfif files
'   Example.exe meshes <records> <out.txt>                RDBInterface.RipMeshes: name,mesh lines
'   Example.exe perks <records> <out.txt>                 RDBInterface.RipPerks: the perk table
'
' RDBInterface.DoExport needs CTREESTD.Dll, a 32-bit Windows DLL, and is left out.
Imports SOLROTEC.Utilities

Module Example
    Function Main(ByVal Args() As String) As Integer
        If Args.Length < 3 Then
            Console.WriteLine("Usage: Example.exe gif|name|bit|split|meshes|perks ... (see Example.vb)")
            Return 2
        End If
        Select Case Args(0).ToLower
            Case "gif"
                Call New GifTool().MakeTransparantGIF(Args(1), Args(2), CInt(Args(3)), CInt(Args(4)), CInt(Args(5)), If(Args.Length > 6, CInt(Args(6)), 0))
                Console.WriteLine("Written: " & Args(2))
            Case "name"
                Dim L As New Lookup, Code As String = Args(2)
                Select Case Args(1).ToLower
                    Case "attribute" : Console.WriteLine(L.AttributeName(CInt(Code)))
                    Case "attrnum" : Console.WriteLine(L.AttributeNum(Code))
                    Case "value" : Console.WriteLine(L.AttributeValue(CLng(Code), CLng(Args(3))))
                    Case "function" : Console.WriteLine(L.FuncName(CInt(Code)))
                    Case "event" : Console.WriteLine(L.OnName(CLng(Code)))
                    Case "action" : Console.WriteLine(L.ActionName(CLng(Code)))
                    Case "operator" : Console.WriteLine(L.OpName(CLng(Code)))
                    Case "target" : Console.WriteLine(L.TargetName(CLng(Code)))
                    Case "flag" : Console.WriteLine(L.FlagName(CInt(Code)))
                    Case "canflag" : Console.WriteLine(L.CanFlagName(CInt(Code)))
                    Case "nanoflag" : Console.WriteLine(L.NanoFlagName(CInt(Code)))
                    Case "weaponflag" : Console.WriteLine(L.PlacementWeaponFlagName(CInt(Code)))
                    Case "armorflag" : Console.WriteLine(L.PlacementArmorFlagName(CInt(Code)))
                    Case "implantflag" : Console.WriteLine(L.PlacementImplantFlagName(CInt(Code)))
                    Case Else : Console.WriteLine("Unknown kind: " & Args(1)) : Return 2
                End Select
            Case "bit" : Console.WriteLine(New Misc().CheckBit(CLng(Args(1)), CInt(Args(2))))
            Case "split" : Call New RDBInterface().SplitImages(Args(1), IO.Path.GetFullPath(Args(2)) & IO.Path.DirectorySeparatorChar)
            Case "meshes" : Call New RDBInterface().RipMeshes(Args(1), Args(2))
            Case "perks" : Call New RDBInterface().RipPerks(Args(1), Args(2))
            Case Else
                Console.WriteLine("Unknown command: " & Args(0))
                Return 2
        End Select
        Return 0
    End Function
End Module
