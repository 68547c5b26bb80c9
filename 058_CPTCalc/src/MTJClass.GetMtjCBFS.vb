' Computes, for one board element, a list of CBFSInfo records for the strips along the edges of
' its bottom area where other board elements from mtjInterElem.ColInterMtj overlap it. Each record
' holds the strip's length, its height span and per-category areas of further intersecting
' elements. GetMtjCBFS first keeps the board-type intersecting elements that overlap the board in
' both height and plan. It then walks each edge line of the board's bottom area, clips the line
' against those elements and orders the pieces with GetOrderObjParam. Each ordered piece is
' clipped again against the other element categories held by mtjInterElem, reordered, and its
' length times overlap height is summed into area fields, while contributing element ids go into
' the caller's col3DCheckId without repeats.
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitLib

Partial Public Class MTJClass
    Inherits BasicClass

    ''' <summary>
    ''' Returns Nothing when the board, its thickness or its board-type intersections yield nothing
    ''' usable. Otherwise it returns a Collection of CBFSInfo, one per ordered edge piece with a
    ''' nonzero id, which is empty when no edge line meets any kept element. col3DCheckId must not
    ''' be Nothing once any piece passes the overlap test, because ids are added to it keyed by
    ''' their string form.
    ''' </summary>
    Private Function GetMtjCBFS(ByVal mtj As Element, ByVal mtjInterElem As MTJInterElem, ByRef col3DCheckId As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection
        ' Only ColInterMtj is required here; each other category collection in mtjInterElem is
        ' checked for Nothing and emptiness before it is used further down.
        If mtj Is Nothing OrElse mtjInterElem.ColInterMtj Is Nothing OrElse mtjInterElem.ColInterMtj.Count = 0 Then
            Return Nothing
        End If

        '找到模板的有效厚度
        Dim dbBoardPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, mtj)
        ' A thickness of exactly zero ends the calculation before any geometry is built.
        If dbBoardPly = 0 Then
            Return Nothing
        End If

        ' col gathers the CBFSInfo results. colMtjInfo holds the kept board-type elements with
        ' their heights and bottom areas, so that geometry is fetched once and reused for every
        ' edge line.
        Dim col As New Microsoft.VisualBasic.Collection
        Dim colMtjInfo As New Microsoft.VisualBasic.Collection
        Dim gbMtj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(mtj)
        Dim dbMtjUpHeight As Double = 0
        Dim dbMtjDownHeight As Double = 0
        ' The board's absolute top and bottom heights are filled ByRef; they drive every
        ' height-overlap test below and the height span of each result.
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, mtj, dbMtjUpHeight, dbMtjDownHeight)

        '根据模板相交构件
        For Each inter As Element In mtjInterElem.ColInterMtj
            Dim dbInterUpHeight As Double = 0
            Dim dbInterDownHeight As Double = 0
            ' Each intersecting board's top and bottom are read with the same routine as the main
            ' board's, so the two ranges are comparable.
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, inter, dbInterUpHeight, dbInterDownHeight)
            Dim dbCrossHeight As Double = 0
            ' IsCross decides whether the two height ranges overlap, and the value left in
            ' dbCrossHeight is what the thickness test below compares.
            If BaseGraphy.IsCross(dbMtjUpHeight, dbMtjDownHeight, dbInterUpHeight, dbInterDownHeight, dbCrossHeight) Then
                Dim dbInterPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, inter)
                ' An overlap equal to the main board's thickness within PRECISION is skipped, for
                ' example thickness 0.12 and overlap 0.12, so only partial height overlaps produce
                ' strips. dbInterPly is read before this test but is only stored when the element
                ' is kept.
                If Math.Abs(dbBoardPly - dbCrossHeight) < PRECISION Then
                    Continue For
                End If

                Dim gbInterBottomArea As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(inter)
                ' Only elements whose bottom area overlaps the main board's bottom area in plan
                ' are kept.
                If OverlayClass.IsOverGraphy(gbMtj, gbInterBottomArea) Then
                    ' MTJInfo bundles the element, its thickness, both heights and its bottom area
                    ' for reuse in the per-edge loop.
                    Dim mtji As New MTJInfo
                    mtji.mtj = inter
                    mtji.mtjPly = dbInterPly
                    mtji.mtjUpheight = dbInterUpHeight
                    mtji.mtjDownheight = dbInterDownHeight
                    mtji.mtjAreaObj = gbInterBottomArea

                    colMtjInfo.Add(mtji)
                End If
            End If
        Next

        ' Without any kept element there are no strips to measure, so Nothing is returned rather
        ' than an empty collection.
        If colMtjInfo.Count = 0 Then
            Return Nothing
        End If

        ' The board's bottom area is turned into its edge lines; each line is processed on its own
        ' and may yield several strips.
        Dim colTempLine As Microsoft.VisualBasic.Collection = BaseGraphy.TransAreaobjToLineObj(gbMtj)
        If colTempLine Is Nothing Then
            Return Nothing
        End If

        For Each gbLine As GraphicsBlock In colTempLine
            '找到线上的构件数据,进行排列
            Dim col3DTemp As New Microsoft.VisualBasic.Collection
            For Each mtji As MTJInfo In colMtjInfo
                Dim temp() As GraphicsBlock = Nothing
                ' The pieces of the edge line lying over this element's bottom area come back in
                ' temp, which stays Nothing when they do not meet.
                Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, gbLine, mtji.mtjAreaObj, temp)
                If temp Is Nothing = False Then
                    For Each g As GraphicsBlock In temp
                        col3DTemp.Add(g)
                        col3DTemp.Add(mtji.mtjUpheight)
                        col3DTemp.Add(mtji.mtjDownheight)
                        ' The element id is stored as an Integer; an id of 0 in this slot is later
                        ' treated as carrying no element.
                        col3DTemp.Add(mtji.mtj.Id.IntegerValue)
                    Next
                End If
            Next

            ' An edge line that no kept element touches produces no record.
            If col3DTemp.Count = 0 Then
                Continue For
            End If

            Dim colOrder As Microsoft.VisualBasic.Collection = Nothing
            ' GetOrderObjParam arranges the pieces along gbLine into colOrder; a Nothing or empty
            ' result skips the whole line.
            GetOrderObjParam(gbLine, col3DTemp, colOrder)
            If colOrder Is Nothing OrElse colOrder.Count = 0 Then
                Continue For
            End If

            '进行组合处理
            For k As Integer = 1 To colOrder.Count Step 4
                ' Groups whose id slot is 0 produce no record.
                If colOrder(k + 3) = 0 Then
                    Continue For
                End If

                Dim mi As New CBFSInfo
                ' The strip length is the length of the ordered piece itself.
                mi.len = (CType(colOrder(k), GraphicsBlock)).CalcLen()
                ' The height span depends on where the intersecting element sits relative to the
                ' board. If its bottom is above the board's bottom, the span runs from the board's
                ' bottom up to it: 3.0 and 3.5 give height 0.5. Otherwise, if the board's top is
                ' above the element's top, the span runs from the element's top to the board's
                ' top: 3.8 and 4.0 give 0.2. When neither holds, the three height fields keep
                ' their defaults.
                If dbMtjDownHeight < colOrder(k + 2) Then
                    mi.upheight = colOrder(k + 2)
                    mi.downheight = dbMtjDownHeight
                    mi.height = colOrder(k + 2) - dbMtjDownHeight
                Else
                    If dbMtjUpHeight > colOrder(k + 1) Then
                        mi.upheight = dbMtjUpHeight
                        mi.downheight = colOrder(k + 1)
                        mi.height = dbMtjUpHeight - colOrder(k + 1)
                    End If
                End If

                ' lineUpGraphy is reassigned for every candidate element in each category below,
                ' so it never carries geometry from one element to the next.
                Dim lineUpGraphy As GraphicsBlock = Nothing '构件和当前线最上面的几何体
                ' col3D collects, in the same groups of four, the parts of the current strip
                ' covered by elements from the other categories.
                Dim col3D As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
                '遍历相交模型
                If Not mtjInterElem.ColInterDLJC Is Nothing AndAlso mtjInterElem.ColInterDLJC.Count > 0 Then
                    For Each inter As Element In mtjInterElem.ColInterDLJC
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        MemoryProperDataClass.GetDLCTUpDownHeight(m_doc, m_app, inter, dbInterUpHeight, dbInterDownHeight)
                        Dim dbCrossH As Integer = 0
                        If BaseGraphy.IsCross(dbMtjUpHeight, dbMtjDownHeight, dbInterUpHeight, dbInterDownHeight, dbCrossH) Then
                            lineUpGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, inter)
                            ' An element without upper geometry is skipped and adds nothing to
                            ' col3D.
                            If lineUpGraphy Is Nothing Then
                                Continue For
                            End If

                            Dim temp() As GraphicsBlock = Nothing
                            ' colOrder(k) is the current strip; only its parts over the element's
                            ' upper geometry are recorded, tagged with this element's heights and
                            ' id.
                            Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)
                            If temp Is Nothing = False Then
                                For Each gt As GraphicsBlock In temp
                                    col3D.Add(gt)
                                    col3D.Add(dbInterUpHeight)
                                    col3D.Add(dbInterDownHeight)
                                    col3D.Add(inter.Id.IntegerValue)
                                Next
                            End If
                        End If
                    Next
                End If


                If Not mtjInterElem.ColInterZD Is Nothing AndAlso mtjInterElem.ColInterZD.Count > 0 Then
                    For Each inter As Element In mtjInterElem.ColInterZD
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        MemoryProperDataClass.GetDLCTUpDownHeight(m_doc, m_app, inter, dbInterUpHeight, dbInterDownHeight)
                        Dim dbCrossH As Integer = 0
                        If BaseGraphy.IsCross(dbMtjUpHeight, dbMtjDownHeight, dbInterUpHeight, dbInterDownHeight, dbCrossH) Then
                            lineUpGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, inter)
                            If lineUpGraphy Is Nothing Then
                                Continue For
                            End If

                            Dim temp() As GraphicsBlock = Nothing
                            Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)
                            If temp Is Nothing = False Then
                                For Each gt As GraphicsBlock In temp
                                    col3D.Add(gt)
                                    col3D.Add(dbInterUpHeight)
                                    col3D.Add(dbInterDownHeight)
                                    col3D.Add(inter.Id.IntegerValue)
                                Next
                            End If
                        End If
                    Next
                End If

                If Not mtjInterElem.ColInterJSJ Is Nothing AndAlso mtjInterElem.ColInterJSJ.Count > 0 Then
                    For Each inter As Element In mtjInterElem.ColInterJSJ
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        MemoryProperDataClass.GetDLCTUpDownHeight(m_doc, m_app, inter, dbInterUpHeight, dbInterDownHeight)
                        Dim dbCrossH As Integer = 0
                        If BaseGraphy.IsCross(dbMtjUpHeight, dbMtjDownHeight, dbInterUpHeight, dbInterDownHeight, dbCrossH) Then
                            lineUpGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, inter)
                            If lineUpGraphy Is Nothing Then
                                Continue For
                            End If

                            Dim temp() As GraphicsBlock = Nothing
                            Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)
                            If temp Is Nothing = False Then
                                For Each gt As GraphicsBlock In temp
                                    col3D.Add(gt)
                                    col3D.Add(dbInterUpHeight)
                                    col3D.Add(dbInterDownHeight)
                                    col3D.Add(inter.Id.IntegerValue)
                                Next
                            End If
                        End If
                    Next
                End If

                If Not mtjInterElem.ColInterZj Is Nothing AndAlso mtjInterElem.ColInterZj.Count > 0 Then
                    For Each inter As Element In mtjInterElem.ColInterZj
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        MemoryProperDataClass.GetDLCTUpDownHeight(m_doc, m_app, inter, dbInterUpHeight, dbInterDownHeight)
                        Dim dbCrossH As Integer = 0
                        If BaseGraphy.IsCross(dbMtjUpHeight, dbMtjDownHeight, dbInterUpHeight, dbInterDownHeight, dbCrossH) Then
                            lineUpGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, inter)
                            If lineUpGraphy Is Nothing Then
                                Continue For
                            End If

                            Dim temp() As GraphicsBlock = Nothing
                            Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)
                            If temp Is Nothing = False Then
                                For Each gt As GraphicsBlock In temp
                                    col3D.Add(gt)
                                    col3D.Add(dbInterUpHeight)
                                    col3D.Add(dbInterDownHeight)
                                    col3D.Add(inter.Id.IntegerValue)
                                Next
                            End If
                        End If
                    Next
                End If

                ' JCL elements take their heights from GetQFAbsoluteUDHeight and are clipped
                ' against the area from ConstructGirderAreaObj rather than GetUpGraphy.
                If Not mtjInterElem.ColInterJCL Is Nothing AndAlso mtjInterElem.ColInterJCL.Count > 0 Then
                    For Each inter As Element In mtjInterElem.ColInterJCL
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, inter, dbInterDownHeight, dbInterUpHeight)
                        Dim dbCrossH As Integer = 0
                        If BaseGraphy.IsCross(dbMtjUpHeight, dbMtjDownHeight, dbInterUpHeight, dbInterDownHeight, dbCrossH) Then
                            lineUpGraphy = BaseGraphy.ConstructGirderAreaObj(inter)
                            If lineUpGraphy Is Nothing Then
                                Continue For
                            End If

                            Dim temp() As GraphicsBlock = Nothing
                            Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)
                            If temp Is Nothing = False Then
                                For Each gt As GraphicsBlock In temp
                                    col3D.Add(gt)
                                    col3D.Add(dbInterUpHeight)
                                    col3D.Add(dbInterDownHeight)
                                    col3D.Add(inter.Id.IntegerValue)
                                Next
                            End If
                        End If
                    Next
                End If

                ' The KJZ, QZ, girder, LL, TQ and XJB blocks use a containment test instead of
                ' IsCross. They also store the bottom height before the top height in each group,
                ' so slots i+1 and i+2 hold the heights in that order when the sums are computed.
                If Not mtjInterElem.colInterKJZ Is Nothing AndAlso mtjInterElem.colInterKJZ.Count > 0 Then
                    For Each inter As Element In mtjInterElem.colInterKJZ
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, inter, dbInterDownHeight, dbInterUpHeight)

                        '两构件是否相交
                        If dbInterUpHeight - dbMtjUpHeight > 0.00001 And dbMtjDownHeight - dbInterDownHeight > 0.00001 Then
                            Continue For
                        End If

                        lineUpGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, inter)
                        If lineUpGraphy Is Nothing Then
                            Continue For
                        End If

                        Dim temp() As GraphicsBlock = Nothing
                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)

                        If temp Is Nothing = False Then
                            For Each gt As GraphicsBlock In temp
                                col3D.Add(gt)
                                col3D.Add(dbInterDownHeight)
                                col3D.Add(dbInterUpHeight)
                                col3D.Add(inter.Id.IntegerValue)
                            Next
                        End If
                    Next
                End If

                '圈柱
                If Not mtjInterElem.colInterQZ Is Nothing AndAlso mtjInterElem.colInterQZ.Count > 0 Then
                    For Each inter As Element In mtjInterElem.colInterQZ
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, inter, dbInterDownHeight, dbInterUpHeight)

                        '两构件是否相交
                        If dbInterUpHeight - dbMtjUpHeight > 0.00001 And dbMtjDownHeight - dbInterDownHeight > 0.00001 Then
                            Continue For
                        End If

                        lineUpGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, inter)

                        If lineUpGraphy Is Nothing Then
                            Continue For
                        End If

                        Dim temp() As GraphicsBlock = Nothing
                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)
                        If temp Is Nothing = False Then
                            For Each gt As GraphicsBlock In temp
                                col3D.Add(gt)
                                col3D.Add(dbInterDownHeight)
                                col3D.Add(dbInterUpHeight)
                                col3D.Add(inter.Id.IntegerValue)
                            Next
                        End If

                    Next
                End If

                '圈梁
                If Not mtjInterElem.colInterGirder Is Nothing AndAlso mtjInterElem.colInterGirder.Count > 0 Then
                    For Each inter As Element In mtjInterElem.colInterGirder
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, inter, dbInterUpHeight, dbInterDownHeight)


                        '两构件是否相交
                        If dbInterUpHeight - dbMtjUpHeight > 0.00001 And dbMtjDownHeight - dbInterDownHeight > 0.00001 Then
                            Continue For
                        End If

                        lineUpGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, inter)
                        If lineUpGraphy Is Nothing Then
                            Continue For
                        End If

                        Dim temp() As GraphicsBlock = Nothing
                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)
                        If temp Is Nothing = False Then
                            For Each gt As GraphicsBlock In temp
                                col3D.Add(gt)
                                col3D.Add(dbInterDownHeight)
                                col3D.Add(dbInterUpHeight)
                                col3D.Add(inter.Id.IntegerValue)
                            Next
                        End If
                    Next
                End If

                '梁 2019/09/16
                If Not mtjInterElem.colInterLL Is Nothing AndAlso mtjInterElem.colInterLL.Count > 0 Then
                    For Each inter As Element In mtjInterElem.colInterLL
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, inter, dbInterUpHeight, dbInterDownHeight)


                        '两构件是否相交
                        If dbInterUpHeight - dbMtjUpHeight > 0.00001 And dbMtjDownHeight - dbInterDownHeight > 0.00001 Then
                            Continue For
                        End If

                        lineUpGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, inter)
                        If lineUpGraphy Is Nothing Then
                            Continue For
                        End If

                        Dim temp() As GraphicsBlock = Nothing
                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)
                        If temp Is Nothing = False Then
                            For Each gt As GraphicsBlock In temp
                                col3D.Add(gt)
                                col3D.Add(dbInterDownHeight)
                                col3D.Add(dbInterUpHeight)
                                col3D.Add(inter.Id.IntegerValue)
                            Next
                        End If
                    Next
                End If

                '填墙 2019/09/23
                If Not mtjInterElem.colInterTQ Is Nothing AndAlso mtjInterElem.colInterTQ.Count > 0 Then
                    For Each inter As Element In mtjInterElem.colInterTQ
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        ' Walls take their heights from GetWallAbsoluteUDHeight and otherwise
                        ' follow the same steps as the blocks above.
                        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, inter, dbInterDownHeight, dbInterUpHeight)


                        '两构件是否相交
                        If dbInterUpHeight - dbMtjUpHeight > 0.00001 And dbMtjDownHeight - dbInterDownHeight > 0.00001 Then
                            Continue For
                        End If

                        lineUpGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, inter)
                        If lineUpGraphy Is Nothing Then
                            Continue For
                        End If

                        Dim temp() As GraphicsBlock = Nothing
                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)
                        If temp Is Nothing = False Then
                            For Each gt As GraphicsBlock In temp
                                col3D.Add(gt)
                                col3D.Add(dbInterDownHeight)
                                col3D.Add(dbInterUpHeight)
                                col3D.Add(inter.Id.IntegerValue)
                            Next
                        End If
                    Next
                End If


                '相交悬挂板
                If Not mtjInterElem.colInterXJB Is Nothing AndAlso mtjInterElem.colInterXJB.Count > 0 Then
                    For Each inter As Element In mtjInterElem.colInterXJB
                        Dim dbInterUpHeight As Double = 0
                        Dim dbInterDownHeight As Double = 0
                        ' XJB elements are measured with the board height routine, with the bottom
                        ' output passed before the top output.
                        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, inter, dbInterDownHeight, dbInterUpHeight)

                        '两构件是否相交
                        If dbInterUpHeight - dbMtjUpHeight > 0.00001 And dbMtjDownHeight - dbInterDownHeight > 0.00001 Then
                            Continue For
                        End If

                        lineUpGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, inter)
                        If lineUpGraphy Is Nothing Then
                            Continue For
                        End If

                        Dim temp() As GraphicsBlock = Nothing
                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, colOrder(k), lineUpGraphy, temp)
                        If temp Is Nothing = False Then
                            For Each gt As GraphicsBlock In temp
                                col3D.Add(gt)
                                col3D.Add(dbInterDownHeight)
                                col3D.Add(dbInterUpHeight)
                                col3D.Add(inter.Id.IntegerValue)
                            Next
                        End If
                    Next
                End If


                ' The covered parts gathered from all categories are ordered along the strip, the
                ' same way the edge pieces were ordered along the edge line.
                Dim colFilterOrder As Microsoft.VisualBasic.Collection = Nothing
                GetOrderObjParam(colOrder(k), col3D, colFilterOrder)

                ' A strip that no category covers is still returned, with only its length and
                ' height span set and every area left at zero.
                If colFilterOrder Is Nothing OrElse colFilterOrder.Count = 0 Then
                    col.Add(mi)
                    Continue For
                End If


                ' There is one accumulator per area field; each receives sums of piece length
                ' times overlap height.
                Dim dljc As Double = 0
                Dim zd As Double = 0
                Dim jsj As Double = 0
                Dim jcl As Double = 0
                Dim zj As Double = 0
                Dim kjz As Double = 0
                Dim qz As Double = 0
                Dim GirderArea As Double = 0
                Dim LL As Double = 0
                Dim TQ As Double = 0
                Dim XJB As Double = 0

                ' colFilterOrder is read in the same groups of four: i is the piece, i+1 and i+2
                ' its two heights, i+3 its element id.
                For i As Integer = 1 To colFilterOrder.Count Step 4
                    If colFilterOrder(i + 3) = 0 Then
                        Continue For
                    End If
                    ' The element's specification value is read from PubModule.m_doc through its
                    ' id and strSpecificationPropName, and it selects the accumulator below.
                    Dim strSpecy As String = RevitDBOClass.GetProperValue((PubModule.m_doc.GetElement(New ElementId(CInt(colFilterOrder(i + 3))))), PubModule.m_doc, strSpecificationPropName)

                    Dim dbFlag As Double = 0
                    ' The overlap is taken between the range from the strip element's bottom to
                    ' the board's bottom and the piece's two heights. Three of these values pass
                    ' through CInt, so they are rounded to whole numbers before the test, and
                    ' dbFlag receives the overlap.
                    If BaseGraphy.IsCross(CInt(colOrder(k + 2)), dbMtjDownHeight, CInt(colFilterOrder(i + 1)), CInt(colFilterOrder(i + 2)), dbFlag) Then
                        ' Only the first matching branch runs, adding piece length times dbFlag to
                        ' one accumulator: a piece 2.0 long with an overlap of 0.3 adds 0.6. A
                        ' piece whose specification matches no branch adds nothing, but its id is
                        ' still recorded below.
                        If strSpecy = RevitLib.RevitEnumClass.全局错误 Then
                            dljc += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then
                            zj += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then
                            zd += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then
                            jsj += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then
                            jcl += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then
                            kjz += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then
                            qz += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then
                            GirderArea += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then
                            GirderArea += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then '2019/09/16
                            GirderArea += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then '2019/09/23
                            LL += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then '2019/09/23
                            TQ += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then '2019/09/23
                            TQ += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        ElseIf strSpecy = RevitLib.RevitEnumClass.全局错误 Then
                            XJB += (CType(colFilterOrder(i), GraphicsBlock)).CalcLen * dbFlag
                        End If

                        ' Collection.Add throws on a duplicate key, so the id is added under its
                        ' string form only when it is absent. A collection reused across several
                        ' boards therefore holds once each element that passed the overlap test.
                        If col3DCheckId.Contains(colFilterOrder(i + 3).ToString()) = False Then
                            Call col3DCheckId.Add(colFilterOrder(i + 3), colFilterOrder(i + 3).ToString(), Nothing, Nothing)
                        End If
                    End If
                Next


                ' The sums are copied into the record only after every piece of the strip has been
                ' visited.
                mi.dljcArea = dljc
                mi.zdArea = zd
                mi.jsjArea = jsj
                mi.jclArea = jcl
                mi.zjArea = zj
                mi.kjzArea = kjz
                mi.qzArea = qz
                mi.GirderArea = GirderArea
                mi.llArea = LL
                mi.tqArea = TQ
                mi.xjbArea = XJB

                col.Add(mi)
            Next
        Next

        ' col holds records in edge-line order and, within a line, in the order GetOrderObjParam
        ' produced.
        Return col
    End Function

End Class
