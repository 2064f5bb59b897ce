''' <summary>
''' A digit or currency sign. It stands alone: no other element joins it, and it joins no open
''' cluster.
''' </summary>
Public Class IndependentScript
    Inherits KhmerScript

    Sub New(ByVal code As Char)
        MyBase.New(code)
    End Sub

    ''' <summary>
    ''' Only an empty cluster (state -1) takes it, in the CONSONANT slot, and the state moves to
    ''' TERM, whose graph row stays False. Otherwise index is returned and the cluster ends before it.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer As KhmerScript(), ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph As Boolean(,)) As Long
        Try
            If currentState = -1 Then
                buffer(KCCBufferInfo.CONSONANT) = Me
                currentState = TerminatorGraphInfo.TERM
                Return index + 1
            End If
            Return index
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
