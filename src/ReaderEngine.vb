Imports System.IO

''' <summary>
''' Loads the character table into dico and checks the data file's header line.
''' </summary>
Public Class ReaderEngine
    ''' <summary>
    ''' Maps each Char key to its KhmerScript object. It must be created before initializeDictionary
    ''' runs, since that method only adds to it and would throw on Nothing.
    ''' </summary>
    Public dico As Hashtable

    ''' <summary>
    ''' Loads the table: checks the header, then hands every line that is neither blank nor a
    ''' comment (starting with #) to initializeDictionary.
    ''' </summary>
    Public Sub New(ByVal fileName As String)
        Try
            dico = New Hashtable
            If Not checkHeader(fileName) Then
                Throw New Exception(fileName & " is not a character table: the header line is missing")
            End If
            For Each line As String In File.ReadAllLines(fileName, System.Text.Encoding.UTF8)
                Dim trimmed As String = line.Trim()
                If trimmed <> "" AndAlso Not trimmed.StartsWith("#") Then
                    initializeDictionary(line)
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Scans the file line by line for the fixed header line. Returns True only if that line is
    ''' found; an empty file or a file without it returns False.
    ''' </summary>
    Public Function checkHeader(ByVal fileName As String) As Boolean
        Dim fileRead As System.IO.StreamReader = Nothing
        Dim buffer As String = ""

        Try
            ' A missing or unreadable file throws here, and the Catch rethrows it as a plain
            ' Exception with the same message.
            fileRead = File.OpenText(fileName)

            Do
                buffer = fileRead.ReadLine()
                ' In Visual Basic a string compared with Nothing is treated as empty, so both
                ' tests skip blank lines and the end-of-file Nothing alike. Trim lets the header
                ' match despite surrounding spaces.
                If buffer <> Nothing AndAlso buffer <> "" Then
                    If buffer.Trim() = "# Author : TordeTec Cambodia" Then
                        Exit Do
                    End If
                End If
            Loop While buffer IsNot Nothing

            ' After the loop, buffer holds either the matching line or Nothing at end of file, so
            ' the match is repeated to tell the two apart.
            If buffer <> Nothing AndAlso buffer <> "" Then
                If buffer.Trim() = "# Author : TordeTec Cambodia" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If


        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If fileRead IsNot Nothing Then fileRead.Close()
        End Try
    End Function

    ''' <summary>
    ''' Parses one table line. Field 0 is the character, field 1 is its KhmerTypeset code in hex,
    ''' and the remaining fields depend on the kind.
    ''' </summary>
    Private Sub initializeDictionary(ByVal buffer As String)

        Dim arrBuffer As String()

        Try

            ' Split with no arguments breaks on any whitespace character. Two separators in a row
            ' yield an empty field, which shifts every later index.
            arrBuffer = buffer.Split()

            ' Prefixing &H makes CByte read the field as hex: "A" gives 10, which is
            ' CONSONANT_SHIFTER. Text that is not hex, or a value above FF, throws.
            Dim decValue As Byte = CByte("&H" & arrBuffer(1))

            If decValue = KhmerTypeset.C_EAST_SUBSCRIPT Then

                ' Consonant lines take fields 2 and 3 as bytes and fields 4 and 5 as booleans. If
                ' field 6 starts with N, no extra character is passed; otherwise its first
                ' character becomes the seventh argument. A line with fewer than seven fields
                ' throws here.
                If arrBuffer(6)(0) = "N" Then
                    dico.Add(CChar(arrBuffer(0)), New Consonant(CChar(arrBuffer(0)), _
                                                                     CByte(arrBuffer(2)), _
                                                                     CByte(arrBuffer(3)), _
                                                                     CBool(arrBuffer(4)), _
                                                                     CBool(arrBuffer(5)), _
                                                                     KhmerTypeset.C_EAST_SUBSCRIPT))
                Else
                    dico.Add(CChar(arrBuffer(0)), New Consonant(CChar(arrBuffer(0)), _
                                                                     CByte(arrBuffer(2)), _
                                                                     CByte(arrBuffer(3)), _
                                                                     CBool(arrBuffer(4)), _
                                                                     CBool(arrBuffer(5)), _
                                                                     KhmerTypeset.C_EAST_SUBSCRIPT, _
                                                                     CChar(arrBuffer(6))))
                End If

            ElseIf decValue = KhmerTypeset.C_SOUTH_SUBSCRIPT Then

                ' Same field layout as the east subscript case, tagged C_SOUTH_SUBSCRIPT.
                If arrBuffer(6)(0) = "N" Then
                    dico.Add(CChar(arrBuffer(0)), New Consonant(CChar(arrBuffer(0)), _
                                                                     CByte(arrBuffer(2)), _
                                                                     CByte(arrBuffer(3)), _
                                                                     CBool(arrBuffer(4)), _
                                                                     CBool(arrBuffer(5)), _
                                                                     KhmerTypeset.C_SOUTH_SUBSCRIPT))
                Else
                    dico.Add(CChar(arrBuffer(0)), New Consonant(CChar(arrBuffer(0)), _
                                                                     CByte(arrBuffer(2)), _
                                                                     CByte(arrBuffer(3)), _
                                                                     CBool(arrBuffer(4)), _
                                                                     CBool(arrBuffer(5)), _
                                                                     KhmerTypeset.C_SOUTH_SUBSCRIPT, _
                                                                     CChar(arrBuffer(6))))
                End If

            ElseIf decValue = KhmerTypeset.C_WEST_SUBSCRIPT Then

                ' Same field layout again, tagged C_WEST_SUBSCRIPT.
                If arrBuffer(6)(0) = "N" Then
                    dico.Add(CChar(arrBuffer(0)), New Consonant(CChar(arrBuffer(0)), _
                                                                     CByte(arrBuffer(2)), _
                                                                     CByte(arrBuffer(3)), _
                                                                     CBool(arrBuffer(4)), _
                                                                     CBool(arrBuffer(5)), _
                                                                     KhmerTypeset.C_WEST_SUBSCRIPT))
                Else
                    dico.Add(CChar(arrBuffer(0)), New Consonant(CChar(arrBuffer(0)), _
                                                                     CByte(arrBuffer(2)), _
                                                                     CByte(arrBuffer(3)), _
                                                                     CBool(arrBuffer(4)), _
                                                                     CBool(arrBuffer(5)), _
                                                                     KhmerTypeset.C_WEST_SUBSCRIPT, _
                                                                     CChar(arrBuffer(6))))
                End If

            ElseIf decValue = KhmerTypeset.EAST_VOWEL Then

                ' Positional vowels read field 2 as a Boolean, so it must be text CBool accepts,
                ' such as True or False.
                dico.Add(CChar(arrBuffer(0)), New EastVowel(CChar(arrBuffer(0)), _
                                                                 CBool(arrBuffer(2))))

            ElseIf decValue = KhmerTypeset.NORTH_VOWEL Then

                dico.Add(CChar(arrBuffer(0)), New NorthVowel(CChar(arrBuffer(0)), _
                                                                  CBool(arrBuffer(2))))

            ElseIf decValue = KhmerTypeset.SOUTH_VOWEL Then

                dico.Add(CChar(arrBuffer(0)), New SouthVowel(CChar(arrBuffer(0)), _
                                                                  CBool(arrBuffer(2))))

            ElseIf decValue = KhmerTypeset.WEST_VOWEL Then

                dico.Add(CChar(arrBuffer(0)), New WestVowel(CChar(arrBuffer(0)), _
                                                                 CBool(arrBuffer(2))))

            ElseIf decValue = KhmerTypeset.INDEPENDENT_VOWEL Then

                ' Independent vowels take field 2 as a byte and field 3, trimmed, as a string.
                dico.Add(CChar(arrBuffer(0)), New IndependentVowel(CChar(arrBuffer(0)), _
                                                                 CByte(arrBuffer(2)), _
                                                                 arrBuffer(3).Trim()))

            ElseIf decValue = KhmerTypeset.VARIOUS_SIGN Then

                ' Field 2 becomes the sign's Omittable flag.
                dico.Add(CChar(arrBuffer(0)), New VariousSign(CChar(arrBuffer(0)), _
                                                                 CBool(arrBuffer(2))))

            ElseIf decValue = KhmerTypeset.INDENPENDENT_SCRIPT Then

                dico.Add(CChar(arrBuffer(0)), New IndependentScript(CChar(arrBuffer(0))))

            ElseIf decValue = KhmerTypeset.CONSONANT_SHIFTER Then

                dico.Add(CChar(arrBuffer(0)), New ConsonantShifter(CChar(arrBuffer(0))))

            ElseIf decValue = KhmerTypeset.ROBAT Then

                dico.Add(CChar(arrBuffer(0)), New ROBAT(CChar(arrBuffer(0))))

            ElseIf decValue = KhmerTypeset.ZWJ Then

                ' The joiners are keyed by the fixed code points U+200D and U+200C, whatever field
                ' 0 holds.
                dico.Add(ChrW(8205), New ZWJ(ChrW(8205)))

            ElseIf decValue = KhmerTypeset.ZWNJ Then

                dico.Add(ChrW(8204), New ZWNJ(ChrW(8204)))

            ElseIf decValue = KhmerTypeset.DELIMITER Then

                dico.Add(CChar(arrBuffer(0)), New Delimiter(CChar(arrBuffer(0))))

            Else

                ' A code with no case here, such as 0, only shows a message box. The line adds
                ' nothing and no exception is raised.
                MsgBox("Unknown character has been read")

            End If


        Catch ae As ArgumentException
            ' Hashtable.Add raises ArgumentException when the character is already in dico, so a
            ' duplicate line ends parsing with that message. Both handlers rethrow the same way.
            Throw New Exception(ae.Message)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

End Class
