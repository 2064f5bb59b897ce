Public Class EastSubscript
    Inherits Subscript

    Sub New(ByVal code As Char)
        MyBase.New(code)
    End Sub

    ''' <summary>
    ''' Like the south subscript, where an east subscript lands depends on whether a vowel is
    ''' already buffered.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer As KhmerScript(), ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph As Boolean(,)) As Long

        Try
            ' An empty cluster puts it in the first subscript slot.
            If currentState = -1 Then
                buffer(KCCBufferInfo.SUB_SCRIPT1) = Me
                currentState = TerminatorGraphInfo.EAST_SUBSCRIPT
                Return index + 1
            End If

            If isTerminator(terminatorGraph, currentState) Then
                Return index
            End If

            If buffer(KCCBufferInfo.VOWEL) Is Nothing Then

                ' Before any vowel it fills the first free of the two subscript slots. A third
                ' subscript ends the cluster.
                If buffer(KCCBufferInfo.SUB_SCRIPT1) Is Nothing Then
                    buffer(KCCBufferInfo.SUB_SCRIPT1) = Me
                    currentState = TerminatorGraphInfo.EAST_SUBSCRIPT
                    Return index + 1
                End If
                If buffer(KCCBufferInfo.SUB_SCRIPT2) Is Nothing Then
                    buffer(KCCBufferInfo.SUB_SCRIPT2) = Me
                    currentState = TerminatorGraphInfo.EAST_SUBSCRIPT
                    Return index + 1
                End If
                Return index

            Else

                ' After a vowel only the single OTHER_SUBSCRIPT slot is open.
                If buffer(KCCBufferInfo.OTHER_SUBSCRIPT) Is Nothing Then
                    buffer(KCCBufferInfo.OTHER_SUBSCRIPT) = Me
                    currentState = TerminatorGraphInfo.EAST_SUBSCRIPT
                    Return index + 1
                Else
                    Return index
                End If

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' True when terminatorGraph(currentState, EAST_SUBSCRIPT) is False.
    ''' </summary>
    Protected Overloads Function isTerminator(ByVal terminatorGraph As Boolean(,), ByVal currentState As Integer) As Boolean

        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.EAST_SUBSCRIPT) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
