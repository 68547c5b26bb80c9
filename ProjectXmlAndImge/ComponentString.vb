' ProjectXmlAndImge.ComponentString: names of component styles that the library held. Their text is absent
' from the tree, and none is put in its place: each gives back no text (an empty string).
Public Class ComponentString
    Public Shared ReadOnly Property Post_Metal As String = String.Empty
    Public Shared ReadOnly Property Post_Concrete As String = String.Empty
    Public Shared ReadOnly Property Post_nmg As String = String.Empty
    Public Shared ReadOnly Property Post_Stone As String = String.Empty
    Public Shared ReadOnly Property Post_nm As String = String.Empty
    Public Shared ReadOnly Property BasicWall_Wall As String = String.Empty
    Public Shared ReadOnly Property BasicWall_CurtainWall As String = String.Empty
    Public Shared ReadOnly Property Girder_GLJGS As String = String.Empty
    Public Shared ReadOnly Property Girder_HNTGL As String = String.Empty
    Public Shared ReadOnly Property Girder_GJGL As String = String.Empty
    Public Shared ReadOnly Property Girder_SSGL As String = String.Empty
    Public Shared ReadOnly Property Girder_MUGL As String = String.Empty
    Public Shared ReadOnly Property Wall_Outline_Span As String = String.Empty
End Class
