''' <summary>
''' Offers a fixed set of record kinds, each property building a fresh ExtractRecord that pairs a
''' numeric record type with a display name and starts checked. A new structure is returned on every
''' access, so changing Checked on a returned copy never changes what the next access returns.
''' </summary>
Public Class ExtractRecordDictionary

    Public ReadOnly Property Items() As ExtractRecord
        Get

            ' Every property follows this pattern and differs only in the code and name, so adding
            ' a kind means adding another property like this one.
            Return New ExtractRecord With {.RecordType = 1000020, .TypeName = "Items", .Checked = True}

        End Get
    End Property

    Public ReadOnly Property NanoPrograms() As ExtractRecord
        Get

            Return New ExtractRecord With {.RecordType = 1040005, .TypeName = "NanoPrograms", .Checked = True}

        End Get
    End Property

    Public ReadOnly Property Icons() As ExtractRecord
        Get

            Return New ExtractRecord With {.RecordType = 1010008, .TypeName = "Icons", .Checked = True}

        End Get
    End Property

    Public ReadOnly Property Playfields() As ExtractRecord
        Get

            Return New ExtractRecord With {.RecordType = 1000001, .TypeName = "Playfields", .Checked = True}

        End Get
    End Property

    Public ReadOnly Property NanoLines() As ExtractRecord
        Get

            Return New ExtractRecord With {.RecordType = 1000038, .TypeName = "NanoLines", .Checked = True}

        End Get
    End Property

    Public ReadOnly Property Perks() As ExtractRecord
        Get

            Return New ExtractRecord With {.RecordType = 1000036, .TypeName = "Perks", .Checked = True}

        End Get
    End Property

    Public ReadOnly Property Textures() As ExtractRecord
        Get

            Return New ExtractRecord With {.RecordType = 1010004, .TypeName = "Textures", .Checked = True}

        End Get
    End Property

    Public ReadOnly Property Meshes() As ExtractRecord
        Get

            Return New ExtractRecord With {.RecordType = 1010001, .TypeName = "Meshes", .Checked = True}

        End Get
    End Property

    ''' <summary>
    ''' Value type with three public fields: the numeric record type, its name, and whether it is
    ''' selected; assigning it copies all three.
    ''' </summary>
    Public Structure ExtractRecord

        Public RecordType As Integer, TypeName As String, Checked As Boolean

    End Structure

End Class
