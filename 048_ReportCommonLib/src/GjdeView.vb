Imports DevExpress.XtraTreeList

''' <summary>
''' 工程量计算式（按构件）in quota mode: the quota items of the chosen component classes with their floors and
''' elements, as 034 ChaKanForm's SelectGj fills it when the project is priced by quota. Written from its callers (the
''' class is not in the tree).
''' </summary>
Public Class GjdeView
    Inherits ViewClass

    Private ReadOnly m_sources As New List(Of Collection)

    ''' <summary>The tree list and the eight result collections (bill, quota, measure bill, measure quota and their construction results).</summary>
    Public Sub init(tl As TreeList, qdk As Collection, dek As Collection, csqd As Collection, csde As Collection,
                    sgqdk As Collection, sgdek As Collection, sgcsqd As Collection, sgcsde As Collection)
        treelist = tl
        m_sources.Clear()
        m_sources.AddRange({qdk, dek, csqd, csde, sgqdk, sgdek, sgcsqd, sgcsde})
    End Sub

    Public Overrides Sub DataInsert(nebn As Boolean, zerobn As Boolean, floorbn As Boolean, iscombine As Boolean)
        list.Clear()
        For i = 0 To m_sources.Count - 1
            AddCol(m_sources(i), If(i = 2, True, nebn OrElse i >= 4), zerobn, floorbn, (i = 0 OrElse i = 1 OrElse i = 3) AndAlso iscombine)
        Next
    End Sub

    ''' <summary>The items of the given classes (classname entries are component classes) with their floors and elements.</summary>
    Public Sub AddGjdeTree(className() As String)
        Dim classes As New HashSet(Of String)(If(className, New String() {}).Where(Function(c) c IsNot Nothing))
        AddDetailTree(list.Cast(Of DataResluts)().Where(Function(d) classes.Contains(d.cptclass)), False, False, "")
    End Sub
End Class
