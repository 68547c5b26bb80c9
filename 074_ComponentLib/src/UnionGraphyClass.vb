' What 069 CADIntoLibIxreVik's wall conversion (WallSetForm, wallChangleClass) and strip footing conversion
' (StripFootingChange) call on RebarChange.UnionGraphyClass and the tree lacks: the loading of the label texts and
' graphics (Init), and their grouping, each group of touching graphics with the texts near it (UnionTextAndGraphy);
' written from those callers.
Imports CadLib

Namespace Global.RebarChange
    Partial Public Class UnionGraphyClass
        ''' <summary>One group: graphics that touch one another (GraphyObjs) and the texts taken into it (TextList).</summary>
        Public Class GraphicsGroupClass
            Public TextList As New List(Of TextObjectBlock)
            Public GraphyObjs As New List(Of GraphicsBlock)
        End Class

        ''' <summary>The texts of the last Init that no group has taken.</summary>
        Private Shared texts As New List(Of TextObjectBlock)

        ''' <summary>Loads the texts and the graphics (into a new graphyQuadTree); either may be Nothing.</summary>
        Public Shared Sub Init(ByVal textList As List(Of TextObjectBlock), ByVal graphList As List(Of GraphicsBlock))
            texts = If(textList Is Nothing, New List(Of TextObjectBlock), New List(Of TextObjectBlock)(textList))
            graphyQuadTree = New Global.GraphicsMathLib.QuadTreeClass
            If graphList Is Nothing Then Return
            For Each obj As GraphicsBlock In graphList
                graphyQuadTree.InsertObj(obj)
            Next
        End Sub

        ''' <summary>The texts that no group has taken (all of them before UnionTextAndGraphy).</summary>
        Public Shared Function GetAllTexts() As List(Of TextObjectBlock)
            Return texts
        End Function

        ''' <summary>
        ''' Groups the graphics that touch (UnionGraphys) and gives each text to the nearest group whose graphics come
        ''' within the distance of it (box to box). Only groups that took a text are given; their texts leave
        ''' GetAllTexts. (The flags, the other version's options of what may join a group, are not read.)
        ''' </summary>
        Public Shared Function UnionTextAndGraphy(ByVal distance As Double, ByVal flag1 As Boolean, ByVal flag2 As Boolean, ByVal flag3 As Boolean,
                                                  ByVal flag4 As Boolean, ByVal flag5 As Boolean, ByVal flag6 As Boolean) As List(Of GraphicsGroupClass)
            Dim groups As New List(Of GraphicsGroupClass)
            For Each objs As List(Of GraphicsBlock) In UnionGraphys(False).Values
                Dim group As New GraphicsGroupClass
                group.GraphyObjs.AddRange(objs)
                groups.Add(group)
            Next
            For i As Integer = texts.Count - 1 To 0 Step -1
                Dim best As GraphicsGroupClass = Nothing
                Dim bestDis As Double = distance
                For Each group As GraphicsGroupClass In groups
                    For Each obj As GraphicsBlock In group.GraphyObjs
                        Dim dis As Double = BoxGap(texts(i).DblMbr, obj.DblMbr)
                        If dis <= bestDis Then
                            bestDis = dis
                            best = group
                        End If
                    Next
                Next
                If best Is Nothing Then Continue For
                best.TextList.Insert(0, texts(i))
                texts.RemoveAt(i)
            Next
            Return groups.Where(Function(g) g.TextList.Count > 0).ToList()
        End Function

        Private Shared Function BoxGap(ByVal a As MBRDoubleVar, ByVal b As MBRDoubleVar) As Double
            Dim dx As Double = Math.Max(0, Math.Max(a.XMin - b.XMax, b.XMin - a.XMax))
            Dim dy As Double = Math.Max(0, Math.Max(a.YMin - b.YMax, b.YMin - a.YMax))
            Return Math.Sqrt(dx * dx + dy * dy)
        End Function
    End Class
End Namespace
