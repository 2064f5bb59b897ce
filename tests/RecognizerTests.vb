' Checks that CharacterRecognizer loads the data table placed beside the test assembly and maps
' characters and strings to the expected element kinds. It also checks that ReaderEngine and the
' constructor reject files without the header line, missing files and repeated entries.
Imports System.IO
Imports Xunit

''' One class, so that its tests run in turn: CharacterRecognizer keeps its data path in a shared field.
Public Class RecognizerTests

    ''' <summary>
    ''' The table is looked up under the test output folder, so it has to be copied there with the
    ''' build.
    ''' </summary>
    Private Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private Shared ReadOnly Table As String = Path.Combine(Folder, "KCC Data", "khmerCharacters.dat")

    ''' <summary>
    ''' Writes the text as UTF-8 to a new temporary file and returns its path, so small tables can
    ''' be fed to the reader.
    ''' </summary>
    Private Shared Function WriteTemp(ByVal text As String) As String
        Dim name = Path.GetTempFileName()
        File.WriteAllText(name, text, System.Text.Encoding.UTF8)
        Return name
    End Function

    ''' <summary>
    ''' Renders each element as its type name and code, so one string compare checks order, kinds
    ''' and characters.
    ''' </summary>
    Private Shared Function Kinds(ByVal col As Collection) As String
        Dim names As New List(Of String)
        For Each e As KhmerScript In col
            names.Add(e.GetType().Name & ":" & CStr(e.code))
        Next
        Return String.Join(" ", names)
    End Function

    <Fact>
    Public Sub LoadsTheShippedTableByPath()
        Dim recognizer As New CharacterRecognizer(Table)
        Assert.True(recognizer.isKhmerCharacter("ក"c))
        ' ChrW(8205) is the zero-width joiner, which the table is expected to hold; COEUNG on its
        ' own is not held.
        Assert.True(recognizer.isKhmerCharacter(ChrW(8205)))
        Assert.False(recognizer.isKhmerCharacter(KhmerCharacterSet.COEUNG))
    End Sub

    <Fact>
    Public Sub LoadsTheDefaultPathFromTheCurrentFolder()
        ' The working folder is set to the output folder so that the default table path resolves
        ' there.
        Environment.CurrentDirectory = Folder
        ' An empty name sets the shared path back to the default, which the parameterless one reuses.
        Assert.True(New CharacterRecognizer("").isKhmerCharacter("ក"c))
        Assert.True(New CharacterRecognizer().isKhmerCharacter("ស"c))
    End Sub

    <Fact>
    Public Sub GetCharacterKeepsTheTableValues()
        Dim recognizer As New CharacterRecognizer(Table)
        Dim ro = CType(recognizer.getCharacter("រ"c), Consonant)
        Assert.Equal(KhmerTypeset.C_WEST_SUBSCRIPT, ro.SubPosition)
        Assert.Equal(KhmerTypeset.VOWELSOUND_O, ro.VowelSound)
        Assert.Equal(KhmerTypeset.C_EAST_SUBSCRIPT, CType(recognizer.getCharacter("យ"c), Consonant).SubPosition)
        Assert.Equal("ក"c, CType(recognizer.getCharacter("គ"c), Consonant).CoChar)
        ' A Latin letter, absent from the table, comes back as a Delimiter.
        Assert.IsType(Of Delimiter)(recognizer.getCharacter("x"c))
    End Sub

    <Fact>
    Public Sub ConvertsAWord()
        Dim col = New CharacterRecognizer(Table).convertStrToKhmerscripts("ស្ត្រី")
        ' Each COEUNG is merged with the consonant after it, so six characters give four elements.
        ' The subscript kind is taken from that consonant's table entry.
        Assert.Equal("Consonant:ស SouthSubscript:ត WestSubsctipt:រ NorthVowel:ី", Kinds(col))
    End Sub

    <Fact>
    Public Sub ConvertsTheSequences()
        Dim recognizer As New CharacterRecognizer(Table)
        Assert.Equal("IndependentVowel:ឨ", Kinds(recognizer.convertStrToKhmerscripts("ឧ៊")))
        ' A three-character sequence is expected to collapse into one Delimiter with a different
        ' code, while the marks that follow stay separate.
        Assert.Equal("Delimiter:៘ Delimiter:។ Consonant:ល", Kinds(recognizer.convertStrToKhmerscripts("។ល។។ល")))
        Assert.Equal("Consonant:ក EastSubscript:យ Consonant:ក SouthSubscript:ក Consonant:ក WestSubsctipt:រ",
                     Kinds(recognizer.convertStrToKhmerscripts("ក្យក្កក្រ")))
        Assert.Equal("Consonant:ក SouthSubscript:ឥ", Kinds(recognizer.convertStrToKhmerscripts("ក្ឥ")))
        ' A COEUNG with no consonant after it stays a Delimiter of its own.
        Assert.Equal("Consonant:ក Delimiter:្ EastVowel:ា Delimiter:្", Kinds(recognizer.convertStrToKhmerscripts("ក្ា្")))
        Assert.Equal(0, recognizer.convertStrToKhmerscripts("").Count)
    End Sub

    <Fact>
    Public Sub CheckHeaderFindsTheHeaderLineOnly()
        Dim engine As New ReaderEngine(Table)
        ' A leading blank line and padding spaces are allowed around the header, but a bare "#
        ' Author" line and an empty file are rejected.
        Assert.True(engine.checkHeader(WriteTemp(vbLf & "   # Author : TordeTec Cambodia  " & vbLf & "ក 1 0 0 False False N")))
        Assert.False(engine.checkHeader(WriteTemp("# Author" & vbLf & "ក 1 0 0 False False N")))
        Assert.False(engine.checkHeader(WriteTemp("")))
    End Sub

    <Fact>
    Public Sub BadTablesEndInAnException()
        Const header As String = "# Author : TordeTec Cambodia" & vbLf
        Assert.Throws(Of Exception)(Function() New CharacterRecognizer(Path.Combine(Folder, "missing.dat")))
        Dim noHeader = Assert.Throws(Of Exception)(Function() New CharacterRecognizer(WriteTemp("ក 1 0 0 False False N")))
        Assert.Contains("header", noHeader.Message)
        ' The same character listed twice is expected to fail the load.
        Assert.Throws(Of Exception)(Function() New CharacterRecognizer(WriteTemp(header & "ក 1 0 0 False False N" & vbLf & "ក 1 0 0 False False N")))
    End Sub

End Class
