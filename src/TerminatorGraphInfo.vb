Public Class TerminatorGraphInfo

    ''' <summary>
    ''' States run from 0 to 13, so SIZE counts them and TERM, also 14, lies one past the last. A
    ''' terminatorGraph is indexed as (current state, incoming kind) using these values.
    ''' </summary>
    Public Shared SIZE As Byte = 14

    Public Shared CONSONANT As Byte = 0
    Public Shared CONSONANT_SHIFTER As Byte = 1
    Public Shared WEST_VOWEL As Byte = 2
    Public Shared NORTH_VOWEL As Byte = 3
    Public Shared SOUTH_VOWEL As Byte = 4
    Public Shared EAST_VOWEL As Byte = 5
    Public Shared WEST_SUBSCRIPT As Byte = 6
    Public Shared EAST_SUBSCRIPT As Byte = 7
    Public Shared SOUTH_SUBSCRIPT As Byte = 8
    Public Shared VARIOUS_SIGN As Byte = 9
    Public Shared INDEPENDENT_VOWEL As Byte = 10
    Public Shared ZWNJ As Byte = 11
    Public Shared ZWJ As Byte = 12
    Public Shared ROBAT As Byte = 13

    Public Shared TERM As Byte = 14

End Class
