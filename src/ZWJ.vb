Public Class ZWJ
    Inherits KhmerScript

    Sub New(ByVal code As Char)
        MyBase.New(code)
    End Sub

    ''' <summary>
    ''' Like ZWNJ, this uses the single ZWJ slot, so either joiner already in the buffer stops a
    ''' second one.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer As KhmerScript(), ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph As Boolean(,)) As Long
        Try
            ' An empty cluster always accepts the joiner and moves to the ZWJ state.
            If currentState = -1 Then
                buffer(KCCBufferInfo.ZWJ) = Me
                currentState = TerminatorGraphInfo.ZWJ
                Return index + 1
            End If

            ' True means the graph disallows ZWJ after the current state, so index is returned
            ' unchanged.
            If isTerminator(terminatorGraph, currentState) Then
                Return index
            End If

            ' A free slot consumes the joiner. Otherwise the cluster ends before it.
            If buffer(KCCBufferInfo.ZWJ) Is Nothing Then
                buffer(KCCBufferInfo.ZWJ) = Me
                currentState = TerminatorGraphInfo.ZWJ
                Return index + 1
            Else
                Return index
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reads column ZWJ (12) of the current state's row in the graph.
    ''' </summary>
    Protected Overloads Function isTerminator(ByVal terminatorGraph As Boolean(,), ByVal currentState As Integer) As Boolean

        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.ZWJ) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
