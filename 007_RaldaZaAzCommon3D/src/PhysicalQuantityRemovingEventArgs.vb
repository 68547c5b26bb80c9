' Lists the physical quantities being removed, as a read-only collection for event handlers.
Imports System.Collections.ObjectModel
Imports RaldaZa.AzCommon3D.AzData

Public Class PhysicalQuantityRemovingEventArgs
    Inherits EventArgs
    Private _item As ReadOnlyCollection(Of PhysicalQuantity)
    Public ReadOnly Property Item As ReadOnlyCollection(Of PhysicalQuantity)
        Get
            Return _item
        End Get
    End Property
    Public Sub New(removingDatas As IEnumerable(Of PhysicalQuantity))
        If removingDatas Is Nothing Then Throw New Exception($"构造函数参数""{NameOf(removingDatas)}""不能为Nothing(C#为null)！")
        ' ToArray takes a snapshot, so later changes to the source, or re-running a lazy query, do
        ' not alter Item; Nothing is rejected before this.
        Dim items() As PhysicalQuantity = removingDatas.ToArray()
        _item = New ReadOnlyCollection(Of PhysicalQuantity)(items)
    End Sub
End Class
