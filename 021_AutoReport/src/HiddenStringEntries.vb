' The string entries that CharacterOrderFrm and FilterCharacterFrm read by name (the "no sort" choice gm_strlen, the
' error texts ALStr30 and Utility.ALStr31, the message caption MESSAGEBOX_CAPTION): entries of the program's string
' table, which is not in the tree. Each gives back no text of its own (an empty string); nothing is decoded.
Public Module HiddenStringEntries
    Public ReadOnly gm_strlen As String = String.Empty
    Public ReadOnly ALStr30 As String = String.Empty
    Public ReadOnly MESSAGEBOX_CAPTION As String = String.Empty
End Module

Public NotInheritable Class Utility
    Public Shared ReadOnly ALStr31 As String = String.Empty
End Class
