Option Explicit On


Public Class CharacterRecognizer
    ''' <summary>
    ''' Holds the dictionary dico, keyed by Char, that every lookup in this class uses.
    ''' </summary>
    Private reader As ReaderEngine
    ''' <summary>
    ''' Shared by all instances. The last constructor to set it decides the path that later
    ''' parameterless constructions reuse.
    ''' </summary>
    Private Shared dataFileName As String = ""

    Public Sub New()
        Try
            ' An empty value means no instance has chosen a path yet. The default path is
            ' built from the process's current directory at construction time, so it moves if
            ' that directory changes.
            If dataFileName = "" Then
                dataFileName = System.Environment.CurrentDirectory & "\KCC Data\khmerCharacters.dat"
            End If
            reader = New ReaderEngine(dataFileName)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public Sub New(ByVal filename As String)
        Try
            ' An empty filename falls back to the default path. Any other value replaces the
            ' shared path for every later parameterless construction as well.
            If filename = "" Then
                dataFileName = System.Environment.CurrentDirectory & "\KCC Data\khmerCharacters.dat"
            Else
                dataFileName = filename
            End If
            reader = New ReaderEngine(dataFileName)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public Function isKhmerCharacter(ByVal code As Char) As Boolean
        Try
            Return reader.dico.ContainsKey(code)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function getCharacter(ByVal code As Char) As KhmerScript
        Try
            ' Characters missing from the dictionary become a Delimiter. Because of this,
            ' every input character maps to some element and unknown text splits clusters.
            If reader.dico.ContainsKey(code) Then
                Return CType(reader.dico.Item(code), KhmerScript)
            End If
            Return New Delimiter(code)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Walks the string left to right and appends one element per character or combined
    ''' sequence. The three helpers take i ByRef and advance it by 1 to 3 themselves. An empty
    ''' string gives an empty Collection, and any error is rethrown as a plain Exception
    ''' carrying only its message.
    ''' </summary>
    Public Function convertStrToKhmerscripts(ByVal str As String) As Collection
        Dim i As Integer = 0
        Dim col As New Collection
        Try
            While i < str.Length
                Dim c As Char = str.Chars(i)
                ' These three characters can start multi-character sequences. The helper for
                ' each one checks the characters that follow and decides how far to move.
                If c = KhmerCharacterSet.QU Then
                    detectCaseQu(str, i, col)
                ElseIf c = KhmerCharacterSet.COEUNG Then
                    detectCaseCOEUNG(str, i, col)
                ElseIf c = KhmerCharacterSet.SIGN_KHAN Then
                    detectCaseLAK(str, i, col)
                Else
                    ' Every other character maps one to one, and only this branch advances i
                    ' here.
                    col.Add(Me.getCharacter(str.Chars(i)))
                    i += 1
                End If
            End While
            Return col
        Catch ioe As IndexOutOfRangeException
            Throw New Exception(ioe.Message)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Sub detectCaseQu(ByVal str As String, ByRef index As Integer, ByRef khScripts As Collection)
        Try
            'Detect QUK
            If index < (str.Length - 1) Then
                ' The guard on index + 1 keeps the lookahead in range. For example, with "QU
                ' TRIISAP" (length 2) at index 0, 0 < 1 holds and both characters become one
                ' QUK. A QU in last position is kept alone.
                If str.Chars(index + 1) = KhmerCharacterSet.TRIISAP Then
                    khScripts.Add(Me.getCharacter(KhmerCharacterSet.QUK))
                    index += 2
                Else
                    khScripts.Add(Me.getCharacter(KhmerCharacterSet.QU))
                    index += 1
                End If
            Else
                khScripts.Add(Me.getCharacter(KhmerCharacterSet.QU))
                index += 1
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub detectCaseLAK(ByVal str As String, ByRef index As Integer, ByRef khScripts As Collection)
        Try
            ' LAK is the three-character sequence SIGN_KHAN, LO, SIGN_KHAN, so two characters
            ' must follow. With length 3 and index 0, 0 < 1 holds and the whole run becomes
            ' one LAK with index moving to 3. Otherwise the SIGN_KHAN stands alone.
            If index < (str.Length - 2) Then
                If str.Chars(index + 1) = KhmerCharacterSet.LO AndAlso _
                        str.Chars(index + 2) = KhmerCharacterSet.SIGN_KHAN Then
                    khScripts.Add(Me.getCharacter(KhmerCharacterSet.LAK))
                    index += 3
                Else
                    khScripts.Add(Me.getCharacter(KhmerCharacterSet.SIGN_KHAN))
                    index += 1
                End If
            Else
                khScripts.Add(Me.getCharacter(KhmerCharacterSet.SIGN_KHAN))
                index += 1
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub detectCaseCOEUNG(ByVal str As String, ByRef index As Integer, ByRef khScripts As Collection)
        Dim tempKhmerScript As KhmerScript
        Try
            If index < (str.Length - 1) Then
                ' The next character is looked up to classify it. The subscript element is
                ' built from the raw character rather than from the dictionary entry.
                tempKhmerScript = getCharacter(str.Chars(index + 1))
                If TypeOf (tempKhmerScript) Is Consonant Then
                    ' The consonant's SubPosition picks the subscript type. If it matches none
                    ' of the three cases, nothing is added, yet both characters are still
                    ' consumed.
                    Select Case CType(tempKhmerScript, Consonant).SubPosition
                        Case KhmerTypeset.C_EAST_SUBSCRIPT
                            khScripts.Add(New EastSubscript(str.Chars(index + 1)))
                        Case KhmerTypeset.C_SOUTH_SUBSCRIPT
                            khScripts.Add(New SouthSubscript(str.Chars(index + 1)))
                        Case KhmerTypeset.C_WEST_SUBSCRIPT
                            khScripts.Add(New WestSubsctipt(str.Chars(index + 1)))
                    End Select
                    index += 2
                ElseIf TypeOf (tempKhmerScript) Is IndependentVowel Then
                    khScripts.Add(New SouthSubscript(str.Chars(index + 1)))
                    index += 2
                Else
                    ' A COEUNG before anything else, or at the end of the string, is kept as
                    ' its own element.
                    khScripts.Add(Me.getCharacter(KhmerCharacterSet.COEUNG))
                    index += 1
                End If
            Else
                khScripts.Add(Me.getCharacter(KhmerCharacterSet.COEUNG))
                index += 1
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

End Class
