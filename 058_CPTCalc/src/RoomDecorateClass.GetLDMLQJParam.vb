' Builds wall-contact parameter records for the element ldm and returns them merged so that there
' is one row per height. Pole outlines are first loaded into a quad tree, so each key graphic of
' colCrossWall can look up the poles inside its bounding rectangle. Each wall in a key's
' collection is widened into a band as thick as the wall and overlapped with that key graphic. The
' overlap pieces then drive running length, column-side and GetSubMCDAreaL totals, and the class
' field fsHeight supplies the height stamped on every record.
Imports GraphicsMathLib.OverlayClass
Imports CADLib.GraphicsBlock
Imports CADLib.BaseGraphy
Imports GraphicsMathLib.PubModule
Imports CADLib.Graphics2D
Imports Autodesk.Revit.DB
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ElevationLib.MemoryProperDataClass
Imports CommonLib.CommonClass

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    Private Function GetLDMLQJParam(doc As Document, ldm As Element, IsCalcLDM As Boolean, RoomCurEle As Autodesk.Revit.DB.Element,
                                   colCrossWall As Dictionary(Of CADLib.GraphicsBlock, Collection),
                                   colCrossPole As Collection, FSHeightCondition As Double, DedMcmPRECISION As Double,
                                   ByRef colmaxQJ As Collection, ByRef colMinQj As Collection) As Collection
        ' Both early exits return this empty collection, and so does a run where no wall
        ' qualifies, so callers get an empty result rather than Nothing.
        Dim colRet As New Collection
        If BaseGraphy.GetBoardBottomAreaObj(ldm) Is Nothing Then
            Return colRet
        End If
        If FSHeightCondition = 0 Then
            Return colRet
        End If
        Dim fsSearchheight As Double = fsHeight
        ' The tree is keyed by the element id's integer value, which is turned back into an
        ' element later when a key graphic is queried.
        Dim quadTree As New GraphicsMathLib.QuadTreeClass
        For Each elem As Autodesk.Revit.DB.Element In colCrossPole
            Dim CurGraphy As CADLib.GraphicsBlock = Nothing
            ' Poles with no area graphic are left out of the tree, so they can never count toward
            ' a column side length.
            GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, elem, CurGraphy)
            If CurGraphy Is Nothing Then
                Continue For
            End If
            quadTree.InsertObj(elem.Id.IntegerValue, CurGraphy)
        Next
        ' Keys and values are read at the same index, so colKeys2(index1) is the graphic whose
        ' walls are colValues2(index1).
        Dim colKeys2 As Dictionary(Of CADLib.GraphicsBlock, Collection).KeyCollection = colCrossWall.Keys
        Dim colValues2 As Dictionary(Of CADLib.GraphicsBlock, Collection).ValueCollection = colCrossWall.Values
        Dim index1 As Integer = 0
        For index1 = 0 To colValues2.Count - 1
            Dim colRetWall As Collection = colValues2(index1)
            ' An empty wall collection jumps to the label just before Next, which skips the whole
            ' entry.
            If colRetWall.Count = 0 Then GoTo loop_index1
            Dim index2 As Integer = 1
            ' Collection items are 1-based, so the loop runs from 1 to Count inclusive, and any
            ' item that is not a Wall is passed over.
            For index2 = 1 To colRetWall.Count
                If TypeOf colValues2(index1).Item(index2) Is Wall Then
                Else
                    Continue For
                End If
                Dim bkWall As Wall = colValues2(index1).Item(index2)
                ' Revit reports width in feet, and 304.8 converts it to millimetres, e.g. 0.65617
                ' ft × 304.8 ≈ 200 mm.
                Dim dblBkSectionWid As Double = bkWall.Width * 304.8
                Dim curGraph As CADLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(doc, doc.Application, colValues2(index1).Item(index2))
                If curGraph Is Nothing Then Continue For
                ' The band reaches half the thickness to each side of the location line, e.g. 200
                ' mm gives CInt(100) = 100. CInt rounds, so odd widths lose a fraction.
                Dim AreaBK As CADLib.GraphicsBlock = BaseGraphy.GetAreaObj(curGraph, CInt(dblBkSectionWid / 2))
                Dim retAreaBK() As CADLib.GraphicsBlock = Nothing
                GetOverObj1Graphy(CadObj, colKeys2(index1), AreaBK, retAreaBK)
                ' A wall with no overlap is still kept when IsCalcLDM is False. In that case its
                ' own location graphic becomes the only piece, and that graphic is then measured
                ' by the key's length.
                If retAreaBK Is Nothing = False OrElse IsCalcLDM = False Then

                    If retAreaBK Is Nothing = True Then
                        If IsCalcLDM = False Then '不考虑厚度，但需记录
                            If retAreaBK Is Nothing Then
                                ReDim retAreaBK(0)
                            Else
                                ReDim Preserve retAreaBK(retAreaBK.Length)
                            End If
                            retAreaBK(retAreaBK.Length - 1) = curGraph
                        End If
                    End If
                    Dim colCrossElem As New Collection
                    ' Only poles whose stored box meets the key's DblMbr are considered, which
                    ' keeps the later side-length checks to nearby poles.
                    Dim lstQt As List(Of Integer) = quadTree.GetIdListByMBR(colKeys2(index1).DblMbr)
                    For Each ids As Integer In lstQt
                        ' Ids are resolved against PubModule.m_doc, not the doc parameter.
                        Dim pole As Element = PubModule.m_doc.GetElement(New ElementId(ids))
                        colCrossElem.Add(pole, Nothing, Nothing, Nothing)
                    Next
                    Dim totalLen As Double = 0
                    Dim totalColSideLen As Double = 0
                    Dim ComponentTotalArea As Double = 0 '构件总面积
                    Dim MCDHeight As Double = 0 '施工缝相应面积的高度
                    Dim ComponentAboveHeight As Double = 0
                    Dim FormulaStr As String = String.Empty '公式
                    Dim FormulaAreaResult As Double = 0 '公式借结果
                    Dim FsId As String = String.Empty
                    Dim SumBoardsectionArea As Double = 0 '板截面面积
                    Dim colPole3DCheckId As New Collection
                    Dim colMCD3DCheckId As New Collection
                    For Each MCDGraph As CADLib.GraphicsBlock In retAreaBK
                        ' Each overlap piece adds its own length; the stand-in location graphic
                        ' adds the key's length.
                        If MCDGraph Is curGraph Then totalLen = totalLen + colKeys2(index1).CalcLen() Else totalLen = totalLen + MCDGraph.CalcLen()
                        ' colPole3DCheckId is shared across all pieces of this wall and gathers
                        ' the pole ids that the column-side measurement records.
                        totalColSideLen = totalColSideLen + GetLDMColumnSideLen(colCrossElem, ldm, CurGraphy, MCDGraph, colPole3DCheckId)
                        ' One set of accumulators is used across every piece of the wall, and
                        ' afterwards these values fill mcdLen, mcdArea, mcdSideFormula and
                        ' mcdSideArea.
                        GetSubMCDAreaL(ldm, RoomCurEle, IsCalcLDM, PubModule.m_doc, PubModule.m_app, fsSearchheight, FSHeightCondition, ComponentAboveHeight, DedMcmPRECISION, SumBoardsectionArea, ComponentTotalArea, FormulaStr, FormulaAreaResult, FsId, colMCD3DCheckId, MCDGraph, colValues2(index1).Item(index2))
                    Next
                    ' One record is produced per qualifying wall per key graphic. Its height is
                    ' the same fsSearchheight value for all of them unless GetSubMCDAreaL changes
                    ' it.
                    Dim qjParam As New LDMQJParam
                    qjParam.height = fsSearchheight
                    qjParam.len = totalLen
                    qjParam.columnSideLen = totalColSideLen
                    qjParam.mcdLen = ComponentAboveHeight
                    qjParam.mcdArea = ComponentTotalArea
                    qjParam.elem = colValues2(index1).Item(index2)
                    qjParam.colPole3DCheckId = colPole3DCheckId
                    qjParam.colMCD3DCheckId = colMCD3DCheckId
                    qjParam.mcdSideFormula = FsId
                    qjParam.mcdSideArea = FormulaAreaResult
                    colRet.Add(qjParam)
                End If

            Next
loop_index1:
        Next
        Dim colRets As New Collection
        '将高度值合并
        If colRet.Count > 0 Then
            ' Each surviving record absorbs every later record whose height lies within 1 of its
            ' own. Heights 3000, 3000.4 and 2800 with lengths 5000, 2000 and 1000 give the rows
            ' (3000, 7000) and (2800, 1000). Matching is always against the first record's height,
            ' not a chain of neighbours.
            For i As Integer = 1 To colRet.Count
                Dim h1 As Double = CType(colRet.Item(i), LDMQJParam).height
                Dim l1 As Double = CType(colRet.Item(i), LDMQJParam).len
                ' l1 keeps the starting length for the skip test, while l2 grows as matching
                ' records are added.
                Dim l2 As Double = CType(colRet.Item(i), LDMQJParam).len
                Dim mcdLen As Double = CType(colRet.Item(i), LDMQJParam).mcdLen
                Dim mcdArea As Double = CType(colRet.Item(i), LDMQJParam).mcdArea
                Dim mcdSideArea As Double = CType(colRet.Item(i), LDMQJParam).mcdSideArea
                Dim mcdSideFormula As String = CType(colRet.Item(i), LDMQJParam).mcdSideFormula
                Dim columnSideLen As Double = CType(colRet.Item(i), LDMQJParam).columnSideLen
                ' col1 and col2 are the first record's own collections, so new ids are added to
                ' them in place and not to copies.
                Dim col1 As Collection = CType(colRet.Item(i), LDMQJParam).colPole3DCheckId
                Dim col2 As Collection = CType(colRet.Item(i), LDMQJParam).colMCD3DCheckId
                ' A record with zero height and zero length is either one already absorbed or one
                ' that started empty, and it yields no row.
                If h1 = 0 AndAlso l1 = 0 Then
                    Continue For
                End If
                For j As Integer = i + 1 To colRet.Count
                    Dim h2 As Double = CType(colRet.Item(j), LDMQJParam).height
                    Dim l2J As Double = CType(colRet.Item(j), LDMQJParam).len
                    If h2 = 0 AndAlso l2J = 0 Then
                        Continue For
                    End If
                    If Math.Abs(h1 - h2) < 1 Then
                        l2 = l2 + l2J
                        mcdLen += CType(colRet.Item(j), LDMQJParam).mcdLen
                        mcdArea += CType(colRet.Item(j), LDMQJParam).mcdArea
                        mcdSideArea += CType(colRet.Item(j), LDMQJParam).mcdSideArea
                        columnSideLen += CType(colRet.Item(j), LDMQJParam).columnSideLen
                        mcdSideFormula += CType(colRet.Item(j), LDMQJParam).mcdSideFormula
                        ' The absorbed entry's height, len, mcdLen and mcdArea are reset, so
                        ' when the outer loop reaches it, it yields no row of its own.
                        colRet.Item(j).height = 0
                        colRet.Item(j).len = 0
                        colRet.Item(j).mcdLen = 0
                        colRet.Item(j).mcdArea = 0
                        For Each iCheckId As Integer In CType(colRet.Item(j), LDMQJParam).colPole3DCheckId
                            ' The id's string is the collection key, so an id seen in several
                            ' merged records is stored only once.
                            If Not col1.Contains(iCheckId.ToString) Then
                                col1.Add(iCheckId, iCheckId.ToString)
                            End If
                        Next
                        For Each iCheckId As Integer In CType(colRet.Item(j), LDMQJParam).colMCD3DCheckId
                            If Not col2.Contains(iCheckId.ToString) Then
                                col2.Add(iCheckId, iCheckId.ToString)
                            End If
                        Next
                    End If
                Next
                Dim qjParam As New LDMQJParam
                qjParam.height = h1
                qjParam.len = l2
                qjParam.columnSideLen = columnSideLen
                qjParam.mcdLen = mcdLen
                qjParam.mcdArea = mcdArea
                qjParam.mcdSideArea = mcdSideArea
                ' Concatenating with "" turns a Nothing formula into an empty string.
                qjParam.mcdSideFormula = "" & mcdSideFormula
                qjParam.colMCD3DCheckId = col2
                qjParam.colPole3DCheckId = col1
                colRets.Add(qjParam)
            Next
        End If
        ' The merged list is returned, and the unmerged colRet stays local with its absorbed
        ' entries zeroed.
        Return colRets
    End Function



End Class
