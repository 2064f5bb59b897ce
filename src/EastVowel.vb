Public Class EastVowel
    Inherits Vowel

    Sub New(ByVal code As Char, ByVal openVowel As Boolean)
        MyBase.New(code, openVowel)
    End Sub

    ''' <summary>
    ''' Shares the VOWEL slot with the other vowel kinds and leaves the state at EAST_VOWEL for the
    ''' next graph check.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer As KhmerScript(), ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph As Boolean(,)) As Long

        Try
            ' In an empty cluster the east vowel is always taken and index + 1 is returned.
            If currentState = -1 Then
                buffer(KCCBufferInfo.VOWEL) = Me
                currentState = TerminatorGraphInfo.EAST_VOWEL
                Return index + 1
            End If

            If isTerminator(terminatorGraph, currentState) Then
                Return index
            End If

            ' A vowel of any position already in the slot makes this one end the cluster.
            If buffer(KCCBufferInfo.VOWEL) Is Nothing Then
                buffer(KCCBufferInfo.VOWEL) = Me
                currentState = TerminatorGraphInfo.EAST_VOWEL
                Return index + 1
            Else
                Return index
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' True when terminatorGraph(currentState, EAST_VOWEL) is False.
    ''' </summary>
    Protected Overloads Function isTerminator(ByVal terminatorGraph As Boolean(,), ByVal currentState As Integer) As Boolean

        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.EAST_VOWEL) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
