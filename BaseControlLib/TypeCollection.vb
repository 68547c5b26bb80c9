' BaseControlLib.TypeCollection: written from its caller (the library is absent from the first commit).
''' <summary>
''' The component types whose rebar calculation is given the beams that they connect: 027's RebarCalcClass hands
''' the calculation of an element of such a type (other than a PT梁) its beam. The names are the ones RebarCalcClass
''' itself lists, twice, in the same test (type not PT梁 and in the list) where it collects the beams of connected
''' columns (GetLinkGirderId and the batch calculation's beam lookup).
''' </summary>
Public NotInheritable Class TypeCollection
    Private Sub New()
    End Sub

    Public Shared ReadOnly TypeList As New List(Of String) From {"连接暗柱", "连接端柱", "连接梁端柱阵列钢筋"}
End Class
