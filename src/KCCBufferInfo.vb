Public Class KCCBufferInfo

    ''' <summary>
    ''' Slots of the cluster buffer, numbered in the order a cluster's parts are typed. SIZE counts
    ''' them, so a caller makes the buffer with SIZE elements (indexes 0 to SIZE - 1).
    ''' </summary>
    Public Shared SIZE As Byte = 10

    Public Shared CONSONANT As Byte = 0
    Public Shared SUB_SCRIPT1 As Byte = 1
    Public Shared SUB_SCRIPT2 As Byte = 2
    Public Shared CONSONANT_SHIFTER As Byte = 3
    Public Shared ROBAT As Byte = 4
    Public Shared ZWJ As Byte = 5
    Public Shared VOWEL As Byte = 6
    Public Shared OTHER_SUBSCRIPT As Byte = 7
    Public Shared VARIOUS_SIGN_1 As Byte = 8
    Public Shared VARIOUS_SIGN_2 As Byte = 9

End Class
