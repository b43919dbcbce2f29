''' <summary>
''' The contract between XRDB4 and its plugins. XRDB4 finds a plugin as a public class that
''' implements this interface and calls it while extracting and parsing.
''' </summary>
Public Interface Plugin

    ''' <summary>
    ''' Parser handles this event with ForceAbort, and the parse stops when the plugin call that is
    ''' running returns.
    ''' </summary>
    Event Abort(ByVal Message As String)
    ''' <summary>
    ''' Parser applies the new priority to its worker thread and shows it in the priority box.
    ''' </summary>
    Event ChangePriority(ByVal Priority As Threading.ThreadPriority)

    Function ExtractInfo() As ExtractRecordDictionary.ExtractRecord()

    ''' <summary>
    ''' Parser passes True for SkippedCompare when no old data file is given, and every record then
    ''' arrives as Added.
    ''' </summary>
    Sub Parse_Begin(ByVal OutputPath As String, ByVal AOVersion As String, ByVal SkippedCompare As Boolean, ByVal CommandLine As String)
    Sub Parse_End(ByVal Aborted As Boolean)

    ''' <summary>
    ''' If this returns False, Parser skips every other call for this record, ItemNano_End included.
    ''' </summary>
    Function ItemNano_Begin(ByVal AOID As Integer, ByVal IsNano As Boolean, ByVal ChangeState As ChangeStates) As Boolean
    Sub ItemNano(ByVal Info As ItemNanoInfo, ByVal Attributes() As ItemNanoKeyVal)
    Sub ItemNanoAction(ByVal ActionNum As Integer, ByVal Requirements() As ItemNanoRequirement)
    Sub ItemNanoAttackAndDefense(ByVal Attack() As ItemNanoKeyVal, ByVal Defense() As ItemNanoKeyVal)
    Sub ItemNanoEventAndFunctions(ByVal EventNum As Integer, ByVal Functions() As ItemNanoFunction)
    Sub ItemNanoAnimSets(ByVal ActionNum As Integer, ByVal AnimData() As Integer)
    Sub ItemNanoSoundSets(ByVal ActionNum As Integer, ByVal AnimData() As Integer)
    Sub ItemNano_End()

    ''' <summary>
    ''' If this returns False, Parser makes neither the OtherData nor the OtherData_End call for
    ''' this record.
    ''' </summary>
    Function OtherData_Begin(ByVal AOID As Integer, ByVal RecordType As Integer, ByVal ChangeState As ChangeStates) As Boolean
    Sub OtherData(ByVal BinaryData() As Byte)
    Sub OtherData_End()

    ''' <summary>
    ''' Parser sets these states by comparing CRCs of records with the same type and number in the
    ''' old and new files.
    ''' </summary>
    Enum ChangeStates
        NoChange
        Added
        Changed
        Removed
    End Enum

    Structure ItemNanoInfo
        Dim Name As String
        Dim Description As String
    End Structure

    Structure ItemNanoKeyVal
        Dim AttrKey As Integer
        Dim AttrVal As Integer
    End Structure

    ''' <summary>
    ''' Target and ChildOp come from Parser's ReadRequirements: Target defaults to 19, and ChildOp
    ''' is 999 when no And/Or/Not entry follows.
    ''' </summary>
    Structure ItemNanoRequirement
        Dim Target As Integer
        Dim AttrNum As Integer
        Dim MainOp As Integer
        Dim AttrValue As Integer
        Dim ChildOp As Integer
    End Structure

    Structure ItemNanoFunction
        Dim FunctionNum As Integer
        Dim Target As Integer
        Dim TickCount As Integer
        Dim TickInterval As Integer
        Dim FunctionReqs() As ItemNanoRequirement
        ''' <summary>
        ''' Int32 arguments arrive as decimal text. Text arguments arrive with trailing NUL
        ''' characters removed.
        ''' </summary>
        Dim FunctionArgs() As String
    End Structure

End Interface
