''' <summary>
''' Splits Khmer text into clusters, playing the library's caller: it makes the terminator graph and
''' the cluster buffer and walks the elements through detectTerminator.
''' Arguments: TEXT [DATA_FILE]. Prints the clusters separated by |.
''' </summary>
Module Program

    Function Main(ByVal args As String()) As Integer
        Try
            Dim recognizer As CharacterRecognizer
            If args.Length > 1 Then
                recognizer = New CharacterRecognizer(args(1))
            Else
                recognizer = New CharacterRecognizer()
            End If

            ' After every state but TERM every kind may follow except a base; the slots then decide
            ' where a cluster ends.
            Dim graph(TerminatorGraphInfo.SIZE, TerminatorGraphInfo.SIZE) As Boolean
            For state As Integer = 0 To TerminatorGraphInfo.SIZE - 1
                For kind As Integer = 0 To TerminatorGraphInfo.SIZE - 1
                    graph(state, kind) = kind <> TerminatorGraphInfo.CONSONANT AndAlso kind <> TerminatorGraphInfo.INDEPENDENT_VOWEL
                Next
            Next

            Dim clusters As New List(Of String)
            Dim buffer(KCCBufferInfo.SIZE - 1) As KhmerScript
            Dim currentState As Integer = -1
            Dim index As Long = 0
            For Each element As KhmerScript In recognizer.convertStrToKhmerscripts(args(0))
                Dim nextIndex As Long = element.detectTerminator(buffer, currentState, index, graph)
                If nextIndex = index Then
                    ' The cluster ends before this element, which then opens the next one.
                    clusters.Add(Write(buffer))
                    buffer = New KhmerScript(KCCBufferInfo.SIZE - 1) {}
                    currentState = -1
                    nextIndex = element.detectTerminator(buffer, currentState, index, graph)
                End If
                index = nextIndex
            Next
            If currentState <> -1 Then
                clusters.Add(Write(buffer))
            End If

            Console.WriteLine(String.Join("|", clusters))
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Writes a cluster from its filled slots in slot order, a subscript as COEUNG and its code.
    ''' </summary>
    Private Function Write(ByVal buffer As KhmerScript()) As String
        Dim text As String = ""
        For Each element As KhmerScript In buffer
            If TypeOf element Is Subscript Then
                text &= KhmerCharacterSet.COEUNG
            End If
            If element IsNot Nothing Then
                text &= CStr(element.code)
            End If
        Next
        Return text
    End Function

End Module
