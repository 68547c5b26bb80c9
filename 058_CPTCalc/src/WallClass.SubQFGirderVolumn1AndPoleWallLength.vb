' The two members of this partial WallClass measure how a girder meets other members, both in plan
' and in elevation. GetPoleWallLengthByEntity keeps the pole-wall overlay objects whose height
' range crosses the girder and clips the girder's plan line against each of them. It sums the
' lengths of the clipped pieces and returns the crossed objects through its ByRef collection.
' SubQFGirderVolumn1 builds the girder's footprint against the wall (curEle) and gathers the beams
' that cover it, the main girders that cross it and the pole-wall objects. It resolves their
' overlaps and appends one volume per category to five ByRef arrays. Both read m_doc and m_app,
' and the pole-wall collection the first fills has the OverObjClass shape the second takes as
' colCrossQFGCPoleWall.
Imports System.Math
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CptLib
Imports Autodesk.Revit.UI.Events
Imports ComponentLib.ComponentPR
Imports System.Runtime.InteropServices
Imports ElevationLib
Imports GraphicsMathLib
Imports Func.PublicFun

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 获取与梁线重叠的外墙柱长度
    ''' </summary>
    Private Function GetPoleWallLengthByEntity(qfgGirder As Element, qfgLineGraphy As CadLib.GraphicsBlock, colPoleWallOverObj As Collection, ByRef colCrossQFGPoleWall As Collection) As Double
        ' An empty pole-wall list or a missing girder line yields 0. In that case the ByRef
        ' colCrossQFGPoleWall keeps whatever the caller passed, because it is only reset below.
        If colPoleWallOverObj Is Nothing OrElse colPoleWallOverObj.Count = 0 OrElse qfgLineGraphy Is Nothing Then
            Return 0
        End If
        Dim lwPoleWall As Double = 0
        Dim colAreaObj As New Collection
        ' The collection is reset here so that the caller receives only the pole-wall objects
        ' crossed in this call.
        colCrossQFGPoleWall = New Collection
        Dim nQFCenterFlHeight As Integer = 0
        Dim nQFCUpFlHeight As Integer = 0

        ' The girder's absolute heights are read once and reused in every pole-wall IsCross test
        ' below.
        Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, qfgGirder, nQFCUpFlHeight, nQFCenterFlHeight)
        For Each curOverObj As OverObjClass In colPoleWallOverObj
            '开始重叠判断
            If curOverObj.obj Is Nothing Then
            Else
                Dim bolIsCross As Integer = 0
                ' Only objects whose vertical range crosses the girder's are clipped in plan; the
                ' IsCross output value is not used in this function.
                If IsCross(nQFCenterFlHeight, nQFCUpFlHeight, curOverObj.upHeight, curOverObj.downHeight, bolIsCross) = True Then
                    '开始求重叠面积
                    Dim curOverAreaObj() As CadLib.GraphicsBlock = Nothing
                    ' Clips the girder line against the pole-wall outline. A Nothing result means
                    ' there is no plan overlap, so the object is neither recorded nor measured.
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, qfgLineGraphy, curOverObj.obj, curOverAreaObj)
                    If curOverAreaObj Is Nothing Then
                    Else
                        ' The crossed object is recorded once, even when the clip yields several
                        ' pieces.
                        colCrossQFGPoleWall.Add(curOverObj, Nothing, Nothing, Nothing)
                        For Each curAreaObj As CadLib.GraphicsBlock In curOverAreaObj
                            ' Each clipped piece becomes four consecutive entries: graphic, up
                            ' height, down height and element id. For example, two pieces give
                            ' eight entries, with the first at 1..4 and the second at 5..8.
                            colAreaObj.Add(curAreaObj, Nothing, Nothing, Nothing)
                            colAreaObj.Add(curOverObj.upHeight, Nothing, Nothing, Nothing)
                            colAreaObj.Add(curOverObj.downHeight, Nothing, Nothing, Nothing)
                            colAreaObj.Add(curOverObj.id, Nothing, Nothing, Nothing)
                        Next
                    End If
                End If
            End If
        Next
        Dim colSameAreaObj As Collection = Nothing
        ' colSameAreaObj is built from the pieces along the girder line, and the loop below reads
        ' it in the same four-entry groups.
        Call GetOrderObjParamByPole(qfgLineGraphy, colAreaObj, colSameAreaObj)
        If colSameAreaObj Is Nothing OrElse colSameAreaObj.Count = 0 Then
            Return 0
        End If
        ' Step 4 visits one group per piece, where i holds the graphic and i+3 the id. Groups
        ' whose id is 0 are skipped, and every other group adds its graphic's CalcLen.
        For i As Integer = 1 To colSameAreaObj.Count Step 4
            If colSameAreaObj(i + 3) = 0 Then
            Else
                Dim curComLcn As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colSameAreaObj(i + 3)))), m_doc, CptLib.enumFieldName.FieldName.ToString)
                lwPoleWall += CType(colSameAreaObj(i), CadLib.GraphicsBlock).CalcLen
            End If
        Next
        Return lwPoleWall
    End Function


    ''' <summary>
    ''' 求构件的容积
    ''' </summary>
    Private Sub SubQFGirderVolumn1(colCrossQFGC As Collection, colCrossGrider As Collection, curQFCGirder As Element, wallAreaObj As CadLib.GraphicsBlock, qfgcAreaObj As CadLib.GraphicsBlock, ByRef qlCrossVol() As Double, ByRef flCrossVol() As Double, ByRef glCrossVol() As Double, ByRef ctCrossVol() As Double, ByRef griderCrossVol() As Double, colCrossQFGCPoleWall As Collection, isParalle As Boolean)
        ' These are the running totals per category. They stay 0 through every early exit or empty
        ' branch below, so the slot appended for this call then holds 0.
        Dim curQLCrossVol As Double = 0.0
        Dim curFLCrossVol As Double = 0.0
        Dim curGLCrossVol As Double = 0.0
        Dim curCrossGriderVol As Double = 0.0
        Dim curCTCrossVol As Double = 0.0
        ' Each array grows by one slot per call. Nothing becomes a one-element array, and ReDim
        ' Preserve arr(arr.Length) raises the upper bound to the old length. For example, length 3
        ' becomes indices 0..3 with the new slot at 3, so this girder's result always goes to
        ' Length - 1.
        If qlCrossVol Is Nothing Then
            ReDim qlCrossVol(0)
        Else
            ReDim Preserve qlCrossVol(qlCrossVol.Length)
        End If
        If flCrossVol Is Nothing Then
            ReDim flCrossVol(0)
        Else
            ReDim Preserve flCrossVol(flCrossVol.Length)
        End If
        If glCrossVol Is Nothing Then
            ReDim glCrossVol(0)
        Else
            ReDim Preserve glCrossVol(glCrossVol.Length)
        End If
        If ctCrossVol Is Nothing Then
            ReDim ctCrossVol(0)
        Else
            ReDim Preserve ctCrossVol(ctCrossVol.Length)
        End If
        If griderCrossVol Is Nothing Then
            ReDim griderCrossVol(0)
        Else
            ReDim Preserve griderCrossVol(griderCrossVol.Length)
        End If
        ' A cross list with a single entry counts as nothing to check; the loop below skips the
        ' girder's own id. If there are also no girders and no pole-wall objects, the new slots
        ' get zeros and the routine ends.
        If colCrossQFGC Is Nothing OrElse colCrossQFGC.Count <= 1 _
            Then
            If colCrossGrider Is Nothing OrElse colCrossGrider.Count = 0 _
                Then
                If colCrossQFGCPoleWall Is Nothing OrElse colCrossQFGCPoleWall.Count = 0 Then
                    qlCrossVol(qlCrossVol.Length - 1) = curQLCrossVol
                    flCrossVol(flCrossVol.Length - 1) = curFLCrossVol
                    glCrossVol(glCrossVol.Length - 1) = curGLCrossVol
                    ctCrossVol(ctCrossVol.Length - 1) = curCTCrossVol
                    griderCrossVol(griderCrossVol.Length - 1) = curCrossGriderVol
                    Exit Sub
                End If
            End If
        End If
        Dim pt1 As CadLib.PointDouble = Nothing
        Dim pt2 As CadLib.PointDouble = Nothing
        Dim qfgLineGraphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curQFCGirder)
        qfgLineGraphy.GetBegEndPoint(pt1, pt2)
        Dim qfgAreaObj As CadLib.GraphicsBlock = Nothing
        ' In the parallel case the footprint follows the wall instead of an area overlay. The
        ' girder line is moved by its distance to the wall midline, using the wall start point as
        ' reference. Its common part with the midline is then widened by half the wall thickness,
        ' lwPly / 2.
        If isParalle = True Then
            Dim newWallLineObj As CadLib.GraphicsBlock = BaseGraphy.GetWallMidlineObj(curEle)
            Dim lwPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)
            Dim ptWallStPly As New CadLib.PointDouble
            Dim ptWallEdPly As New CadLib.PointDouble
            Call newWallLineObj.GetBegEndPoint(ptWallStPly, ptWallEdPly)
            Dim lengthGirderWall As Double = GetTowObjDist(qfgLineGraphy, newWallLineObj)
            Dim movedQFCLineObj As CadLib.GraphicsBlock = LayerObjectClass.GetMoveObj(qfgLineGraphy, lengthGirderWall, ptWallStPly)
            qfgAreaObj = GetAreaObj(LayerObjectClass.GetCrossPartObj(newWallLineObj, movedQFCLineObj), lwPly / 2)
        Else
            Dim arrOverObj() As CadLib.GraphicsBlock = Nothing
            ' Otherwise the footprint is the overlap of the girder area and the wall area, and
            ' only the first piece is used. If there is no overlap, qfgAreaObj stays Nothing and
            ' the slots stay 0.
            OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, qfgcAreaObj, wallAreaObj, arrOverObj)
            If arrOverObj Is Nothing OrElse arrOverObj.Length <= 0 Then
            Else
                qfgAreaObj = arrOverObj(0)
            End If
        End If

        If qfgAreaObj Is Nothing Then
        Else
            Dim nQFGUpHeight As Integer = 0
            Dim nQFGDownHeight As Integer = 0
            ' The QF heights bound every vertical overlap test below. GetGriderHeight supplies
            ' nFlUpHeight, which decides which crossing beams cover this girder.
            Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curQFCGirder, nQFGDownHeight, nQFGUpHeight)
            Dim nFlUpHeight As Integer = 0
            Dim nFlDownHeight As Integer = 0
            Call MemoryProperDataClass.GetGriderHeight(m_doc, curQFCGirder, nFlUpHeight, nFlDownHeight, m_app)

            Dim colUnitCrossQFGC As New Collection
            Dim FLCrossJudgement As New Judgement
            If colCrossQFGC Is Nothing OrElse colCrossQFGC.Count <= 1 Then
            Else
                For Each curCrossQFGC As Element In colCrossQFGC
                    If curQFCGirder.Id.IntegerValue = curCrossQFGC.Id.IntegerValue Then
                        Continue For
                    End If
                    ' Only elements located by a curve, that are not walls, and whose class is one
                    ' of the four beam keywords can cover the girder.
                    If curCrossQFGC.Location Is Nothing OrElse TypeOf curCrossQFGC.Location Is LocationCurve = False OrElse TypeOf curCrossQFGC Is Wall = True Then
                        Continue For
                    End If
                    Dim curFLCLcn As String = MemoryProperDataClass.GetComponentClassName(curCrossQFGC, m_doc, CptLib.enumFieldName.FieldName.ToString)
                    If curFLCLcn = GirderKeyWord.OrdinaryGrider OrElse curFLCLcn = GirderKeyWord.OrdinarySecondaryBeam OrElse curFLCLcn = GirderKeyWord.OrdinaryParallelBeam OrElse curFLCLcn = GirderKeyWord.QLou Then
                    Else
                        Continue For
                    End If
                    Dim curCrossQFGCLineObj As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curCrossQFGC)
                    Dim QFCcurCrossQFGCBegPt As New CadLib.PointDouble
                    Dim curFLEndPt As New CadLib.PointDouble
                    curCrossQFGCLineObj.GetBegEndPoint(QFCcurCrossQFGCBegPt, curFLEndPt)
                    Dim curCrossQFGCFLHeight As Integer = 0
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, curCrossQFGC, curCrossQFGCFLHeight, 0, m_app)
                    ' A crossing beam is kept only if its height exceeds this girder's, or, on a
                    ' tie, if its id is smaller. For example, at equal heights with this id at
                    ' 500, another id of 480 is kept and 520 is skipped.
                    If nFlUpHeight > curCrossQFGCFLHeight Then
                        Continue For
                    ElseIf nFlUpHeight = curCrossQFGCFLHeight Then
                        If curQFCGirder.Id.IntegerValue <= curCrossQFGC.Id.IntegerValue Then
                            '高度相等时ID值小的遮盖
                            Continue For
                        End If
                    End If
                    Dim nQFCUpHeight As Integer = 0
                    Dim nQFCDownHeight As Integer = 0
                    Dim bolIsCross As Integer = 0
                    Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curCrossQFGC, nQFCDownHeight, nQFCUpHeight)
                    If IsCross(nQFGUpHeight, nQFGDownHeight, nQFCUpHeight, nQFCDownHeight, bolIsCross) = False Then
                        Continue For
                    End If
                    If FLCrossJudgement.IsSlantCurve(curCrossQFGC) Then
                        bolIsCross = nFlUpHeight
                    Else
                    End If
                    Dim curOverAreaObj As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(curCrossQFGC)
                    ' A beam also has to overlap the footprint in plan with the area built from
                    ' its own geometry.
                    If OverlayClass.IsOverGraphy1(qfgAreaObj, curOverAreaObj) = False Then
                        Continue For
                    End If
                    Dim curCrossQFGCOverObj As New CptLib.OverObjClass
                    curCrossQFGCOverObj.obj = curOverAreaObj
                    curCrossQFGCOverObj.upHeight = nQFCUpHeight
                    curCrossQFGCOverObj.downHeight = nQFCDownHeight
                    curCrossQFGCOverObj.id = curCrossQFGC.Id.IntegerValue
                    colUnitCrossQFGC.Add(curCrossQFGCOverObj, Nothing, Nothing, Nothing)
                Next
            End If

            If colCrossGrider Is Nothing OrElse colCrossGrider.Count = 0 Then
            Else
                For Each curCrossGrider As Element In colCrossGrider
                    ' Main girders are added on a vertical crossing alone, without the plan
                    ' overlap test applied to the beams above.
                    If FLCrossJudgement.IsMainGirder(m_doc, curCrossGrider) = True Then
                        Dim nCorssQFUp As Integer = 0
                        Dim nCorssQFDown As Integer = 0
                        Dim nIsCross As Integer = 0
                        Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curCrossGrider, nCorssQFDown, nCorssQFUp)
                        If IsCross(nQFGUpHeight, nQFGDownHeight, nCorssQFUp, nCorssQFDown, nIsCross) = True Then
                            Dim curOverAreaObj As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(curCrossGrider)
                            Dim curOverObj As New CptLib.OverObjClass
                            curOverObj.obj = curOverAreaObj
                            curOverObj.upHeight = nCorssQFUp
                            curOverObj.downHeight = nCorssQFDown
                            curOverObj.id = curCrossGrider.Id.IntegerValue
                            colUnitCrossQFGC.Add(curOverObj, Nothing, Nothing, Nothing)
                        End If
                    End If
                Next
            End If

            ' With no covering beams or girders the appended slots stay 0, even when pole-wall
            ' objects exist.
            If colUnitCrossQFGC.Count = 0 Then
            Else
                '外墙柱优先处理
                If colCrossQFGCPoleWall Is Nothing OrElse colCrossQFGCPoleWall.Count = 0 Then
                Else
                    ' Pole-wall objects are appended after the beams and girders in the list
                    ' passed to the overlap resolution.
                    For Each curoverObj As CptLib.OverObjClass In colCrossQFGCPoleWall
                        colUnitCrossQFGC.Add(curoverObj, Nothing, Nothing, Nothing)
                    Next
                End If
                ' The girder's footprint, with its QF heights and id, is the base object whose
                ' overlaps with the listed objects are resolved.
                Dim curGirderOverObj As New CptLib.OverObjClass
                curGirderOverObj.obj = qfgAreaObj
                curGirderOverObj.upHeight = nQFGUpHeight
                curGirderOverObj.downHeight = nQFGDownHeight
                curGirderOverObj.id = curQFCGirder.Id.IntegerValue
                '开始求重叠面积
                Dim ColExcelstr As New Collection
                ' Each key list uses every name as both value and key, so adding the same name
                ' twice to one list would raise an error. The lists are passed together with two
                ' Nothing arguments.
                ColExcelstr.Add("LDANM", "LDANM")
                ColExcelstr.Add("GJCD2D", "GJCD2D")
                ColExcelstr.Add("CTANM", "CTANM")
                ColExcelstr.Add("SGORGSAR", "SGORGSAR")
                Dim ColExcelstr2 As New Collection
                ColExcelstr2.Add("RFSONVAR", "RFSONVAR")
                ColExcelstr2.Add("RFSOFSAR", "RFSOFSAR")
                ColExcelstr2.Add("RFSOPSAR", "RFSOPSAR")
                ColExcelstr2.Add("RFSOTHAR", "RFSOTHAR")
                Dim ColExcelstr3 As New Collection
                ColExcelstr3.Add("GRDVOLM", "GRDVOLM")
                ColExcelstr3.Add("2DVOLM", "2DVOLM")
                ColExcelstr3.Add("BASEGRDVOLM", "BASEGRDVOLM")
                ColExcelstr3.Add("BASE2DVOLM", "BASE2DVOLM")
                ColExcelstr3.Add("PALIGRDVOLM", "PALIGRDVOLM")
                Dim colAreaObj As Collection = Nothing
                Call GetOverObjWithoutRepeat(curGirderOverObj, ColExcelstr _
                                             , ColExcelstr2 _
                                             , ColExcelstr3 _
                                             , Nothing _
                                             , Nothing _
                                             , colUnitCrossQFGC, colAreaObj)
                If colAreaObj Is Nothing OrElse colAreaObj.Count <= 0 Then
                Else
                    For i As Integer = 1 To colAreaObj.Count
                        Dim curAreaOverObj As CptLib.OverObjClass = colAreaObj(i)
                        ' Entries without an element id cannot be classified and are skipped.
                        If IsDBNull(curAreaOverObj.id) OrElse curAreaOverObj.id = 0 Then
                            Continue For
                        End If
                        Dim curAreaObj As CadLib.GraphicsBlock = curAreaOverObj.obj
                        Dim nAreaCross As Integer = 0
                        ' nAreaCross from IsCross multiplies the plan area, so the volume is
                        ' CalcArea × nAreaCross. For example, an area of 0.25 with nAreaCross 400
                        ' adds 100. Entries whose ranges do not cross add nothing.
                        If IsCross(nQFGUpHeight, nQFGDownHeight, curAreaOverObj.upHeight, curAreaOverObj.downHeight, nAreaCross) = False Then
                            Continue For
                        End If
                        Dim curAreaCLcn As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(curAreaOverObj.id)), m_doc, CptLib.enumFieldName.FieldName.ToString)
                        ' Elements that give no class name are skipped.
                        If curAreaCLcn = "" Then
                            Continue For
                        End If
                        ' The volume goes to a bucket by component class: ordinary girder to ql,
                        ' secondary beam to fl, parallel beam to gl, QLou to ct, and the four
                        ' literal volume names to grider. Any other class is dropped.
                        If curAreaCLcn = GirderKeyWord.OrdinaryGrider Then
                            curQLCrossVol += curAreaObj.CalcArea * nAreaCross
                        ElseIf curAreaCLcn = GirderKeyWord.OrdinarySecondaryBeam Then
                            curFLCrossVol += curAreaObj.CalcArea * nAreaCross
                        ElseIf curAreaCLcn = GirderKeyWord.OrdinaryParallelBeam Then
                            curGLCrossVol += curAreaObj.CalcArea * nAreaCross
                        ElseIf curAreaCLcn = GirderKeyWord.QLou Then
                            curCTCrossVol += curAreaObj.CalcArea * nAreaCross
                        ElseIf curAreaCLcn = "BASE2DVOLM" OrElse curAreaCLcn = "GRDVOLM" OrElse curAreaCLcn = "2DVOLM" OrElse curAreaCLcn = "BASEGRDVOLM" Then
                            curCrossGriderVol += curAreaObj.CalcArea * nAreaCross
                        End If
                    Next
                End If
                ' The totals fill the slots appended at the start, one per category, for this
                ' girder.
                qlCrossVol(qlCrossVol.Length - 1) = curQLCrossVol
                flCrossVol(flCrossVol.Length - 1) = curFLCrossVol
                glCrossVol(glCrossVol.Length - 1) = curGLCrossVol
                griderCrossVol(griderCrossVol.Length - 1) = curCrossGriderVol
                ctCrossVol(ctCrossVol.Length - 1) = curCTCrossVol
            End If
        End If
    End Sub
End Class
