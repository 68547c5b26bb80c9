' RebarEngine.ErrorData: one error of a calculation as the error list shows it (027 ErrorFrm, RebarCalcClass,
' QTWallRebarClass): the element's id (0 when the error has no element), what went wrong and the member class it was
' met in. Absent from the tree, written from its callers with only the members they use. The callers pass two more
' whole numbers, always 0, that none of them reads back; they are taken and not kept.

Public Class ErrorData
    Public ReadOnly Property Id As Integer
    Public ReadOnly Property Describe As String
    Public ReadOnly Property ClassName As String

    Public Sub New(pId As Integer, pDescribe As String, pClassName As String, pValue1 As Integer, pValue2 As Integer)
        Id = pId
        Describe = pDescribe
        ClassName = pClassName
    End Sub
End Class
