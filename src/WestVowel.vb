Public Class WestVowel
    Inherits Vowel

    Sub New(ByVal code As Char, ByVal openVowel As Boolean)
        MyBase.New(code, openVowel)
    End Sub

    ''' <summary>
    ''' Vowels of every position share the VOWEL slot, so after any vowel a second one ends the
    ''' cluster.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer As KhmerScript(), ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph As Boolean(,)) As Long

        Try
            ' Starting from -1, the vowel opens the cluster and sets the state to WEST_VOWEL,
            ' which the next character uses for its graph check.
            If currentState = -1 Then
                buffer(KCCBufferInfo.VOWEL) = Me
                currentState = TerminatorGraphInfo.WEST_VOWEL
                Return index + 1
            End If

            ' A forbidden transition returns index without consuming the vowel.
            If isTerminator(terminatorGraph, currentState) Then
                Return index
            End If

            If buffer(KCCBufferInfo.VOWEL) Is Nothing Then
                buffer(KCCBufferInfo.VOWEL) = Me
                currentState = TerminatorGraphInfo.WEST_VOWEL
                Return index + 1
            Else
                Return index
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' For example, if the graph holds False at (CONSONANT, WEST_VOWEL), a west vowel after a
    ''' consonant returns True here and begins a new cluster.
    ''' </summary>
    Protected Overloads Function isTerminator(ByVal terminatorGraph As Boolean(,), ByVal currentState As Integer) As Boolean

        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.WEST_VOWEL) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' Out-of-range states surface as a plain Exception with only the message.
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
