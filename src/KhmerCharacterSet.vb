''' <summary>
''' Named single characters shared across the program. Each field is a Char, so it holds exactly one
''' character.
''' </summary>
Public Class KhmerCharacterSet

    Public Shared COEUNG As Char = "្"
    Public Shared THO As Char = "ធ"
    Public Shared PO As Char = "ព"
    Public Shared QU As Char = "ឧ"
    Public Shared QUK As Char = "ឨ"
    Public Shared QAI As Char = "ឰ"
    Public Shared TRIISAP As Char = "៊"
    Public Shared SIGN_KHAN As Char = "។"
    Public Shared LO As Char = "ល"
    Public Shared LAK As Char = "៘"

End Class
