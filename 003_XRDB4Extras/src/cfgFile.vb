' Keeps an INI-style configuration in memory and reads and writes it as text, with sections in
' square brackets holding NAME = "value" lines. cfgFile holds sections and each cfgSection holds
' keys, both in SortedLists keyed by names that are trimmed of spaces and tabs and upper-cased, so
' lookups ignore case and output is sorted. Indexers only look entries up. Entries are created
' through AddSection and AddKey, which Load also uses while parsing.
Imports System.IO
Imports System.Text.RegularExpressions


Public NotInheritable Class cfgFile

    Private mySections As SortedList

    Public Sub New(Optional ByVal LoadFile As String = "")

        mySections = New SortedList

        ' Without a file name nothing is loaded; any failure to load throws instead of returning
        ' False.
        If LoadFile <> "" Then

            If Not Load(LoadFile) Then

                Throw New Exception("Config File not found: " & LoadFile)

            End If

        End If
    End Sub

    Default Public ReadOnly Property GetSection(ByVal SectionName As String) As cfgSection
        Get
            SectionName = SectionName.Trim(" "c, ControlChars.Tab).ToUpper()

            ' A missing name yields a new section that is not stored, so keys added to it are
            ' lost; use AddSection to create one.
            Dim Sec As cfgSection = New cfgSection(Me)

            If SectionExists(SectionName) Then

                Sec = mySections(SectionName)

            End If

            Return Sec
        End Get
    End Property
    Public Function SectionExists(ByVal SectionName As String) As Boolean

        SectionName = SectionName.Trim(" "c, ControlChars.Tab).ToUpper()

        Return mySections.ContainsKey(SectionName)

    End Function
    Public Function AddSection(ByVal SectionName As String) As cfgSection

        SectionName = SectionName.Trim(" "c, ControlChars.Tab).ToUpper

        ' Adding an existing name returns the stored section, so repeated [MAIN] headers in a file
        ' merge into one section.
        If SectionExists(SectionName) Then

            Return Me(SectionName)

        Else

            Dim sec As New cfgSection(Me)

            sec.Name = SectionName

            mySections.Add(SectionName, sec)

            Return sec

        End If

    End Function
    Public Sub RemoveSection(ByVal SectionName As String)

        RemoveSection(Me(SectionName))

    End Sub
    Public Sub RemoveSection(ByVal Section As cfgSection)

        If SectionExists(Section.Name) Then

            mySections.Remove(Section.Name)

        End If

    End Sub
    Public Sub Clear()

        mySections.Clear()

    End Sub

    Public ReadOnly Property Sections() As cfgSection()
        Get

            Dim tmp As New List(Of cfgSection)

            For Each item As DictionaryEntry In mySections

                Dim s As cfgSection = item.Value

                ' Iteration follows key order, and the key is written back into Name; the sections
                ' returned are the stored objects, so edits made through them change this
                ' configuration.
                s.Name = item.Key

                tmp.Add(s)

            Next

            Return tmp.ToArray
        End Get
    End Property

    Public Function Load(ByVal FileName As String, Optional ByVal ClearExisting As Boolean = True) As Boolean

        Try

            ' Clearing happens before the file is opened, so a missing file leaves the
            ' configuration empty and returns False.
            If ClearExisting Then Me.Clear()

            Dim sr As New StreamReader(FileName)

            ' The greedy group runs to the last ']' and can keep the spaces before it, which
            ' AddSection trims: [ main ] ; note becomes MAIN.
            Dim rgxSection As New Regex("^\s*\[\s*(.+)\s*\].*")
            ' A key needs a quoted value, and the value stops at the first closing quote, so a =
            ' "x" ; c gives key A and value x; lines with unquoted values are skipped.
            Dim rgxKey As New Regex("^\s*(.+)\s*=\s*""(.*?)"".*")

            Dim m As Match = Nothing
            Dim curSection As cfgSection = Nothing

            Do Until sr.EndOfStream

                Dim line As String = sr.ReadLine()

                ' Lines whose first non-blank character is ';' are comments and are skipped.
                If Left(line.Trim, 1) = ";" Then

                ElseIf rgxSection.Match(line).Success Then

                    m = rgxSection.Match(line)

                    curSection = AddSection(m.Groups(1).Value)

                ElseIf rgxKey.Match(line).Success AndAlso curSection IsNot Nothing Then

                    ' This is reached only after a section header has been seen, so keys above the
                    ' first header are dropped. AddKey returns an existing key, so a repeated key
                    ' ends up with its last value.
                    m = rgxKey.Match(line)

                    curSection.AddKey(m.Groups(1).Value).Value = m.Groups(2).Value

                End If

            Loop

            sr.Close()

        Catch ex As Exception

            Return False

        End Try

        Return True

    End Function
    Public Function Save(ByVal FileName As String) As Boolean

        Try

            Dim fs As New StreamWriter(FileName, False)

            For Each section As cfgSection In Me.Sections

                fs.WriteLine(String.Format("[{0}]", section.Name))

                For Each key As cfgKey In section.Keys

                    ' Chr(34) fills placeholder {0} on both sides, writing NAME = "value". Values
                    ' are written as they are, so a value that contains a quote reloads only up to
                    ' that quote.
                    fs.WriteLine(String.Format("{1} = {0}{2}{0}", Chr(34), key.Name, key.Value))

                Next

                fs.WriteLine("")

            Next

            fs.Close()

        Catch ex As Exception

            Return False

        End Try

        Return True
    End Function

    Public NotInheritable Class cfgSection

        Private myParent As cfgFile
        Private myName As String = ""

        Private myKeys As SortedList

        Friend Sub New(ByVal Parent As cfgFile)

            myKeys = New SortedList

            myParent = Parent

        End Sub

        Default Public ReadOnly Property GetKey(ByVal KeyName As String) As cfgKey
            Get

                KeyName = KeyName.Trim(" "c, ControlChars.Tab).ToUpper()

                ' As with sections, a missing key gives an unstored key whose Value is empty.
                Dim key As New cfgKey(Me)

                If KeyExists(KeyName) Then

                    key = myKeys(KeyName)

                End If

                Return key
            End Get
        End Property
        Public Property KeyValue(ByVal KeyName As String) As String
            Get
                Return GetKey(KeyName).Value
            End Get
            Set(ByVal value As String)

                ' Setting a key that does not exist changes only a temporary key, so the value is
                ' not kept; AddKey must be called first.
                GetKey(KeyName).Value = value

            End Set
        End Property

        Public Function KeyExists(ByVal KeyName As String) As Boolean

            KeyName = KeyName.Trim(" "c, ControlChars.Tab).ToUpper()

            Return myKeys.ContainsKey(KeyName)

        End Function
        Public Function AddKey(ByVal KeyName As String) As cfgKey

            KeyName = KeyName.Trim(" "c, ControlChars.Tab).ToUpper()

            If KeyExists(KeyName) Then

                Return Me(KeyName)

            Else

                Dim key As New cfgKey(Me)

                key.Name = KeyName

                myKeys.Add(KeyName, key)

                Return key

            End If

        End Function

        Public Sub RemoveKey(ByVal Key As String)

            RemoveKey(Me(Key))

        End Sub
        Public Sub RemoveKey(ByVal Key As cfgKey)

            If KeyExists(Key.Name) Then

                myKeys.Remove(Key.Name)

            End If

        End Sub
        Public Sub Clear()

            myKeys.Clear()

        End Sub

        Public Property Name() As String
            Get
                Return myName
            End Get
            Set(ByVal Value As String)
                ' RemoveSection and RemoveKey look entries up by Name, so names must stay
                ' normalized the same way as the list keys.
                myName = Value.Trim(" "c, ControlChars.Tab).ToUpper
            End Set
        End Property
        Public ReadOnly Property Parent() As cfgFile
            Get
                Return myParent
            End Get
        End Property

        Public ReadOnly Property Keys() As cfgKey()
            Get

                Dim tmp As New List(Of cfgKey)

                For Each item As DictionaryEntry In myKeys

                    Dim k As cfgKey = item.Value

                    k.Name = item.Key

                    tmp.Add(k)

                Next

                Return tmp.ToArray

            End Get
        End Property

    End Class

    Public NotInheritable Class cfgKey

        Private myParent As cfgSection
        Private myName As String = ""
        Private myValue As String = ""

        Friend Sub New(ByVal Parent As cfgSection)

            myParent = Parent

        End Sub
        Public Property Name() As String
            Get
                Return myName
            End Get
            Set(ByVal Value As String)

                myName = Value.Trim(" "c, ControlChars.Tab).ToUpper

            End Set
        End Property
        Public Property Value() As String
            Get
                Return myValue
            End Get
            Set(ByVal Value As String)

                myValue = Value

            End Set
        End Property

    End Class

End Class
