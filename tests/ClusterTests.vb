' Checks how elements fill the cluster buffer and where a cluster ends, by feeding hand-built
' elements through detectTerminator as the program does. Each test builds a graph with NewGraph,
' runs the elements through Take, and then checks how many were taken and which slot holds which
' element. A count of n means the first n elements joined and the next one, if any, was refused.
Imports Xunit

Public Class ClusterTests

    ''' <summary>
    ''' VB array bounds are upper bounds, so the graph has SIZE + 1 rows and columns. The loops fill
    ''' 0 to SIZE - 1 and leave the last row and column False. The two base columns stay False in
    ''' every row, so under this graph a consonant or independent vowel never joins an open cluster.
    ''' </summary>
    Private Shared Function NewGraph() As Boolean(,)
        ' Every kind may follow every state but TERM, except a base.
        Dim graph(TerminatorGraphInfo.SIZE, TerminatorGraphInfo.SIZE) As Boolean
        For s As Integer = 0 To TerminatorGraphInfo.SIZE - 1
            For k As Integer = 0 To TerminatorGraphInfo.SIZE - 1
                graph(s, k) = k <> TerminatorGraphInfo.CONSONANT AndAlso k <> TerminatorGraphInfo.INDEPENDENT_VOWEL
            Next
        Next
        Return graph
    End Function

    ''' Feeds the elements in turn as a caller does and returns how many the cluster took.
    Private Shared Function Take(ByVal buffer As KhmerScript(), ByVal graph As Boolean(,), ByVal ParamArray elements As KhmerScript()) As Integer
        ' State -1 marks an empty cluster. Each accepted element returns index + 1, so the final
        ' index equals the number of elements taken.
        Dim state As Integer = -1
        Dim index As Long = 0
        For Each e As KhmerScript In elements
            Dim nextIndex As Long = e.detectTerminator(buffer, state, index, graph)
            ' The first refusal ends the run, and later elements are not tried; the program would
            ' instead reopen a cluster with the refused element.
            If nextIndex = index Then Exit For
            index = nextIndex
        Next
        Return CInt(index)
    End Function

    <Fact>
    Public Sub ClusterTakesConsonantSubscriptVowelAndSign()
        Dim buffer(KCCBufferInfo.SIZE - 1) As KhmerScript
        Dim ka As New Consonant("ក"c, KhmerTypeset.VOWELSOUND_A, 0, False, False, KhmerTypeset.C_SOUTH_SUBSCRIPT)
        Dim sub1 As New SouthSubscript("ត"c)
        Dim aa As New EastVowel("ា"c, False)
        Dim nikahit As New VariousSign("ំ"c, False)
        Dim next1 As New Consonant("ម"c, KhmerTypeset.VOWELSOUND_O, 0, False, True, KhmerTypeset.C_SOUTH_SUBSCRIPT)
        ' The second consonant is refused because the CONSONANT column is False in every row, so
        ' four of the five are taken.
        Assert.Equal(4, Take(buffer, NewGraph(), ka, sub1, aa, nikahit, next1))
        Assert.Same(ka, buffer(KCCBufferInfo.CONSONANT))
        Assert.Same(sub1, buffer(KCCBufferInfo.SUB_SCRIPT1))
        Assert.Same(aa, buffer(KCCBufferInfo.VOWEL))
        Assert.Same(nikahit, buffer(KCCBufferInfo.VARIOUS_SIGN_1))
    End Sub

    <Fact>
    Public Sub ForbiddenTransitionReturnsIndex()
        Dim buffer(KCCBufferInfo.SIZE - 1) As KhmerScript
        Dim graph = NewGraph()
        ' Closing this one edge is expected to make a north vowel after a consonant end the
        ' cluster, which leaves the VOWEL slot empty.
        graph(TerminatorGraphInfo.CONSONANT, TerminatorGraphInfo.NORTH_VOWEL) = False
        Assert.Equal(1, Take(buffer, graph, New Consonant("ក"c, KhmerTypeset.VOWELSOUND_A, 0, False, False, KhmerTypeset.C_SOUTH_SUBSCRIPT), New NorthVowel("ិ"c, False)))
        Assert.Null(buffer(KCCBufferInfo.VOWEL))
    End Sub

    <Fact>
    Public Sub FilledSlotEndsTheCluster()
        Dim ka As New Consonant("ក"c, KhmerTypeset.VOWELSOUND_A, 0, False, False, KhmerTypeset.C_SOUTH_SUBSCRIPT)
        Dim sign As New VariousSign("ះ"c, False)
        ' A second vowel of another position.
        Assert.Equal(2, Take(New KhmerScript(KCCBufferInfo.SIZE - 1) {}, NewGraph(), ka, New WestVowel("េ"c, False), New EastVowel("ា"c, False)))
        Assert.Equal(2, Take(New KhmerScript(KCCBufferInfo.SIZE - 1) {}, NewGraph(), ka, New SouthVowel("ុ"c, False), New NorthVowel("ិ"c, False)))
        ' A third various sign.
        Assert.Equal(3, Take(New KhmerScript(KCCBufferInfo.SIZE - 1) {}, NewGraph(), ka, sign, sign, sign))
        ' A second joiner of either kind.
        Assert.Equal(2, Take(New KhmerScript(KCCBufferInfo.SIZE - 1) {}, NewGraph(), ka, New ZWJ(ChrW(8205)), New ZWNJ(ChrW(8204))))
        ' A second base, even where the graph lets it follow.
        Dim graph = NewGraph()
        graph(TerminatorGraphInfo.CONSONANT, TerminatorGraphInfo.INDEPENDENT_VOWEL) = True
        ' IndependentVowel refuses because the CONSONANT slot already holds ka, so opening the
        ' edge above changes nothing.
        Assert.Equal(1, Take(New KhmerScript(KCCBufferInfo.SIZE - 1) {}, graph, ka, New IndependentVowel("ឥ"c, KhmerTypeset.VOWELSOUND_A, "អិ")))
    End Sub

    <Fact>
    Public Sub SubscriptSlotsDependOnTheVowel()
        Dim ka As New Consonant("ក"c, KhmerTypeset.VOWELSOUND_A, 0, False, False, KhmerTypeset.C_SOUTH_SUBSCRIPT)
        Dim vowel As New NorthVowel("ិ"c, False)
        ' The same expectations are checked for south and east subscripts.
        For Each make As Func(Of Char, KhmerScript) In New Func(Of Char, KhmerScript)() {Function(c As Char) New SouthSubscript(c), Function(c As Char) New EastSubscript(c)}
            Dim buffer(KCCBufferInfo.SIZE - 1) As KhmerScript
            Dim s1 = make("ត"c), s2 = make("ត"c), s3 = make("ត"c)
            ' Two before the vowel, then the vowel, then one after it; a third before it ends the cluster.
            Assert.Equal(5, Take(buffer, NewGraph(), ka, s1, s2, vowel, s3, make("ត"c)))
            Assert.Same(s1, buffer(KCCBufferInfo.SUB_SCRIPT1))
            Assert.Same(s2, buffer(KCCBufferInfo.SUB_SCRIPT2))
            Assert.Same(s3, buffer(KCCBufferInfo.OTHER_SUBSCRIPT))
            ' With no vowel buffered, the third subscript finds both SUB_SCRIPT slots full, so
            ' only the consonant and two subscripts are taken.
            Assert.Equal(3, Take(New KhmerScript(KCCBufferInfo.SIZE - 1) {}, NewGraph(), ka, make("ត"c), make("ត"c), make("ត"c)))
        Next
        Dim west As New WestSubsctipt("រ"c)
        Dim afterConsonant(KCCBufferInfo.SIZE - 1) As KhmerScript
        ' The test expects a west subscript after a consonant to land in SUB_SCRIPT2, not
        ' SUB_SCRIPT1, and a second west subscript to be refused.
        Assert.Equal(2, Take(afterConsonant, NewGraph(), ka, west, New WestSubsctipt("រ"c)))
        Assert.Same(west, afterConsonant(KCCBufferInfo.SUB_SCRIPT2))
    End Sub

    <Fact>
    Public Sub DelimiterAndIndependentScriptStandAlone()
        Dim ka As New Consonant("ក"c, KhmerTypeset.VOWELSOUND_A, 0, False, False, KhmerTypeset.C_SOUTH_SUBSCRIPT)
        For Each alone As KhmerScript In {New Delimiter("។"c), New IndependentScript("១"c)}
            Dim buffer(KCCBufferInfo.SIZE - 1) As KhmerScript
            ' A lone element moves the state to TERM, and the vowel after it is expected to be
            ' refused.
            Assert.Equal(1, Take(buffer, NewGraph(), alone, New NorthVowel("ិ"c, False)))
            Assert.Same(alone, buffer(KCCBufferInfo.CONSONANT))
            ' Against an open cluster the element returns index unchanged, so only the consonant
            ' is counted.
            Assert.Equal(1, Take(New KhmerScript(KCCBufferInfo.SIZE - 1) {}, NewGraph(), ka, alone))
        Next
    End Sub

End Class
