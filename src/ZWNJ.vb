Public Class ZWNJ
    Inherits KhmerScript

    Sub New(ByVal code As Char)
        MyBase.New(code)
    End Sub

    ''' <summary>
    ''' Follows the shared protocol. An empty cluster (state -1) always takes the character, a
    ''' forbidden transition returns index unchanged, and otherwise it fills a free slot.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer As KhmerScript(), ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph As Boolean(,)) As Long
        Try
            If currentState = -1 Then
                ' It is stored in the ZWJ slot, the same slot the ZWJ class uses, so a cluster
                ' holds at most one joiner of either kind.
                buffer(KCCBufferInfo.ZWJ) = Me
                currentState = TerminatorGraphInfo.ZWNJ
                Return index + 1
            End If

            If isTerminator(terminatorGraph, currentState) Then
                Return index
            End If

            ' If a joiner is already buffered, the cluster ends before this character.
            If buffer(KCCBufferInfo.ZWJ) Is Nothing Then
                buffer(KCCBufferInfo.ZWJ) = Me
                currentState = TerminatorGraphInfo.ZWNJ
                Return index + 1
            Else
                Return index
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' True when terminatorGraph(currentState, ZWNJ) is False, meaning this kind may not follow the
    ''' current state.
    ''' </summary>
    Protected Overloads Function isTerminator(ByVal terminatorGraph As Boolean(,), ByVal currentState As Integer) As Boolean

        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.ZWNJ) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
