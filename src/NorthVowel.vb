Public Class NorthVowel
    Inherits Vowel

    Sub New(ByVal code As Char, ByVal openVowel As Boolean)
        MyBase.New(code, openVowel)
    End Sub

    ''' <summary>
    ''' Uses the same shared VOWEL slot as the other vowel kinds, but leaves the state at
    ''' NORTH_VOWEL for the next graph check.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer As KhmerScript(), ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph As Boolean(,)) As Long

        Try
            ' In an empty cluster the north vowel is always accepted and consumed.
            If currentState = -1 Then
                buffer(KCCBufferInfo.VOWEL) = Me
                currentState = TerminatorGraphInfo.NORTH_VOWEL
                Return index + 1
            End If

            If isTerminator(terminatorGraph, currentState) Then
                Return index
            End If

            ' If the slot already holds a vowel of any position, this one starts the next cluster.
            If buffer(KCCBufferInfo.VOWEL) Is Nothing Then
                buffer(KCCBufferInfo.VOWEL) = Me
                currentState = TerminatorGraphInfo.NORTH_VOWEL
                Return index + 1
            Else
                Return index
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' For example, if terminatorGraph(WEST_VOWEL, NORTH_VOWEL) is True, a north vowel may follow a
    ''' west vowel, yet the filled VOWEL slot still ends the cluster.
    ''' </summary>
    Protected Overloads Function isTerminator(ByVal terminatorGraph As Boolean(,), ByVal currentState As Integer) As Boolean

        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.NORTH_VOWEL) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
