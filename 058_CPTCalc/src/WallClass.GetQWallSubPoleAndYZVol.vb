' Measures how much of a wall's volume is taken up by the poles and the YZL, YZZ, YZB and YZQ
' elements that cross it, and adds the results to the ByRef volume totals. Each crossing element
' is reduced to a plan outline plus a bottom and top elevation and wrapped in an OverObjClass with
' a priority. GZZMYC poles are handled differently: they are split into stacked LevelAreaGraphy
' layers in colGZZMYCParam. The queued entries are grouped by OrderAreaGraphysByElevation1 and
' filtered against the wall's own entry by GetOverObjWithoutRepeat. Each surviving entry's plan
' area times its IsCross height goes to one total, chosen by priority and component type, and its
' id and outline are recorded in colSubVolPole, col3DCheckId and PoleObjs.
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Convert
Imports Autodesk.Revit
Imports CadLib
Imports BaseControlLib
Imports GraphicsMathLib
Imports AdWindows
Imports ElevationLib
Imports ComponentLib
Imports ProjectXmlAndImge
Imports CptLib
Imports System.Windows.Forms
Imports System.Windows.Media
Imports CommonLib
Imports LockClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "计算柱模S(&Vol)及墙柱面ZMYC"

    ''' <summary>
    ''' Every volume output is added to with +=, never reset here, so the caller must zero the
    ''' totals or they keep accumulating across calls. objParam, by contrast, is replaced with a new
    ''' collection once the wall's section and heights are known. PoleObjs may come in as Nothing
    ''' and grows by one slot per appended outline.
    ''' </summary>
    Private Sub GetQWallSubPoleAndYZVol(colCrossYZL As Collection, colCrossPole As Collection, curPly As Double,
                                           isUltra As Boolean, ByRef PoleObjs() As CadLib.GraphicsBlock, ByRef yzlVol As Double, ByRef poleVol As Double,
                                           ByRef objParam As Collection, ByRef colGZZMYC As Collection, ByRef colGZZMYCParam As Collection,
                                           ByRef col3DCheckId As Collection, ByRef yzqVol As Double, colCrossYZQ As Collection,
                                           ByRef yzbVol As Double, colCrossYZB As Collection, ByRef yzneqVol As Double, ByRef yzzVol As Double, colCrossYZZ As Collection)
        ' When all five crossing collections are Nothing or empty there is nothing to deduct, and
        ' returning here leaves every ByRef output, objParam included, exactly as the caller
        ' passed it.
        If (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso
            (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) Then Exit Sub
        ' The wall's plan section at curPly is used in three places: to test poles for overlap, to
        ' clip YZL bottom faces, and as the wall's own entry in the final filtering.
        Dim yzLineBody As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(curEle, CurGraphy, curPly)     '取墙体截面

        ' Without a section there is nothing to clip or compare against, so the routine returns
        ' before objParam is replaced.
        If yzLineBody Is Nothing Then Exit Sub
        Dim modelUpheight As Double = 0, modelLowheight As Double = 0
        ' Every crossing element's vertical range is tested against this top and bottom pair with
        ' IsCross.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, modelUpheight, modelLowheight)             '墙顶、底标高
        ' colGZZMYC is created only when missing, so elements from earlier calls are kept, while
        ' objParam always starts empty so that only this wall's entries are grouped below.
        If colGZZMYC Is Nothing Then colGZZMYC = New Collection
        objParam = New Collection
        ' In ultra mode the bottom of the tested range is raised by CGCondition, so only the part
        ' above that offset is measured. For example, a wall from 0 to 3000 with a CGCondition of
        ' 100 is tested as 100 to 3000, and a wall no taller than CGCondition returns with nothing
        ' added.
        If isUltra Then
            If modelUpheight <= modelLowheight + PubModule.CGCondition Then Exit Sub
            modelLowheight += PubModule.CGCondition '在墙底绘制
        End If

        '获取相交图形
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            ' A pole counts only if its height range meets the wall's and it has a non-empty area
            ' outline. It then ends up in one of three places: stacked GZZMYC layers in
            ' colGZZMYCParam, a single full-height layer, or a priority-2 entry in objParam plus
            ' an outline in PoleObjs.
            For Each element As Element In colCrossPole

                Dim judgeClass As New Judgement
                Dim element_upHeight As Integer = 0, element_downHeight As Integer = 0 '柱顶、底标高
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, element, element_upHeight, element_downHeight)
                Dim intersertHeight As Integer = 0
                If IsCross(modelUpheight, modelLowheight, element_upHeight, element_downHeight, intersertHeight) Then
                    Dim element_GZZGraphy As CadLib.GraphicsBlock = Nothing
                    ' A pole whose area outline cannot be built, or whose outline has no positive
                    ' area, contributes nothing.
                    If Not MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, element, element_GZZGraphy) Then Continue For
                    If element_GZZGraphy Is Nothing OrElse element_GZZGraphy.CalcArea <= 0 Then Continue For
                    ' IsGZZ poles that are also GZZMYC are layered without checking overlap with
                    ' the wall section; only the plain IsGZZ case further down requires
                    ' IsOverGraphy1.
                    If judgeClass.IsGZZ(m_doc, element) Then
                        If judgeClass.IsGZZMYC(m_doc, element, element_GZZGraphy) Then
                            Try
                                Dim modelhe As Double = element_upHeight - element_downHeight
                                ' Each parameter is looked up on the element's type first. Height
                                ' and low offset fall back to a second parameter name on the type,
                                ' while glass thickness, mullion and underpanel fall back to the
                                ' instance. A lookup that still returns Nothing makes the AsDouble
                                ' call below throw, which sends the pole to the Catch.
                                Dim heightParam As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), ColModelHeight)
                                If heightParam Is Nothing Then heightParam = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), ColHeight)
                                Dim lowParam As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), "玻砖底高度偏移值")
                                If lowParam Is Nothing Then lowParam = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), Row_LowSet)
                                Dim llParam As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), "玻璃材质厚度")
                                If llParam Is Nothing Then llParam = RevitLib.RevitVersionClass.GetElemParameter(element, "玻璃材质厚度")
                                Dim MullionParam As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), Row_MullionWidth)
                                If MullionParam Is Nothing Then MullionParam = RevitLib.RevitVersionClass.GetElemParameter(element, Row_MullionWidth)
                                Dim underpanelParam As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), Row_UnderpanelWidth)
                                If underpanelParam Is Nothing Then underpanelParam = RevitLib.RevitVersionClass.GetElemParameter(element, Row_UnderpanelWidth)
                                ' Revit stores lengths in feet, so multiplying by 304.8 gives
                                ' millimetres, and assigning to Integer rounds to a whole number;
                                ' e.g. 0.5 ft becomes 152.4 and then 152.
                                Dim heightParamVal As Integer = heightParam.AsDouble * 304.8
                                Dim lowParamVal As Integer = lowParam.AsDouble * 304.8
                                Dim llParamVal As Integer = llParam.AsDouble * 304.8
                                Dim QKMullionParamVal As Integer = MullionParam.AsDouble * 304.8
                                Dim QKunderpanelParamVal As Integer = underpanelParam.AsDouble * 304.8
                                Dim gzzmycFlag As Integer = 0
                                ' Both outlines are built from the same height and offset.
                                ' GZZMYCgraphy is used for the mullion-thick layers and PoleGraphy
                                ' for the underpanel-thick layers that alternate with them.
                                Dim GZZMYCgraphy As GraphicsBlock = ConstructGZZMYCAreaObj(m_doc, element, heightParamVal, lowParamVal, llParamVal, gzzmycFlag)
                                Dim PoleGraphy As GraphicsBlock = ConstructPoleAreaObj(element, heightParamVal, lowParamVal)
                                Dim begainheight As Double = element_downHeight
                                ' Stacks alternating layers upward from the pole's bottom: a
                                ' mullion-thick GZZMYC layer, then an underpanel-thick pole layer,
                                ' repeated until the pole's top, with the last layer cut at the
                                ' top. E.g. a pole from 0 to 1000 with mullion 300 and underpanel
                                ' 200 gives 0–300, 300–500, 500–800 and 800–1000, the last being a
                                ' pole layer. If both widths are zero the loop never runs and no
                                ' layers are added.
                                Do While QKMullionParamVal > 0 OrElse QKunderpanelParamVal > 0
                                    Dim downlayer As LevelAreaGraphy
                                    If element_upHeight > begainheight Then
                                        ' When the next layer would reach or pass the top, it is
                                        ' clipped to element_upHeight and the loop ends. A zero
                                        ' mullion width adds a zero-thickness layer here and
                                        ' leaves begainheight for the underpanel step to advance.
                                        If element_upHeight > begainheight + QKMullionParamVal Then
                                            downlayer = New LevelAreaGraphy
                                            downlayer.areaGraphy = GZZMYCgraphy
                                            downlayer.downheight = begainheight
                                            downlayer.upheight = begainheight + QKMullionParamVal
                                            downlayer.elem = element
                                            colGZZMYCParam.Add(downlayer)
                                            begainheight = begainheight + QKMullionParamVal
                                        Else
                                            downlayer = New LevelAreaGraphy
                                            downlayer.areaGraphy = (GZZMYCgraphy)
                                            downlayer.downheight = begainheight
                                            downlayer.upheight = element_upHeight
                                            downlayer.elem = element
                                            colGZZMYCParam.Add(downlayer)
                                            Exit Do
                                        End If
                                    Else
                                        Exit Do
                                    End If
                                    '窗口下盘高
                                    If element_upHeight > begainheight Then
                                        If element_upHeight > begainheight + QKunderpanelParamVal Then
                                            downlayer = New LevelAreaGraphy
                                            downlayer.areaGraphy = PoleGraphy
                                            downlayer.downheight = begainheight
                                            downlayer.upheight = begainheight + QKunderpanelParamVal
                                            downlayer.elem = element
                                            colGZZMYCParam.Add(downlayer)
                                            begainheight = begainheight + QKunderpanelParamVal
                                        Else
                                            downlayer = New LevelAreaGraphy
                                            downlayer.areaGraphy = (PoleGraphy)
                                            downlayer.downheight = begainheight
                                            downlayer.upheight = element_upHeight
                                            downlayer.elem = element
                                            colGZZMYCParam.Add(downlayer)
                                            Exit Do
                                        End If
                                    Else
                                        Exit Do
                                    End If
                                Loop
                            Catch ex As Exception
                                ' Any exception while reading parameters or building layers lands
                                ' the pole here; layers already added before the failure stay in
                                ' colGZZMYCParam.
                                colGZZMYC.Add(element)     '柱无高度信息的加入一个集合供归属计算区域
                            End Try
                        ElseIf OverlayClass.IsOverGraphy1(element_GZZGraphy, yzLineBody) Then
                            Dim layerDownHeight As Integer = element_downHeight
                            Dim layerUpHeight As Integer = element_upHeight
                            Dim bottomLayer As New LevelAreaGraphy
                            bottomLayer.areaGraphy = element_GZZGraphy
                            bottomLayer.downheight = layerDownHeight
                            bottomLayer.upheight = layerUpHeight
                            bottomLayer.elem = element
                            colGZZMYCParam.Add(bottomLayer)
                        End If
                    Else
                        ' Poles that are not IsGZZ are considered only when their outline overlaps
                        ' the wall section.
                        If Not OverlayClass.IsOverGraphy1(element_GZZGraphy, yzLineBody) Then Continue For
                        If judgeClass.IsGZZMYC(m_doc, element, element_GZZGraphy) Then
                            Try
                                Dim modelhe As Double = element_upHeight - element_downHeight
                                Dim heightParam As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), ColModelHeight)
                                If heightParam Is Nothing Then heightParam = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), ColHeight)
                                Dim lowParam As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), "玻砖底高度偏移值")
                                If lowParam Is Nothing Then lowParam = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), Row_LowSet)
                                Dim llParam As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), "玻璃材质厚度")
                                If llParam Is Nothing Then llParam = RevitLib.RevitVersionClass.GetElemParameter(element, "玻璃材质厚度")
                                Dim MullionParam As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), Row_MullionWidth)
                                If MullionParam Is Nothing Then MullionParam = RevitLib.RevitVersionClass.GetElemParameter(element, Row_MullionWidth)
                                Dim underpanelParam As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(element.GetTypeId), Row_UnderpanelWidth)
                                If underpanelParam Is Nothing Then underpanelParam = RevitLib.RevitVersionClass.GetElemParameter(element, Row_UnderpanelWidth)
                                Dim heightParamVal As Integer = heightParam.AsDouble * 304.8
                                Dim lowParamVal As Integer = lowParam.AsDouble * 304.8
                                Dim llParamVal As Integer = llParam.AsDouble * 304.8
                                Dim QKMullionParamVal As Integer = MullionParam.AsDouble * 304.8
                                Dim QKunderpanelParamVal As Integer = underpanelParam.AsDouble * 304.8
                                Dim gzzmycFlag As Integer = 0
                                Dim GZZMYCgraphy As GraphicsBlock = ConstructGZZMYCAreaObj(m_doc, element, heightParamVal, lowParamVal, llParamVal, gzzmycFlag)
                                Dim PoleGraphy As GraphicsBlock = ConstructPoleAreaObj(element, heightParamVal, lowParamVal)
                                Dim begainheight As Double = element_downHeight
                                ' Same stacking as the loop above, written with Math.Min. Each
                                ' layer's top is clamped to the pole's top, and begainheight may
                                ' step past it, which the next test then catches to end the loop.
                                ' The example of 0–1000 with 300 and 200 yields the same four
                                ' layers.
                                Do While QKMullionParamVal > 0 OrElse QKunderpanelParamVal > 0
                                    If element_upHeight > begainheight Then
                                        Dim uplayer As New LevelAreaGraphy
                                        uplayer.areaGraphy = (GZZMYCgraphy)
                                        uplayer.downheight = begainheight
                                        uplayer.upheight = System.Math.Min(begainheight + QKMullionParamVal, element_upHeight)
                                        uplayer.elem = element
                                        colGZZMYCParam.Add(uplayer)
                                        begainheight = begainheight + QKMullionParamVal
                                    Else
                                        Exit Do
                                    End If
                                    '窗口下盘高
                                    If element_upHeight > begainheight Then
                                        Dim uplayer As New LevelAreaGraphy
                                        uplayer.areaGraphy = (PoleGraphy)
                                        uplayer.downheight = begainheight
                                        uplayer.upheight = System.Math.Min(begainheight + QKunderpanelParamVal, element_upHeight)
                                        uplayer.elem = element
                                        colGZZMYCParam.Add(uplayer)
                                        begainheight = begainheight + QKunderpanelParamVal
                                    Else
                                        Exit Do
                                    End If
                                Loop
                            Catch ex As Exception
                                colGZZMYC.Add(element)    '柱无高度信息的加入一个集合供归属计算区域
                            End Try
                        Else
                            ' Plain poles have their outline appended to PoleObjs by growing the
                            ' array one slot, and an entry of priority 2 is queued so that its
                            ' volume later goes to poleVol.
                            If PoleObjs Is Nothing Then
                                ReDim PoleObjs(0)
                            Else
                                ReDim Preserve PoleObjs(PoleObjs.Length)
                            End If
                            PoleObjs(PoleObjs.Length - 1) = element_GZZGraphy
                            Dim polyobjparam As New OverObjClass
                            polyobjparam.obj = element_GZZGraphy
                            polyobjparam.id = element.Id.IntegerValue
                            polyobjparam.upHeight = element_upHeight
                            polyobjparam.downHeight = element_downHeight
                            polyobjparam.priority = 2
                            objParam.Add(polyobjparam)
                        End If
                    End If
                End If
            Next
        End If
        ' For YZZ elements the solid's bounding box gives the vertical range and its lowest bottom
        ' face gives the plan outline, which is queued whole with priority 1, without clipping to
        ' the wall section.
        If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count > 0 Then
            For Each element As Element In colCrossYZZ

                Dim solid1 As Solid = GetYZZSolid(element)
                If solid1 Is Nothing Then Continue For
                Dim solid1BoundingBox As BoundingBoxXYZ = solid1.GetBoundingBox()
                ' Min and Max are in the box's own coordinates, so the transform origin's Z is
                ' added before converting feet to whole millimetres; e.g. Max.Z 3 with origin Z 1
                ' gives 4 ft, then 1219.2, stored as 1219.
                Dim element_upHeight As Integer = (solid1BoundingBox.Max.Z + solid1BoundingBox.Transform.Origin.Z) * 304.8
                Dim element_downHeight As Integer = (solid1BoundingBox.Min.Z + solid1BoundingBox.Transform.Origin.Z) * 304.8
                Dim elemArea As Integer = 0

                ' Elements whose vertical range does not meet the wall's, as judged by IsCross,
                ' are skipped.
                If IsCross(modelUpheight, modelLowheight, element_upHeight, element_downHeight, elemArea) = False Then Continue For

                Dim curSolidObj As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(solid1)
                If curSolidObj Is Nothing Then Continue For
                Dim curPriority As Integer = 1

                Dim polyobjparam As New OverObjClass
                polyobjparam.obj = curSolidObj
                polyobjparam.upHeight = element_upHeight
                polyobjparam.downHeight = element_downHeight
                polyobjparam.id = element.Id.IntegerValue
                polyobjparam.priority = curPriority
                objParam.Add(polyobjparam)
            Next
        End If
        ' YZL elements differ from the other priority-1 kinds because their bottom face is clipped
        ' against the wall section.
        If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
            For Each element As Element In colCrossYZL

                Dim solid1 As Solid = GetYZLSolid(element)
                If solid1 Is Nothing Then Continue For
                Dim solid1BoundingBox As BoundingBoxXYZ = solid1.GetBoundingBox()
                Dim element_upHeight As Integer = (solid1BoundingBox.Max.Z + solid1BoundingBox.Transform.Origin.Z) * 304.8
                Dim element_downHeight As Integer = (solid1BoundingBox.Min.Z + solid1BoundingBox.Transform.Origin.Z) * 304.8
                Dim elemArea As Integer = 0

                If IsCross(modelUpheight, modelLowheight, element_upHeight, element_downHeight, elemArea) = False Then Continue For

                Dim curSolidObj As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(solid1)
                If curSolidObj Is Nothing Then Continue For
                Dim curPriority As Integer = 1
                '多边形集合
                Dim PolyObjs() As GraphicsBlock = Nothing

                ' Only the pieces GetOverGraphy returns are queued, each carrying the element's id
                ' and full height range. When it leaves PolyObjs as Nothing, the element adds
                ' nothing.
                OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, yzLineBody, curSolidObj, PolyObjs)
                If PolyObjs IsNot Nothing Then
                    For Each curPolyObj As CadLib.GraphicsBlock In PolyObjs
                        Dim polyobjparam As New OverObjClass
                        polyobjparam.obj = curPolyObj
                        polyobjparam.upHeight = element_upHeight
                        polyobjparam.downHeight = element_downHeight
                        polyobjparam.id = element.Id.IntegerValue
                        polyobjparam.priority = curPriority
                        objParam.Add(polyobjparam)
                    Next
                End If
            Next
        End If
        ' YZB elements are handled like YZZ, with the whole bottom face queued at priority 1.
        If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count > 0 Then
            For Each element As Element In colCrossYZB

                Dim solid1 As Solid = GetYZBSolid(element)
                If solid1 Is Nothing Then Continue For
                Dim solid1BoundingBox As BoundingBoxXYZ = solid1.GetBoundingBox()
                Dim element_upHeight As Integer = (solid1BoundingBox.Max.Z + solid1BoundingBox.Transform.Origin.Z) * 304.8
                Dim element_downHeight As Integer = (solid1BoundingBox.Min.Z + solid1BoundingBox.Transform.Origin.Z) * 304.8
                Dim elemArea As Integer = 0

                If IsCross(modelUpheight, modelLowheight, element_upHeight, element_downHeight, elemArea) = False Then Continue For

                Dim curSolidObj As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(solid1)
                If curSolidObj Is Nothing Then Continue For
                Dim curPriority As Integer = 1

                Dim polyobjparam As New OverObjClass
                polyobjparam.obj = curSolidObj
                polyobjparam.upHeight = element_upHeight
                polyobjparam.downHeight = element_downHeight
                polyobjparam.id = element.Id.IntegerValue
                polyobjparam.priority = curPriority
                objParam.Add(polyobjparam)

            Next
        End If
        ' Each YZQ element is queued twice under the same element id: once from GetYZQSolid here
        ' and once from GetYZQBWSolid in the next loop.
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
            For Each element As Element In colCrossYZQ

                Dim solid1 As Solid = GetYZQSolid(element)
                If solid1 Is Nothing Then Continue For
                Dim solid1BoundingBox As BoundingBoxXYZ = solid1.GetBoundingBox()
                Dim element_upHeight As Integer = (solid1BoundingBox.Max.Z + solid1BoundingBox.Transform.Origin.Z) * 304.8
                Dim element_downHeight As Integer = (solid1BoundingBox.Min.Z + solid1BoundingBox.Transform.Origin.Z) * 304.8
                Dim elemArea As Integer = 0

                If IsCross(modelUpheight, modelLowheight, element_upHeight, element_downHeight, elemArea) = False Then Continue For

                Dim curSolidObj As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(solid1)
                If curSolidObj Is Nothing Then Continue For
                Dim curPriority As Integer = 1

                Dim polyobjparam As New OverObjClass
                polyobjparam.obj = curSolidObj
                polyobjparam.upHeight = element_upHeight
                polyobjparam.downHeight = element_downHeight
                polyobjparam.id = element.Id.IntegerValue
                polyobjparam.priority = curPriority
                objParam.Add(polyobjparam)
            Next
        End If
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
            '114914 洞口与墙面留洞相交 不用算，计算时减去
            For Each element As Element In colCrossYZQ

                Dim solid1 As Solid = GetYZQBWSolid(element)
                If solid1 Is Nothing Then Continue For
                Dim solid1BoundingBox As BoundingBoxXYZ = solid1.GetBoundingBox()
                Dim element_upHeight As Integer = (solid1BoundingBox.Max.Z + solid1BoundingBox.Transform.Origin.Z) * 304.8
                Dim element_downHeight As Integer = (solid1BoundingBox.Min.Z + solid1BoundingBox.Transform.Origin.Z) * 304.8
                Dim elemArea As Integer = 0

                If IsCross(modelUpheight, modelLowheight, element_upHeight, element_downHeight, elemArea) = False Then Continue For

                Dim curSolidObj As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(solid1)
                If curSolidObj Is Nothing Then Continue For
                Dim curPriority As Integer = 1

                Dim polyobjparam As New OverObjClass
                polyobjparam.obj = curSolidObj
                polyobjparam.upHeight = element_upHeight
                polyobjparam.downHeight = element_downHeight
                polyobjparam.id = element.Id.IntegerValue
                polyobjparam.priority = curPriority
                objParam.Add(polyobjparam)
            Next
        End If


        ' OrderAreaGraphysByElevation1 splits objParam into a collection of groups, and each group
        ' is filtered and counted on its own below.
        Dim totalSameHeight As Collection = OrderAreaGraphysByElevation1(objParam)
        ' The wall itself is wrapped with its section and full height range and passed with every
        ' group to GetOverObjWithoutRepeat; its priority is left at its default.
        Dim wallElemParam As New OverObjClass
        wallElemParam.obj = yzLineBody
        wallElemParam.upHeight = modelUpheight
        wallElemParam.downHeight = modelLowheight
        wallElemParam.id = curEle.Id.IntegerValue

        If totalSameHeight IsNot Nothing AndAlso totalSameHeight.Count > 0 Then
            For Each modelcollection As Collection In totalSameHeight

                Dim resultColection As Collection = Nothing
                ' Only the OverObjClass entries returned in resultColection are counted; the group
                ' is not read again.
                GetOverObjWithoutRepeat(wallElemParam, modelcollection, resultColection)

                If resultColection IsNot Nothing AndAlso resultColection.Count > 0 Then
                    For Each modelVal As OverObjClass In resultColection
                        ' Entries with a DBNull or zero id are skipped, since the id is needed to
                        ' look up the element and its component type.
                        If IsDBNull(modelVal.id) Then Continue For
                        If modelVal.id = 0 Then Continue For

                        Dim area As Integer = 0
                        ' The vertical overlap is tested again for each surviving entry. The value
                        ' IsCross puts into area is the height that multiplies the entry's plan
                        ' area; e.g. CalcArea 60000 with area 500 adds 30,000,000 to the chosen
                        ' total.
                        If IsCross(modelUpheight, modelLowheight, modelVal.upHeight, modelVal.downHeight, area) = False Then Continue For

                        Dim modelEle As Element = m_doc.GetElement(New ElementId(modelVal.id))
                        ' The component class name read under the key "类型" decides which
                        ' priority-1 total receives the volume.
                        Dim modelEleType As String = MemoryProperDataClass.GetComponentClassName(modelEle, m_doc, "类型")

                        ' Priority 2 always goes to poleVol, while priority 1 is routed by the
                        ' exact type string. A type matching none of the listed strings adds no
                        ' volume but is still recorded below.
                        If modelVal.priority = 2 Then

                            poleVol += modelVal.obj.CalcArea * area
                        ElseIf modelVal.priority = 1 Then
                            If modelEleType = "墙垫" Then
                                yzlVol += modelVal.obj.CalcArea * area
                            ElseIf modelEleType = "留洞" OrElse modelEleType = "套线" Then
                                yzqVol += modelVal.obj.CalcArea * area
                            ElseIf modelEleType = "背板" Then
                                yzbVol += modelVal.obj.CalcArea * area
                            ElseIf modelEleType = "阴角线" Then
                                yzneqVol += modelVal.obj.CalcArea * area
                            ElseIf modelEleType = "柱面线" Then
                                yzzVol += modelVal.obj.CalcArea * area
                            End If
                        End If
                        ' Ids are used as Collection keys, and the Contains check keeps each id
                        ' only once in colSubVolPole and col3DCheckId, even when several pieces or
                        ' groups share it.
                        If colSubVolPole.Contains(modelVal.id) = False Then
                            colSubVolPole.Add(modelVal.id, modelVal.id)
                        End If
                        If col3DCheckId.Contains(modelVal.id) = False Then
                            col3DCheckId.Add(modelVal.id, modelVal.id)
                        End If
                        ' Every counted piece's outline is appended to PoleObjs whatever its
                        ' priority, growing the array one slot at a time.
                        If PoleObjs Is Nothing Then
                            ReDim PoleObjs(0)
                        Else
                            ReDim Preserve PoleObjs(PoleObjs.Length)
                        End If
                        PoleObjs(PoleObjs.Length - 1) = modelVal.obj
                    Next
                End If
            Next
        End If
    End Sub
#End Region


End Class
