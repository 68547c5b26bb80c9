' Computes the quantity results of one wall element along two parallel tracks, lbmy and lbjs,
' where lbjs is fed from the QD counterparts of each input. It first rebuilds the location,
' derives two solids from the pair of values GetWallPly returns, sets upper heights and side
' faces, and gathers the intersecting girders, floors and walls. It then walks the ordered count
' items and fills both tracks per item. Each item gets either one shared calculation when every
' input of the two tracks matches, or two separate calculations. curValue and curValueQD carry
' state from earlier items to later ones, so item order matters. Nothing is produced when either
' solid is Nothing or the location length is zero.
Imports System.Math
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports Autodesk.Revit.DB
Imports RevitGeometryLib
Imports RevitLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 迭代法计算前清
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcQQ()

        ' CurGraphy is replaced before anything else reads it. CalcLen, the PolyLineBlock/ArcBlock
        ' checks and every CalcQWall* call below therefore work on what GetExtendWallLocation1
        ' returns for this element against colQwall, not on the incoming graphic.
        Me.CurGraphy = Me.GetExtendWallLocation1(Me.CurGraphy, Me.curEle, Me.colQwall)

        '先获取中线信息
        Dim topHole As Double = 0
        ' topHole and bottomhole start at 0 and take their meaning from GetWallPly. topHole builds
        ' solid and is reported as the lbmy 墙长 value. bottomhole builds solid1 and is reported for
        ' lbjs. Their equality is a condition of most shared-result shortcuts.
        Dim bottomhole As Double = 0
        GetWallPly(curEle, topHole, bottomhole)

        ' The two solids come from the same element and location and differ only in the GetWallPly
        ' value passed. Every case below that takes a solid gives solid to the lbmy track and
        ' solid1 to the lbjs track.
        Dim solid As Autodesk.Revit.DB.Solid = GetWallSolid(curEle, Me.CurGraphy, topHole, isRectWall)
        Dim solid1 As Autodesk.Revit.DB.Solid = GetWallSolid(curEle, Me.CurGraphy, bottomhole, isRectWall)

        ' Both solids must exist. If either is Nothing the method ends without adding any result
        ' and without reaching the collectors at the end.
        If Not solid Is Nothing Then
            If Not solid1 Is Nothing Then

                ' For a non-rectangular wall only solid is rebuilt from the outline.
                ' GetOutLineWall supplies ss and ex, GetWallSideObj supplies the side objects, and
                ' GetOutLinTWallSolid returns the replacement. solid1 keeps its first shape, so
                ' the two tracks can differ for such walls even when topHole equals bottomhole.
                If Not Me.isRectWall Then
                    Dim ss As Double = 0
                    Dim ex As Double = 0
                    GetOutLineWall(m_doc, curEle, ss, ex)
                    Dim side As Collection = GetWallSideObj(curEle, True)
                    solid = GetOutLinTWallSolid(curEle, solid, side, ss, ex)
                End If

                ' Both upper heights are first taken from floors, girders and project levels. For
                ' non-rectangular walls both are overwritten just below with the top-face value,
                ' so these two calls only matter for rectangular walls.
                Me.zcUpHeight = GetQWallZcUpHeight(curEle, Me.colFloor, Me.colGirder, PubModule.listProjectLevel)
                Me.zcUpHeightQD = GetQWallZcUpHeightQD(curEle, Me.colFloor, Me.colGirder, PubModule.listProjectLevel)
                ' lists receives the midline curves from GetMidLine1 and is later summed for 中线长度
                ' on non-Wall elements. For a Wall it is never assigned and stays empty.
                Dim lists As New List(Of Curve) '中线集合
                Dim curveMid As New List(Of Curve)
                ' listFaces is what CalcQWallJsj1, CalcQWallJsj2, CalcQWallGSW1 and CalcQWallGSW2
                ' receive later. Exactly one of the three branches below fills it, chosen by
                ' element type and by whether inner midlines exist.
                Dim listFaces As List(Of Face) = Nothing
                Dim listOtherFace As List(Of Face) = Nothing
                ' w is set from IsEqualPly further down. It is a precondition of every shortcut
                ' that computes once and stores one result in both tracks.
                Dim w As Boolean

                If Not Me.isRectWall Then
                    Dim topFace As Face = RevitGeometryLib.CalcGeometry3D.GetTopFace(curEle, True)
                    ' tws tracks the highest and ttb the lowest endpoint Z on the top face.
                    ' Starting from the Integer range means the first endpoint examined replaces
                    ' both values.
                    Dim tws As Double = Integer.MinValue
                    Dim ttb As Double = Integer.MaxValue

                    ' Every edge of every loop is visited and both endpoints of each edge are
                    ' checked. The extremes therefore cover the whole top face, including sloped
                    ' or stepped tops.
                    For Each ls As EdgeArray In topFace.EdgeLoops
                        For Each e As Edge In ls
                            Dim c As Curve = e.AsCurve
                            If c.GetEndPoint(0).Z > tws Then
                                tws = c.GetEndPoint(0).Z
                            End If
                            If c.GetEndPoint(0).Z < ttb Then
                                ttb = c.GetEndPoint(0).Z
                            End If

                            If c.GetEndPoint(1).Z > tws Then
                                tws = c.GetEndPoint(1).Z
                            End If
                            If c.GetEndPoint(1).Z < ttb Then
                                ttb = c.GetEndPoint(1).Z
                            End If

                        Next
                    Next
                    ' The upper height is the midpoint of the top face's Z range, converted from
                    ' Revit's internal feet to millimetres by 304.8. Example: endpoints spanning Z
                    ' 9.8 to 10.2 give (10.2 + 9.8) / 2 = 10, so zcUpHeight becomes 3048. The QD
                    ' track receives the identical value.
                    Me.zcUpHeight = ((tws + ttb) / 2) * 304.8
                    Me.zcUpHeightQD = Me.zcUpHeight
                End If

                ' Wall elements take their side faces directly from CalcGeometry3D. Other elements
                ' go through midlines: solid is used when GetMidLine1 reports inner midlines in
                ' curveMid, and solid1 is used otherwise.
                If TypeOf curEle Is Wall Then
                    listFaces = RevitGeometryLib.CalcGeometry3D.GetWallSideFaces1(curEle)
                Else
                    lists = Me.GetMidLine1(curEle, curveMid) '获得中线

                    If curveMid.Count > 0 Then '有内部中线
                        Me.GetTWallMBFaces1(curEle, solid, curveMid, listFaces, listOtherFace)
                    Else
                        Me.GetTWallMBFaces2(curEle, solid1, listFaces, listOtherFace)
                    End If
                End If

                '获取到墙实体和墙中线信息
                Me.zcHeight = Me.zcUpHeight - Me.zcDownHeight
                ' zcDownHeight is not assigned in this method and is subtracted from both upper
                ' heights. zcHeight and zcHeightQD therefore differ only when the two upper
                ' heights do, which the 超高模板层高000 shortcut tests.
                Me.zcHeightQD = Me.zcUpHeightQD - Me.zcDownHeight

                w = Me.IsEqualPly(Me.colQwall)
                Dim colWallValueLB As Collection = Nothing

                ' len is the location length stored as Integer, so a fractional length is rounded.
                ' A zero length skips all quantity work, including the collectors at the end.
                Dim len As Integer = Me.CurGraphy.CalcLen()
                If len <> 0 Then
                    Dim colHole As Collection = Nothing
                    ' lenOfHole is not changed in this method. The test below therefore passes for
                    ' any positive len and fails only for a negative one.
                    Dim lenOfHole As Integer = 0
                    Dim colHoleLB As Collection = Nothing
                    Me.AddTwoCollection(colWallValueLB, colHole, colHoleLB)
                    Dim len1 As Double = 0

                    If len >= lenOfHole Then
                        Dim formula As String = ""
                        Dim formulaSWMJ As String = ""
                        Dim formulaHole As String = ""
                        ' The door, window and opening arrays start as Nothing. Each formula block
                        ' below builds text only when its array is set, and otherwise leaves the
                        ' formula as an empty string.
                        Dim listDoorArea() As Double = Nothing
                        Dim listDoorQTC() As Double = Nothing
                        Dim listWinArea() As Double = Nothing
                        Dim listWinQTC() As Double = Nothing
                        Dim listHoleArea() As Double = Nothing
                        Dim listHolehigh() As Double = Nothing
                        Dim CGzzmj As Double = 0
                        Dim formulaSWMJDuZ1 As String = ""
                        Dim formulaHoleMMJ As String = ""
                        Dim formulaHoleMMJ1 As String = ""

                        Dim listCGDoorWidth() As Double = Nothing
                        Dim listCGDoorHigHt() As Double = Nothing
                        Dim listCGDoorTuHeight() As Double = Nothing
                        Dim listCGWinWidth() As Double = Nothing
                        Dim listCGWinHigHt() As Double = Nothing
                        Dim listCGWinTuHeight() As Double = Nothing
                        Dim listCGHoleWidth() As Double = Nothing
                        Dim listCGHoleHigHt() As Double = Nothing
                        Dim listCGHoleTuHeight() As Double = Nothing
                        Dim dblConditonValueDoor1 As Double = 0
                        Dim dblConditonValueDoor2 As Double = 0
                        Dim classname As String = "ConditionClass"
                        ' GetConditionValue fills two thresholds. dblConditonValueDoor1 is used by
                        ' the area tests here and by the lbmy track, and dblConditonValueDoor2 by
                        ' the lbjs track. Whether the two are equal decides several shortcuts.
                        Me.GetConditionValue(classname, dblConditonValueDoor1, dblConditonValueDoor2)

                        If listDoorArea IsNot Nothing Then
                            formula = Me.ReturnDoorWindowFormula(listDoorArea, listDoorQTC)
                            ' Dropping the last character of the built formula requires a
                            ' non-empty string: Substring with a length of -1 throws.
                            ' ReturnDoorWindowFormula must therefore return at least one character
                            ' whenever the arrays are set.
                            formula = formula.Substring(0, formula.Length - 1)
                        Else
                            formula = ""
                        End If

                        If listWinArea IsNot Nothing Then
                            formulaSWMJ = Me.ReturnDoorWindowFormula(listWinArea, listWinQTC)
                            formulaSWMJ = formulaSWMJ.Substring(0, formulaSWMJ.Length - 1)
                        Else
                            formulaSWMJ = ""
                        End If

                        Dim zzmj As Double
                        If listHoleArea IsNot Nothing Then
                            ' listHolehigh is indexed with the same index as listHoleArea, so it
                            ' must be at least as long whenever listHoleArea is set.
                            For index As Integer = 0 To listHoleArea.Length - 1
                                ' The product of the two values is compared with the condition
                                ' scaled by 1,000,000. Example: a condition of 0.3 gives 300000,
                                ' so a 600 by 600 entry (360000) is added to zzmj and a 500 by 500
                                ' entry (250000) is not.
                                If listHoleArea(index) * listHolehigh(index) > (dblConditonValueDoor1 * 1000 * 1000) Then
                                    zzmj = zzmj + (listHoleArea(index) * listHolehigh(index))
                                End If
                            Next
                            ' ReturnHoleFormula gets the same scaled cutoff, so the formula and
                            ' zzmj select the same entries. The trailing character is cut only
                            ' after checks for Nothing and for empty text.
                            formulaHole = Me.ReturnHoleFormula(listHoleArea, listHolehigh, dblConditonValueDoor1 * 1000 * 1000)
                            If Not formulaHole Is Nothing Then
                                If formulaHole.Length > 0 Then
                                    formulaHole = formulaHole.Substring(0, formulaHole.Length - 1)
                                End If
                            End If
                        Else
                            formulaHole = ""
                        End If

                        ' This block runs when either array is set. The three arrays go to
                        ' ReturnDoorWindowFormula together and one trailing character is removed,
                        ' with the same non-empty requirement as above.
                        If listCGDoorWidth IsNot Nothing OrElse listCGHoleWidth IsNot Nothing Then
                            formulaSWMJDuZ1 = Me.ReturnDoorWindowFormula(listCGDoorWidth, listCGDoorHigHt, listCGHoleWidth)
                            formulaSWMJDuZ1 = formulaSWMJDuZ1.Substring(0, formulaSWMJDuZ1.Length - 1)
                        Else
                            formulaSWMJDuZ1 = ""
                        End If

                        If listCGDoorTuHeight IsNot Nothing OrElse listCGHoleHigHt IsNot Nothing Then
                            formulaHoleMMJ = Me.ReturnDoorWindowFormula(listCGDoorTuHeight, listCGWinWidth, listCGHoleHigHt)
                            formulaHoleMMJ = formulaHoleMMJ.Substring(0, formulaHoleMMJ.Length - 1)
                        Else
                            formulaHoleMMJ = ""
                        End If

                        If listCGWinHigHt IsNot Nothing OrElse listCGHoleTuHeight IsNot Nothing Then
                            If listCGWinHigHt IsNot Nothing Then
                                ' Window entries count as the product of listCGWinHigHt and
                                ' listCGWinTuHeight at the same index, so listCGWinTuHeight must
                                ' be at least as long. Opening entries in the next loop are
                                ' compared and added as single values. Both loops use one cutoff.
                                For index As Integer = 0 To listCGWinHigHt.Length - 1
                                    If listCGWinHigHt(index) * listCGWinTuHeight(index) > (dblConditonValueDoor1 * 1000 * 1000) Then
                                        CGzzmj = CGzzmj + (listCGWinHigHt(index) * listCGWinTuHeight(index))
                                    End If
                                Next
                            End If
                            If listCGHoleTuHeight IsNot Nothing Then
                                For index As Integer = 0 To listCGHoleTuHeight.Length - 1
                                    If listCGHoleTuHeight(index) > (dblConditonValueDoor1 * 1000 * 1000) Then
                                        CGzzmj = CGzzmj + listCGHoleTuHeight(index)
                                    End If
                                Next
                            End If
                            ' ReturnHoleFormula receives the window pair, the opening list and the
                            ' scaled cutoff together, mirroring the two CGzzmj loops. Its trailing
                            ' character is removed under the same Nothing and empty checks.
                            formulaHoleMMJ1 = Me.ReturnHoleFormula(listCGWinHigHt, listCGWinTuHeight, listCGHoleTuHeight, dblConditonValueDoor1 * 1000 * 1000)
                            If Not formulaHoleMMJ1 Is Nothing Then
                                If formulaHoleMMJ1.Length > 0 Then
                                    formulaHoleMMJ1 = formulaHoleMMJ1.Substring(0, formulaHoleMMJ1.Length - 1)
                                End If
                            End If
                        Else
                            formulaHoleMMJ1 = ""
                        End If

                        '计算构件属性超高部分
                        Dim htKQPL As Double = 0
                        Dim htKQTC As Double = 0
                        Dim newKQPL As Double = 0
                        ' CalcGswDDDoorWindowArea, CalcGSWPoleLen and DoorWindowStayWall1 run only
                        ' when PubModule.IsUserDefineRule is False. len1 is still 0 here, so
                        ' CInt(len1) passes 0.
                        If PubModule.IsUserDefineRule = False Then
                            CalcGswDDDoorWindowArea(Me.colMCD, Me.CurGraphy, CInt(len1), htKQPL, htKQTC, newKQPL)
                        End If

                        '计算超高部分杆件、管线根数(只要有一根杆件穿过墙体,墙体计算超高)
                        Dim CGGSW As Integer = 0
                        Dim poleList() As CadLib.PointDouble = Nothing
                        Dim holeCount As Integer = 0

                        If PubModule.IsUserDefineRule = False Then
                            CalcGSWPoleLen(Me.colKQPole, Me.CurGraphy)
                        End If

                        CGGSW = CGGSW + holeCount

                        '获得墙上的洞口(管线)是否在墙内
                        Dim lenOfVertical() As Integer = Nothing
                        Dim isCanLenOfVertical As Boolean = False

                        If PubModule.IsUserDefineRule = False Then
                            DoorWindowStayWall1(Me.colMCD, poleList, lenOfVertical, isCanLenOfVertical)
                        End If

                        Me.WallUpHaveLB1(Me.colGirder, Me.colFloor, Me.CurGraphy, Nothing)

                        '判断是否规则墙;
                        Dim height As Double = 0
                        ' IsRegularWall receives the local height declared just above. Me.height,
                        ' which is reported under 墙高 and in the characteristics, is a different
                        ' variable and is not touched by this call.
                        IsRegularWall(m_doc, m_app, curEle, height)

                        '获取和墙相关的梁板柱,以及集合属性值---------------------------------------------------
                        Dim Grid As Collection = New Collection
                        Dim colLB As Collection = New Collection
                        Dim colGDBQ As Collection = New Collection
                        Dim colDTDB As Collection = New Collection
                        Dim colGDBS As Collection = New Collection
                        Dim colADB As Collection = New Collection
                        Me.GetIntersectGirderBoard(Me.colGirder, Me.colFloor, Me.colCT, Grid, colLB, colGDBQ, colDTDB, colGDBS, colADB) '获得相关的梁板柱,以及集合属性值
                        '获取和墙相关的梁板柱,以及集合属性值---------------------------------------------------

                        Dim colQWBottom As Collection = New Collection
                        Dim colQWTop As Collection = New Collection
                        '判断是圆弧墙还是直线墙;
                        If Me.isRectWall Then
                            Me.GetIntersectWall1(Me.colQwall, colQWBottom, colQWTop)
                        Else
                            Me.GetIntersectWall2(Me.colQwall, colQWBottom, colQWTop)
                        End If
                        '获取项目相关的墙-影响竖向钢筋-顶部清单

                        Dim list As Collection = Me.GetClassnameCount(MemoryProperDataClass.CurType)
                        OrderCountItem(list)
                        ' Both values start at 0. The test curValue = curValueQD therefore already
                        ' holds before any item sets them, while the curValue > 0 tests in the
                        ' area items fail until an earlier item has produced a positive value.
                        Dim curValue As Double = 0
                        Dim curValueQD As Double = 0
                        Dim lbmy As Collection = New Collection()
                        Dim lbjs As Collection = New Collection()
                        Dim curType As String = MemoryProperDataClass.CurType
                        Dim ruleNaume As String = String.Empty
                        ' Only items present in both list and GetAppliedCountItem are computed.
                        ' Any other item is skipped entirely and gets no entry in lbmy or lbjs.
                        Dim tempApplyList As Collection = GetAppliedCountItem()
                        ' isCalcByWallLen stays True unless colTQDMSXType has 统一墙长 with a value
                        ' other than the text False. Example: key missing gives True, "False"
                        ' gives True, and "True" gives False. It only decides whether 中线长度a
                        ' appends the element name to its remarks.
                        Dim isCalcByWallLen As Boolean = True
                        If Me.floorParam.colTQDMSXType.Contains("统一墙长") Then
                            If Me.floorParam.colTQDMSXType("统一墙长") = "False" Then
                                isCalcByWallLen = True
                            Else
                                isCalcByWallLen = False
                            End If

                        End If

                        ' Each of the three method settings is read twice: GetMethodValue for lbmy
                        ' and GetMethodQDValue for lbjs. All six go to CalcQWallCGVol, and the
                        ' 超高模板层高000 shortcut requires each pair to have the same mode.
                        Dim methodJcmyWallLen As CalcMethod = Me.GetMethodValue("基础模板 外侧墙长")
                        Dim methodJcmyWallWidth As CalcMethod = Me.GetMethodValue("基础模板 墙厚")
                        Dim methodJcmyWallDoor As CalcMethod = Me.GetMethodValue("基础模板 平均扣墙长")

                        Dim methodJcmyWallLenQD As CalcMethod = Me.GetMethodQDValue("基础模板 外侧墙长")
                        Dim methodJcmyWallWidthQD As CalcMethod = Me.GetMethodQDValue("基础模板 墙厚")
                        Dim methodJcmyWallDoorQD As CalcMethod = Me.GetMethodQDValue("基础模板 平均扣墙长")

                        '台阶
                        Dim isAddheigh As Boolean = False
                        Dim addHeigh As Double = 0
                        ' When the thickness method is in 台阶底标高 mode, QTCGCondition becomes an
                        ' extra height passed to CalcQWallCGVol. The QD method is checked on its
                        ' own in the next block, so one track can add the height while the other
                        ' does not.
                        If methodJcmyWallWidth.mode = "台阶底标高" Then
                            isAddheigh = True
                            addHeigh = PubModule.QTCGCondition
                        End If

                        Dim isAddQDHeigh As Boolean = False
                        Dim addQDHeigh As Double = 0
                        If methodJcmyWallWidthQD.mode = "台阶底标高" Then
                            isAddQDHeigh = True
                            addQDHeigh = PubModule.QTCGCondition
                        End If

                        '台阶

                        If PubModule.QTCGZJCCondition = 0 Then
                            ' This is reached only when QTCGZJCCondition is 0. Both wall-length
                            ' methods are then forced to 按墙总长 before use, which also makes their
                            ' modes equal for the 超高模板层高000 shortcut test.
                            methodJcmyWallLen.mode = "按墙总长"
                            methodJcmyWallLenQD.mode = "按墙总长"
                        End If

                        '特征值-共用项
                        Dim lblx As String = ""
                        ' lblx is built by appending in a fixed order: element characteristics,
                        ' type name, ply and height divided by 1000, the location-line type (only
                        ' for PolyLineBlock or ArcBlock), then zcHeight divided by 1000. Every
                        ' result created in the loop takes this finished string as its
                        ' characteristic.
                        AddCharacteristic(curEle, lblx)
                        ' The type name is read from the element's type through the project
                        ' document. The value is appended as text, whatever GetPropertyValue
                        ' returns for 类型名称.
                        Dim lbmc As String = PubModule.m_doc.GetElement(curEle.GetTypeId).GetPropertyValue("类型名称", PubModule.m_doc)
                        AddCharacteristic("类型名称", lbmc, lblx)
                        AddCharacteristic("墙厚(m)", CTDbl(Me.ply / 1000), lblx)
                        AddCharacteristic("墙高(m)", CTDbl(Me.height / 1000), lblx)
                        If TypeOf Me.CurGraphy Is PolyLineBlock Then
                            AddCharacteristic("位置线类型", "多段线", lblx)
                        ElseIf TypeOf Me.CurGraphy Is ArcBlock Then
                            AddCharacteristic("位置线类型", "圆弧", lblx)
                        End If
                        AddCharacteristic("墙体积(m3)", CTDbl(Me.zcHeight / 1000), lblx)

                        ' AddAnnotation is called once the characteristic string is complete, so
                        ' it receives the full lblx rather than a partial one.
                        AddAnnotation(curEle, lblx)

                        '特征值-共用项

                        Dim curRuleResult As CalcResult = Nothing
                        Dim curRuleResultQD As CalcResult = Nothing
                        For Each p As String In list

                            If tempApplyList.Contains(p) Then
                                Dim dvm As Collection = New Collection
                                ' Both results start with the same characteristic and a remark
                                ' from GetRemark for this item and class. The cases then append to
                                ' the remarks or replace formula and result.
                                curRuleResult = New CalcResult With {.characteristic = lblx, .remark = GetRemark(Me.curEle, Me.curValue.cptClass, p)}
                                curRuleResultQD = New CalcResult With {.characteristic = lblx, .remark = GetRemark(Me.curEle, Me.curValue.cptClass, p)}

                                ' Every case that stores results adds them under the key p to lbmy
                                ' and lbjs. VB Collection keys must be unique, so an item name
                                ' appearing twice in list would make Add throw. Where the tracks
                                ' agree, one curRuleResult object is stored in both collections.
                                Select Case p

                                    Case "墙长"
                                        ' 墙长 reports the two GetWallPly values divided by 1000:
                                        ' topHole for lbmy and bottomhole for lbjs. Each result
                                        ' gets its own deductions check, and both checks share one
                                        ' dvm.
                                        curRuleResult.formula = "墙长:" & CTDbl(topHole / 1000)
                                        curRuleResult.result = (topHole / 1000)
                                        curRuleResultQD.formula = "墙长:" & CTDbl(bottomhole / 1000)
                                        curRuleResultQD.result = (bottomhole / 1000)

                                        Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                        Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResultQD)
                                        lbmy.Add(curRuleResult, p)
                                        lbjs.Add(curRuleResultQD, p)
                                    Case "墙高"
                                        ' 墙高 has a single value, Me.height / 1000. One result
                                        ' object is checked once and stored in both collections.
                                        curRuleResult.formula = "墙高:" & Me.CTDbl(Me.height / 1000)
                                        curRuleResult.result = (Me.height / 1000)
                                        Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                        lbmy.Add(curRuleResult, p)
                                        lbjs.Add(curRuleResult, p)

                                    Case "中线长度" '添加中线

                                        ' A Wall reports the location length len. Other elements
                                        ' report the sum of the curve lengths GetMidLine1
                                        ' returned, which is 0 when no curves were returned. Both
                                        ' are divided by 1000.
                                        If TypeOf Me.curEle Is Autodesk.Revit.DB.Wall Then
                                            curRuleResult.formula = "中线长度:" & Me.CTDbl(len / 1000)
                                            curRuleResult.result = (len / 1000)
                                        Else
                                            Dim len0 As Double
                                            len0 = lists.Sum(Function(x) x.Length)
                                            curRuleResult.formula = "中线长度:" & Me.CTDbl(len0 / 1000)
                                            curRuleResult.result = (len0 / 1000)
                                        End If
                                        Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                        lbmy.Add(curRuleResult, p)
                                        lbjs.Add(curRuleResult, p)

                                    Case "中线长度a"

                                        ' The remarks receive the element name followed by ";" and
                                        ' then the location type. Example: a polyline location
                                        ' gives a remark ending in the name, then ";", then 多段线.
                                        If isCalcByWallLen Then
                                            curRuleResult.remark = curRuleResult.remark & curEle.Name & ";"
                                            curRuleResultQD.remark = curRuleResultQD.remark & curEle.Name & ";"
                                        End If

                                        If TypeOf Me.CurGraphy Is PolyLineBlock Then
                                            curRuleResult.remark = curRuleResult.remark & "多段线"
                                            curRuleResultQD.remark = curRuleResultQD.remark & "多段线"
                                        ElseIf TypeOf Me.CurGraphy Is ArcBlock Then
                                            curRuleResult.remark = curRuleResult.remark & "圆弧"
                                            curRuleResultQD.remark = curRuleResultQD.remark & "圆弧"
                                        End If

                                        ' Without isQDDERule this item skips all rule work:
                                        ' curValue takes the result's default value, and that
                                        ' result is stored in both tracks.
                                        If PubModule.isQDDERule = True Then
                                            Dim ruleList1, ruleList2 As ArrayList
                                            ruleList1 = Nothing : ruleList2 = Nothing

                                            ' GetUserDefineRule supplies ruleList1 for lbmy and
                                            ' ruleList2 for lbjs. When it returns False, the
                                            ' two-track calls below still run with whatever the
                                            ' lists hold after the call.
                                            If GetUserDefineRule(curType, p, ruleList1, ruleList2) = True Then

                                                ' Shortcut: with equal ply, equal thresholds and
                                                ' equal GetWallPly values, the two CalcQWallVol
                                                ' calls would differ only in the solid and the final
                                                ' flag. It runs once, curValueQD copies curValue,
                                                ' and one result serves both collections. Continue
                                                ' For skips the two-call path.
                                                If w AndAlso (dblConditonValueDoor1 = dblConditonValueDoor2) AndAlso (topHole = bottomhole) Then

                                                    curValue = Me.CalcQWallVol(solid, len, topHole, ruleList1, colQWBottom, Grid, colLB, colGDBQ, colDTDB, colGDBS, colADB, dblConditonValueDoor1, False, curRuleResult, p)
                                                    curValueQD = curValue
                                                    lbmy.Add(curRuleResult, p)
                                                    lbjs.Add(curRuleResult, p)
                                                    Continue For
                                                End If

                                            End If

                                            '整体工程量---------函数-矩形墙(减洞口面积)

                                            curValue = Me.CalcQWallVol(solid, len, topHole, ruleList1, colQWBottom, Grid, colLB, colGDBQ, colDTDB, colGDBS, colADB, dblConditonValueDoor1, False, curRuleResult, p)
                                            ' The lbjs call swaps in solid1, bottomhole, ruleList2
                                            ' and the second threshold, with True as the flag. It
                                            ' sets curValueQD, which later items compare with
                                            ' curValue.
                                            curValueQD = Me.CalcQWallVol(solid1, len, bottomhole, ruleList2, colQWBottom, Grid, colLB, colGDBQ, colDTDB, colGDBS, colADB, dblConditonValueDoor2, True, curRuleResultQD, p)
                                            lbmy.Add(curRuleResult, p)
                                            lbjs.Add(curRuleResultQD, p)
                                            Continue For
                                            '整体工程量---------函数-矩形墙(减洞口面积)
                                        End If

                                        ' Reached only when isQDDERule is False. curValue takes
                                        ' the result's default value, so later items comparing
                                        ' curValue see this value.
                                        curValue = curRuleResult.result
                                        Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                        lbmy.Add(curRuleResult, p)
                                        lbjs.Add(curRuleResult, p)
                                        Continue For

                                    Case "超高模板", "超高模板-内部中线"
                                        '内部中线超高----------洞口面积,后浇带*********************************************

                                        Dim zcHeight0 As Integer
                                        ' Rectangular walls measure from upHeight, and other walls
                                        ' from zcUpHeight, the top-face midpoint computed earlier.
                                        ' The Double difference is rounded into an Integer, e.g.
                                        ' 2999.6 becomes 3000.
                                        If Me.isRectWall = False Then
                                            zcHeight0 = zcUpHeight - zcDownHeight
                                        Else
                                            zcHeight0 = upHeight - zcDownHeight
                                        End If

                                        If PubModule.isQDDERule = True Then
                                            '整体工程量---------函数-多边形墙(减后浇带-减洞口)
                                            Dim ruleList1, ruleList2 As ArrayList
                                            ruleList1 = Nothing : ruleList2 = Nothing
                                            If GetUserDefineRule(curType, p, ruleList1, ruleList2) = True Then

                                                ' Unlike 中线长度a, this shortcut does not compare
                                                ' thresholds but requires curValue = curValueQD from
                                                ' earlier items. Both are still 0 if no earlier item
                                                ' set them, which also satisfies the test.
                                                If curValue = curValueQD Then

                                                    If w AndAlso (bottomhole = topHole) Then
                                                        CalcQWallJsj1(listFaces, curValue, len, Me.CurGraphy, topHole, zcHeight0, ruleList1, Grid, colLB, colGDBQ, colDTDB, False, curRuleResult, p)
                                                        lbmy.Add(curRuleResult, p)
                                                        lbjs.Add(curRuleResult, p)
                                                        Continue For
                                                    End If
                                                End If
                                            End If

                                            ' Two-track path: curValue, topHole and ruleList1 with
                                            ' flag False go to lbmy, and curValueQD, bottomhole
                                            ' and ruleList2 with flag True go to lbjs. listFaces,
                                            ' len, zcHeight0 and the girder and floor collections
                                            ' are shared.
                                            CalcQWallJsj1(listFaces, curValue, len, Me.CurGraphy, topHole, zcHeight0, ruleList1, Grid, colLB, colGDBQ, colDTDB, False, curRuleResult, p)
                                            CalcQWallJsj1(listFaces, curValueQD, len, Me.CurGraphy, bottomhole, zcHeight0, ruleList2, Grid, colLB, colGDBQ, colDTDB, True, curRuleResultQD, p)
                                            lbmy.Add(curRuleResult, p)
                                            lbjs.Add(curRuleResultQD, p)
                                            Continue For
                                            '整体工程量---------函数-多边形墙(减后浇带-减洞口)
                                        End If

                                        ' Without isQDDERule only the deductions check runs, and
                                        ' its result is stored in both tracks.
                                        Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                        lbmy.Add(curRuleResult, p)
                                        lbjs.Add(curRuleResult, p)
                                        Continue For
                                        '内部中线超高----------洞口面积,后浇带*********************************************

                                    Case "孔洞面积"

                                        Dim colresultMY As New Collection
                                        Dim colresultJS As New Collection

                                        ' Both results are zeroed first, so any path that stores
                                        ' them without computing reports an empty formula and 0.
                                        curRuleResult.formula = ""
                                        curRuleResult.result = 0
                                        curRuleResultQD.formula = ""
                                        curRuleResultQD.result = 0
                                        '-------自定义计算规则----******

                                        If PubModule.isQDDERule = True Then
                                            Dim colValueMY As Collection = Nothing
                                            Dim colValueJS As Collection = Nothing
                                            ' GetItemAddValue returns two flat pair lists, read
                                            ' with Step 2. Each odd entry is a value, used both as
                                            ' a Double for CalcQWallGSW and as a cache key. The
                                            ' entry after it is the key the result is stored
                                            ' under. colValueMY feeds lbmy and colValueJS feeds
                                            ' lbjs.
                                            GetItemAddValue(MemoryProperDataClass.CurType, p, "孔洞是否面积剔除", colValueMY, colValueJS)

                                            Dim ruleList1, ruleList2 As ArrayList
                                            ruleList1 = Nothing : ruleList2 = Nothing
                                            ' Shortcut: one rule computation serves both pair
                                            ' lists when a rule exists and curValue equals
                                            ' curValueQD. Unlike the volume items, w and the
                                            ' GetWallPly values are not checked here.
                                            If GetUserDefineRule(curType, p, ruleList1, ruleList2) = True AndAlso curValue = curValueQD Then
                                                '计算规则
                                                Dim fchzm As String = "0"
                                                Dim lddlm As Double = 0
                                                Dim sdqm As String = "0"
                                                Dim sdlddlm As Double = 0
                                                Dim sdqmQD As String = "0"
                                                Dim sdlddlmQD As Double = 0

                                                ' CalcQWallGSW1 fills the six accumulators from
                                                ' listFaces and ruleList1, with False as its flag.
                                                ' If curValue is not positive, the item is dropped
                                                ' and nothing is added to lbmy or lbjs for it.
                                                CalcQWallGSW1(listFaces, ruleList1, False, curRuleResult, sdlddlm, sdqm, sdlddlmQD, sdqmQD, lddlm, fchzm, p)
                                                If Not (curValue > 0) Then
                                                    Continue For
                                                End If

                                                ' colTemp caches one CalcResult copy per value
                                                ' across both loops, so a value listed in both
                                                ' colValueMY and colValueJS is computed once.
                                                ' Example: pairs (2, a) and (2, b) compute under a,
                                                ' then b receives a copy of a's result.
                                                Dim colTemp As New Collection
                                                If colValueMY.Count > 0 Then
                                                    For index As Integer = 1 To colValueMY.Count Step 2
                                                        Dim name As String = colValueMY(index)
                                                        If colTemp.Contains(name) Then
                                                            ' Results are stored as copies, so later
                                                            ' reassignment or mutation of curRuleResult does not
                                                            ' alter entries already added to either result
                                                            ' collection or to the cache.
                                                            curRuleResult = CType(colTemp.Item(colValueMY(index)), CalcResult).Copy()
                                                            colresultJS.Add(curRuleResult.Copy(), colValueMY(index + 1))
                                                        Else
                                                            Dim value As Double = colValueMY(index)
                                                            CalcQWallGSW(value, sdlddlm, sdqm, sdlddlmQD, sdqmQD, lddlm, fchzm, curRuleResult)
                                                            colresultJS.Add(curRuleResult.Copy(), colValueMY(index + 1))
                                                            colTemp.Add(curRuleResult.Copy(), colValueMY(index))
                                                        End If

                                                    Next index
                                                End If

                                                ' The colValueJS loop fills colresultMY, which goes
                                                ' to lbjs. colresultJS, filled from colValueMY in
                                                ' the loop above, goes to lbmy. The local names are
                                                ' crossed, but each track receives the results from
                                                ' its own pair list.
                                                If colValueJS.Count > 0 Then
                                                    For index As Integer = 1 To colValueJS.Count Step 2
                                                        Dim name As String = colValueJS(index)
                                                        If colTemp.Contains(name) Then
                                                            curRuleResult = CType(colTemp.Item(colValueJS(index)), CalcResult).Copy()
                                                            colresultMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                        Else
                                                            Dim value As Double = colValueJS(index)
                                                            CalcQWallGSW(value, sdlddlm, sdqm, sdlddlmQD, sdqmQD, lddlm, fchzm, curRuleResult)
                                                            colresultMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                            colTemp.Add(curRuleResult.Copy(), colValueJS(index))
                                                        End If

                                                    Next index
                                                End If
                                                lbmy.Add(colresultJS, p)
                                                lbjs.Add(colresultMY, p)
                                                Continue For
                                            End If

                                            '金手指标注当中的内容---规则中无内容可已剔除的----*******
                                            Dim colCKQPL As New Collection
                                            If colValueMY.Count > 0 AndAlso curValue > 0 Then
                                                Dim curFomula As String = "0"
                                                Dim sdlddlm As Double = 0
                                                Dim frontFomula As String = "0"
                                                Dim lddlmQD As Double = 0
                                                Dim frontSDQM As String = "0"
                                                Dim sdlddlmQD As Double = 0

                                                '重新计算，
                                                '前清
                                                CalcQWallGSW1(listFaces, ruleList1, False, curRuleResultQD, lddlmQD, frontFomula, sdlddlmQD, frontSDQM, sdlddlm, curFomula, p)
                                                For index As Integer = 1 To colValueMY.Count Step 2
                                                    Dim name As String = colValueMY(index)
                                                    If colCKQPL.Contains(name) Then
                                                        curRuleResultQD = CType(colCKQPL.Item(colValueMY(index)), CalcResult).Copy()
                                                        colresultJS.Add(curRuleResultQD.Copy(), colValueMY(index + 1))
                                                    Else
                                                        Dim value As Double = colValueMY(index)
                                                        CalcQWallGSW(value, lddlmQD, frontFomula, sdlddlmQD, frontSDQM, sdlddlm, curFomula, curRuleResultQD)
                                                        colresultJS.Add(curRuleResultQD.Copy(), colValueMY(index + 1))
                                                        colCKQPL.Add(curRuleResultQD.Copy(), colValueMY(index))
                                                    End If

                                                Next index

                                            End If

                                            Dim colCKQDQPL As New Collection
                                            If colValueJS.Count > 0 AndAlso curValueQD > 0 Then
                                                Dim frontFomula As String = "0"
                                                Dim lddlm As Double = 0
                                                Dim frontSDQM As String = "0"
                                                Dim sdlddlmqd As Double = 0
                                                Dim curSDQM As String = "0"
                                                Dim sdlddlm As Double = 0

                                                '重新计算，
                                                '前清
                                                CalcQWallGSW1(listFaces, ruleList2, False, curRuleResult, sdlddlmqd, frontSDQM, sdlddlm, curSDQM, lddlm, frontFomula, p)

                                                For index As Integer = 1 To colValueJS.Count Step 2
                                                    Dim name As String = colValueJS(index)
                                                    If colCKQDQPL.Contains(name) Then
                                                        curRuleResult = CType(colCKQDQPL.Item(colValueJS(index)), CalcResult).Copy()
                                                        colresultMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                    Else
                                                        Dim value As Double = colValueJS(index)
                                                        CalcQWallGSW(value, sdlddlmqd, frontSDQM, sdlddlm, curSDQM, lddlm, frontFomula, curRuleResult)
                                                        colresultMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                        colCKQDQPL.Add(curRuleResult.Copy(), colValueJS(index))
                                                    End If

                                                Next index
                                            End If
                                            ' Both collections are added even when empty, so on
                                            ' this path each track always gets an entry for the
                                            ' item.
                                            lbmy.Add(colresultJS, p)
                                            lbjs.Add(colresultMY, p)

                                            '金手指标注当中的内容---规则中无内容可已剔除的----*******
                                            Continue For
                                            '自定义计算规则******

                                        End If

                                        ' Without isQDDERule the two empty collections are stored,
                                        ' one per track, keyed by the item name.
                                        lbmy.Add(colresultJS, p)
                                        lbjs.Add(colresultMY, p)

                                        Continue For

                                    Case "女儿墙钢丝网面积"

                                        ' Zeroed first so the non-rule path below stores an empty
                                        ' formula and 0 in both tracks.
                                        curRuleResult.formula = ""
                                        curRuleResult.result = 0
                                        curRuleResultQD.formula = ""
                                        curRuleResultQD.result = 0

                                        If PubModule.isQDDERule = True Then
                                            Dim ruleList1, ruleList2 As ArrayList
                                            ruleList1 = Nothing : ruleList2 = Nothing
                                            ' When a rule exists, both tracks take the lbmy
                                            ' computation. CalcQWallGSW1 with ruleList1 fills the
                                            ' accumulators, CalcQWallGSWLen folds them into
                                            ' curRuleResult, and that one result is stored in
                                            ' both. No w, GetWallPly or curValue condition applies
                                            ' here.
                                            If GetUserDefineRule(curType, p, ruleList1, ruleList2) = True Then

                                                '计算规则

                                                '洞口侧壁面积sdcbmj
                                                '洞口超高部分面积cgbfmj
                                                Dim cgbfmj As String = "0"
                                                Dim cgbfmjqd As Double = 0
                                                Dim sdcbmj As String = "0"
                                                Dim sdcbmjqd As Double = 0
                                                Dim qtmj As String = "0"
                                                Dim qtmjqd As Double = 0

                                                CalcQWallGSW1(listFaces, ruleList1, False, curRuleResult, sdcbmjqd, sdcbmj, qtmjqd, qtmj, cgbfmjqd, cgbfmj, p)
                                                CalcQWallGSWLen(sdcbmjqd, sdcbmj, qtmjqd, qtmj, cgbfmjqd, cgbfmj, curRuleResult)

                                                lbmy.Add(curRuleResult, p)
                                                lbjs.Add(curRuleResult, p)
                                                Continue For

                                            End If
                                            '计算规则

                                            '洞口侧壁面积sdcbmj
                                            '洞口超高部分面积cgbfmj
                                            Dim cgbfmj1 As String = "0"
                                            Dim cgbfmjqd1 As Double = 0
                                            Dim sdcbmj1 As String = "0"
                                            Dim sdcbmjqd1 As Double = 0
                                            Dim qtmj1 As String = "0"
                                            Dim qtmjqd1 As Double = 0

                                            ' CalcQWallGSW1 sets its six ByRef accumulators to "0"/0 on
                                            ' entry, so the bill-of-quantities pair below starts from zero.
                                            CalcQWallGSW1(listFaces, ruleList1, False, curRuleResult, sdcbmjqd1, sdcbmj1, qtmjqd1, qtmj1, cgbfmjqd1, cgbfmj1, p)
                                            ' CalcQWallGSWLen turns the six accumulators into the
                                            ' lbmy result. It must run before the next
                                            ' CalcQWallGSW1 call, because that call reuses the
                                            ' same six variables.
                                            CalcQWallGSWLen(sdcbmjqd1, sdcbmj1, qtmjqd1, qtmj1, cgbfmjqd1, cgbfmj1, curRuleResult)

                                            CalcQWallGSW1(listFaces, ruleList2, False, curRuleResultQD, sdcbmjqd1, sdcbmj1, qtmjqd1, qtmj1, cgbfmjqd1, cgbfmj1, p)
                                            ' The lbjs result is built from ruleList2 in
                                            ' curRuleResultQD, so the two tracks can differ here
                                            ' even though they share every other input.
                                            CalcQWallGSWLen(sdcbmjqd1, sdcbmj1, qtmjqd1, qtmj1, cgbfmjqd1, cgbfmj1, curRuleResultQD)

                                            lbmy.Add(curRuleResult, p)
                                            lbjs.Add(curRuleResultQD, p)
                                            Continue For
                                            '自定义计算规则******

                                        End If

                                        '女儿墙钢丝网没有金手指标注，
                                        lbmy.Add(curRuleResult, p)
                                        lbjs.Add(curRuleResult, p)
                                        Continue For

                                    ' Same flow as 孔洞面积, including the pair lookup key 孔洞是否面积剔除
                                    ' and the crossed collection names. The difference is that
                                    ' every CalcQWallGSW1 call here passes True instead of False
                                    ' as its third argument.
                                    Case "对线条饰面面积"
                                        Dim colresultMY As New Collection
                                        Dim colresultJS As New Collection

                                        curRuleResult.formula = ""
                                        curRuleResult.result = 0
                                        curRuleResultQD.formula = ""
                                        curRuleResultQD.result = 0
                                        '-------自定义计算规则----******

                                        If PubModule.isQDDERule = True Then
                                            Dim colValueMY As Collection = Nothing
                                            Dim colValueJS As Collection = Nothing
                                            GetItemAddValue(MemoryProperDataClass.CurType, p, "孔洞是否面积剔除", colValueMY, colValueJS)

                                            Dim ruleList1, ruleList2 As ArrayList
                                            ruleList1 = Nothing : ruleList2 = Nothing
                                            If GetUserDefineRule(curType, p, ruleList1, ruleList2) = True AndAlso curValue = curValueQD Then
                                                '计算规则
                                                Dim fchzm As String = "0"
                                                Dim lddlm As Double = 0
                                                Dim sdqm As String = "0"
                                                Dim sdlddlm As Double = 0
                                                Dim sdqmQD As String = "0"
                                                Dim sdlddlmQD As Double = 0

                                                ' The True flag is the only difference from the
                                                ' matching 孔洞面积 call. A non-positive curValue again
                                                ' drops the item from both tracks.
                                                CalcQWallGSW1(listFaces, ruleList1, True, curRuleResult, sdlddlm, sdqm, sdlddlmQD, sdqmQD, lddlm, fchzm, p)
                                                If Not (curValue > 0) Then
                                                    Continue For
                                                End If

                                                Dim colTemp As New Collection
                                                If colValueMY.Count > 0 Then
                                                    For index As Integer = 1 To colValueMY.Count Step 2
                                                        Dim name As String = colValueMY(index)
                                                        If colTemp.Contains(name) Then
                                                            curRuleResult = CType(colTemp.Item(colValueMY(index)), CalcResult).Copy()
                                                            colresultJS.Add(curRuleResult.Copy(), colValueMY(index + 1))
                                                        Else
                                                            Dim value As Double = colValueMY(index)
                                                            CalcQWallGSW(value, sdlddlm, sdqm, sdlddlmQD, sdqmQD, lddlm, fchzm, curRuleResult)
                                                            colresultJS.Add(curRuleResult.Copy(), colValueMY(index + 1))
                                                            colTemp.Add(curRuleResult.Copy(), colValueMY(index))
                                                        End If

                                                    Next index
                                                End If

                                                If colValueJS.Count > 0 Then
                                                    For index As Integer = 1 To colValueJS.Count Step 2
                                                        Dim name As String = colValueJS(index)
                                                        If colTemp.Contains(name) Then
                                                            curRuleResult = CType(colTemp.Item(colValueJS(index)), CalcResult).Copy()
                                                            colresultMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                        Else
                                                            Dim value As Double = colValueJS(index)
                                                            CalcQWallGSW(value, sdlddlm, sdqm, sdlddlmQD, sdqmQD, lddlm, fchzm, curRuleResult)
                                                            colresultMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                            colTemp.Add(curRuleResult.Copy(), colValueJS(index))
                                                        End If

                                                    Next index
                                                End If
                                                lbmy.Add(colresultJS, p)
                                                lbjs.Add(colresultMY, p)
                                                Continue For
                                            End If

                                            '金手指标注当中的内容---规则中无内容可已剔除的----*******
                                            Dim colCKQPL As New Collection
                                            If colValueMY.Count > 0 AndAlso curValue > 0 Then
                                                Dim curFomula As String = "0"
                                                Dim sdlddlm As Double = 0
                                                Dim frontFomula As String = "0"
                                                Dim lddlmQD As Double = 0
                                                Dim frontSDQM As String = "0"
                                                Dim sdlddlmQD As Double = 0

                                                '重新计算，
                                                '前清
                                                CalcQWallGSW1(listFaces, ruleList1, True, curRuleResultQD, lddlmQD, frontFomula, sdlddlmQD, frontSDQM, sdlddlm, curFomula, p)
                                                For index As Integer = 1 To colValueMY.Count Step 2
                                                    Dim name As String = colValueMY(index)
                                                    If colCKQPL.Contains(name) Then
                                                        curRuleResultQD = CType(colCKQPL.Item(colValueMY(index)), CalcResult).Copy()
                                                        colresultJS.Add(curRuleResultQD.Copy(), colValueMY(index + 1))
                                                    Else
                                                        Dim value As Double = colValueMY(index)
                                                        CalcQWallGSW(value, lddlmQD, frontFomula, sdlddlmQD, frontSDQM, sdlddlm, curFomula, curRuleResultQD)
                                                        colresultJS.Add(curRuleResultQD.Copy(), colValueMY(index + 1))
                                                        colCKQPL.Add(curRuleResultQD.Copy(), colValueMY(index))
                                                    End If

                                                Next index

                                            End If

                                            Dim colCKQDQPL As New Collection
                                            If colValueJS.Count > 0 AndAlso curValueQD > 0 Then
                                                Dim frontFomula As String = "0"
                                                Dim lddlm As Double = 0
                                                Dim frontSDQM As String = "0"
                                                Dim sdlddlmqd As Double = 0
                                                Dim curSDQM As String = "0"
                                                Dim sdlddlm As Double = 0

                                                '重新计算，
                                                '前清
                                                CalcQWallGSW1(listFaces, ruleList2, True, curRuleResult, sdlddlmqd, frontSDQM, sdlddlm, curSDQM, lddlm, frontFomula, p)
                                                For index As Integer = 1 To colValueJS.Count Step 2
                                                    Dim name As String = colValueJS(index)
                                                    If colCKQDQPL.Contains(name) Then
                                                        curRuleResult = CType(colCKQDQPL.Item(colValueJS(index)), CalcResult).Copy()
                                                        colresultMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                    Else
                                                        Dim value As Double = colValueJS(index)
                                                        CalcQWallGSW(value, sdlddlmqd, frontSDQM, sdlddlm, curSDQM, lddlm, frontFomula, curRuleResult)
                                                        colresultMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                        colCKQDQPL.Add(curRuleResult.Copy(), colValueJS(index))
                                                    End If

                                                Next index
                                            End If
                                            lbmy.Add(colresultJS, p)
                                            lbjs.Add(colresultMY, p)

                                            '金手指标注当中的内容---规则中无内容可已剔除的----*******
                                            Continue For
                                            '自定义计算规则******

                                        End If

                                        lbmy.Add(colresultJS, p)
                                        lbjs.Add(colresultMY, p)

                                        Continue For

                                    ' Same structure as 孔洞面积, but the accumulators come from
                                    ' CalcQWallGSW2, which takes no flag, and the collections are
                                    ' colMY and colJS. Results from colValueMY land in colJS,
                                    ' which goes to lbmy.
                                    Case "过梁面积"
                                        Dim colMY As New Collection
                                        Dim colJS As New Collection

                                        curRuleResult.formula = ""
                                        curRuleResult.result = 0
                                        curRuleResultQD.formula = ""
                                        curRuleResultQD.result = 0

                                        If PubModule.isQDDERule = True Then
                                            Dim colValueMY As Collection = Nothing
                                            Dim colValueJS As Collection = Nothing
                                            GetItemAddValue(MemoryProperDataClass.CurType, p, "孔洞是否面积剔除", colValueMY, colValueJS)

                                            Dim ruleList1, ruleList2 As ArrayList
                                            ruleList1 = Nothing : ruleList2 = Nothing
                                            If GetUserDefineRule(curType, p, ruleList1, ruleList2) = True AndAlso curValue = curValueQD Then
                                                '计算规则

                                                '洞口侧壁面积sdcbmj
                                                '洞口超高部分面积cgbfmj
                                                Dim cgbfmj As String = "0"
                                                Dim cgbfmjqd As Double = 0
                                                Dim sdcbmj As String = "0"
                                                Dim sdcbmjqd As Double = 0
                                                Dim gljmj As String = "0"
                                                Dim gljmjqd As Double = 0
                                                '规则计算过梁面积
                                                CalcQWallGSW2(listFaces, ruleList1, curRuleResult, sdcbmjqd, sdcbmj, gljmjqd, gljmj, cgbfmjqd, cgbfmj, p)
                                                ' A non-positive curValue drops this item from both
                                                ' tracks, after CalcQWallGSW2 has already run, as in
                                                ' 孔洞面积.
                                                If Not (curValue > 0) Then
                                                    Continue For
                                                End If

                                                Dim colTemp As New Collection
                                                If colValueMY.Count > 0 Then
                                                    For index As Integer = 1 To colValueMY.Count Step 2
                                                        Dim name As String = colValueMY(index)
                                                        If colTemp.Contains(name) Then
                                                            curRuleResult = CType(colTemp.Item(colValueMY(index)), CalcResult).Copy()
                                                            colJS.Add(curRuleResult.Copy(), colValueMY(index + 1))
                                                        Else
                                                            Dim value As Double = colValueMY(index)
                                                            CalcQWallGSW(value, sdcbmjqd, sdcbmj, gljmjqd, gljmj, cgbfmjqd, cgbfmj, curRuleResult)
                                                            colJS.Add(curRuleResult.Copy(), colValueMY(index + 1))
                                                            colTemp.Add(curRuleResult.Copy(), colValueMY(index))
                                                        End If

                                                    Next index
                                                End If

                                                If colValueJS.Count > 0 Then
                                                    For index As Integer = 1 To colValueJS.Count Step 2
                                                        Dim name As String = colValueJS(index)
                                                        If colTemp.Contains(name) Then
                                                            curRuleResult = CType(colTemp.Item(colValueJS(index)), CalcResult).Copy()
                                                            colMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                        Else
                                                            Dim value As Double = colValueJS(index)
                                                            CalcQWallGSW(value, sdcbmjqd, sdcbmj, gljmjqd, gljmj, cgbfmjqd, cgbfmj, curRuleResult)
                                                            colMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                            colTemp.Add(curRuleResult.Copy(), colValueJS(index))
                                                        End If

                                                    Next index
                                                End If

                                                lbmy.Add(colJS, p)
                                                lbjs.Add(colMY, p)
                                                Continue For

                                            End If

                                            '金手指标注当中的内容---规则中无内容可已剔除的----*******
                                            Dim colCKQPL As New Collection
                                            ' Fallback lbmy track: ruleList1 into curRuleResultQD,
                                            ' cached in colCKQPL. It requires entries in
                                            ' colValueMY and a positive curValue.
                                            If colValueMY.Count > 0 AndAlso curValue > 0 Then
                                                Dim cgbfmj As String = "0"
                                                Dim cgbfmjqd As Double = 0
                                                Dim sdcbmj As String = "0"
                                                Dim sdcbmjqd As Double = 0
                                                Dim gljmj As String = "0"
                                                Dim gljmjqd As Double = 0
                                                '规则计算过梁面积
                                                CalcQWallGSW2(listFaces, ruleList1, curRuleResultQD, sdcbmjqd, sdcbmj, gljmjqd, gljmj, cgbfmjqd, cgbfmj, p)
                                                For index As Integer = 1 To colValueMY.Count Step 2
                                                    Dim name As String = colValueMY(index)
                                                    If colCKQPL.Contains(name) Then
                                                        curRuleResultQD = CType(colCKQPL.Item(colValueMY(index)), CalcResult).Copy()
                                                        colJS.Add(curRuleResultQD.Copy(), colValueMY(index + 1))
                                                    Else
                                                        Dim value As Double = colValueMY(index)
                                                        CalcQWallGSW(value, sdcbmjqd, sdcbmj, gljmjqd, gljmj, cgbfmjqd, cgbfmj, curRuleResultQD)
                                                        colJS.Add(curRuleResultQD.Copy(), colValueMY(index + 1))
                                                        colCKQPL.Add(curRuleResultQD.Copy(), colValueMY(index))
                                                    End If

                                                Next index

                                            End If

                                            Dim colCKQDQPL As New Collection
                                            ' Fallback lbjs track: ruleList2 into curRuleResult,
                                            ' cached separately in colCKQDQPL and gated by
                                            ' curValueQD rather than curValue.
                                            If colValueJS.Count > 0 AndAlso curValueQD > 0 Then
                                                Dim cgbfmj As String = "0"
                                                Dim cgbfmjqd As Double = 0
                                                Dim sdcbmj As String = "0"
                                                Dim sdcbmjqd As Double = 0
                                                Dim gljmj As String = "0"
                                                Dim gljmjqd As Double = 0
                                                '规则计算过梁面积
                                                CalcQWallGSW2(listFaces, ruleList2, curRuleResult, sdcbmjqd, sdcbmj, gljmjqd, gljmj, cgbfmjqd, cgbfmj, p)
                                                For index As Integer = 1 To colValueJS.Count Step 2
                                                    Dim name As String = colValueJS(index)
                                                    If colCKQDQPL.Contains(name) Then
                                                        curRuleResult = CType(colCKQDQPL.Item(colValueJS(index)), CalcResult).Copy()
                                                        colMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                    Else
                                                        Dim value As Double = colValueJS(index)
                                                        CalcQWallGSW(value, sdcbmjqd, sdcbmj, gljmjqd, gljmj, cgbfmjqd, cgbfmj, curRuleResult)
                                                        colMY.Add(curRuleResult.Copy(), colValueJS(index + 1))
                                                        colCKQDQPL.Add(curRuleResult.Copy(), colValueJS(index))
                                                    End If

                                                Next index
                                            End If

                                            lbmy.Add(colJS, p)
                                            lbjs.Add(colMY, p)

                                            '金手指标注当中的内容---规则中无内容可已剔除的----*******
                                            Continue For
                                            '自定义计算规则******

                                        End If
                                        ' Without isQDDERule the two empty collections are stored,
                                        ' as in the other area items.
                                        lbmy.Add(colJS, p)
                                        lbjs.Add(colMY, p)

                                        Continue For

                                    Case "构件长度", "墙-周边对线条饰面长度"

                                        If PubModule.isQDDERule = True Then
                                            Dim ruleList1, ruleList2 As ArrayList
                                            ruleList1 = Nothing : ruleList2 = Nothing
                                            If GetUserDefineRule(curType, p, ruleList1, ruleList2) = True AndAlso curValue = curValueQD Then
                                                ' This shortcut needs a rule, curValue = curValueQD,
                                                ' equal ply and equal GetWallPly values. It runs
                                                ' CalcQWallJsj2 once and then copies curValue into
                                                ' curValueQD, so later items still see equal values.
                                                If w AndAlso (bottomhole = topHole) Then
                                                    '整体工程量,len,面积转长度，面积
                                                    CalcQWallJsj2(listFaces, curValue, len, Me.CurGraphy, topHole, ruleList1, Grid, colLB, colGDBQ, colDTDB, False, curRuleResult, p)

                                                    curValueQD = curValue
                                                    lbmy.Add(curRuleResult, p)
                                                    lbjs.Add(curRuleResult, p)
                                                    Continue For
                                                End If

                                            End If
                                            ' Two-track path: the calls differ only in the running
                                            ' value, the GetWallPly value, the rule list, the flag
                                            ' and the target result. listFaces, len, CurGraphy and
                                            ' the intersection collections are shared.
                                            CalcQWallJsj2(listFaces, curValue, len, Me.CurGraphy, topHole, ruleList1, Grid, colLB, colGDBQ, colDTDB, False, curRuleResult, p)
                                            '整体工程量,len,面积转长度，
                                            CalcQWallJsj2(listFaces, curValueQD, len, Me.CurGraphy, bottomhole, ruleList2, Grid, colLB, colGDBQ, colDTDB, True, curRuleResultQD, p)

                                            lbmy.Add(curRuleResult, p)
                                            lbjs.Add(curRuleResultQD, p)
                                            Continue For
                                        End If
                                        ' Without isQDDERule only the element deductions check
                                        ' runs, and the result is stored in both tracks.
                                        Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                        lbmy.Add(curRuleResult, p)
                                        lbjs.Add(curRuleResult, p)
                                        Continue For

                                    Case "顶面面积"

                                        If PubModule.isQDDERule = True Then

                                            Dim ruleList1, ruleList2 As ArrayList
                                            ruleList1 = Nothing : ruleList2 = Nothing
                                            If GetUserDefineRule(curType, p, ruleList1, ruleList2) = True Then
                                                ' The top-area shortcut requires a rule, equal ply
                                                ' and equal GetWallPly values. Unlike most other
                                                ' shortcuts it does not require curValue =
                                                ' curValueQD.
                                                If w AndAlso (bottomhole = topHole) Then
                                                    CalcQWallTopArea(solid, curValue, len, topHole, ruleList1, False, curRuleResult, p)
                                                    lbmy.Add(curRuleResult, p)
                                                    lbjs.Add(curRuleResult, p)
                                                    Continue For

                                                End If

                                            End If
                                            ' Two-track path: solid with topHole and ruleList1
                                            ' goes to lbmy, and solid1 with bottomhole and
                                            ' ruleList2 goes to lbjs. Each call receives its own
                                            ' running value.
                                            CalcQWallTopArea(solid, curValue, len, topHole, ruleList1, False, curRuleResult, p)
                                            CalcQWallTopArea(solid1, curValueQD, len, bottomhole, ruleList2, True, curRuleResultQD, p)
                                            lbmy.Add(curRuleResult, p)
                                            lbjs.Add(curRuleResultQD, p)
                                            Continue For
                                        End If

                                        ' Without isQDDERule the deductions check is made against
                                        ' the top face rather than the element. GetTopFace is
                                        ' called here with False, whereas the upper-height
                                        ' calculation earlier used True.
                                        Dim topFace As Face = RevitGeometryLib.CalcGeometry3D.GetTopFace(Me.curEle, False)

                                        Me.GetDedectionsCheckContent(topFace, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                        lbmy.Add(curRuleResult, p)
                                        lbjs.Add(curRuleResult, p)

                                        Continue For

                                        '顶面积----------------

                                    Case "超高模板层高000-自定义层高"
                                        ' level is the difference between upHeight and
                                        ' zcDownHeight, rounded into an Integer. It is passed
                                        ' unchanged to both CalcQWallCGVol calls, while the
                                        ' track-specific heights are passed separately.
                                        Dim level As Integer = upHeight - zcDownHeight

                                        ' A QTCGCondition of 0 ends this item after the deductions
                                        ' check, before remarks or rules are touched. A non-zero
                                        ' value is the same one used as the 台阶 extra height.
                                        If PubModule.QTCGCondition = 0 Then
                                            Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                            lbmy.Add(curRuleResult, p)
                                            lbjs.Add(curRuleResult, p)
                                            Continue For
                                        End If

                                        If TypeOf Me.CurGraphy Is PolyLineBlock Then
                                            curRuleResult.remark = curRuleResult.remark & "多段线"
                                            curRuleResultQD.remark = curRuleResultQD.remark & "多段线"
                                        ElseIf TypeOf Me.CurGraphy Is ArcBlock Then
                                            curRuleResult.remark = curRuleResult.remark & "圆弧"
                                            curRuleResultQD.remark = curRuleResultQD.remark & "圆弧"
                                        End If

                                        If PubModule.isQDDERule = True Then

                                            Dim ruleList1, ruleList2 As ArrayList
                                            ruleList1 = Nothing : ruleList2 = Nothing
                                            If GetUserDefineRule(curType, p, ruleList1, ruleList2) = True Then
                                                ' The strictest shortcut: besides a rule and equal
                                                ' ply, it needs equal heights, equal thresholds, the
                                                ' same mode in all three method pairs and equal
                                                ' GetWallPly values. CalcQWallCGVol takes every one
                                                ' of these inputs.
                                                If w AndAlso (Me.zcHeight = Me.zcHeightQD) Then
                                                    If (dblConditonValueDoor1 = dblConditonValueDoor2) AndAlso (methodJcmyWallWidth.mode = methodJcmyWallWidthQD.mode) AndAlso (methodJcmyWallDoor.mode = methodJcmyWallDoorQD.mode) AndAlso (methodJcmyWallLen.mode = methodJcmyWallLenQD.mode) AndAlso (bottomhole = topHole) Then
                                                        CalcQWallCGVol(solid, len, level, topHole, Me.zcHeight, ruleList1, colQWBottom, Grid, colLB, colGDBQ, colDTDB, colGDBS, colADB, dblConditonValueDoor1,
                                                                       isAddheigh, addHeigh, methodJcmyWallWidth, methodJcmyWallDoor, methodJcmyWallLen, False, curRuleResult, p, lblx)
                                                        lbmy.Add(curRuleResult, p)
                                                        lbjs.Add(curRuleResult, p)
                                                        Continue For

                                                    End If
                                                End If
                                            End If
                                            '内墙多边形工程对接口算法直接启用，取消迭代法---20200608

                                            '整体工程量
                                            CalcQWallCGVol(solid, len, level, topHole, Me.zcHeight, ruleList1, colQWBottom, Grid, colLB, colGDBQ, colDTDB, colGDBS, colADB, dblConditonValueDoor1,
                                                           isAddheigh, addHeigh, methodJcmyWallWidth, methodJcmyWallDoor, methodJcmyWallLen, False, curRuleResult, p, lblx)
                                            ' The lbjs call swaps in every QD counterpart: solid1,
                                            ' bottomhole, zcHeightQD, ruleList2, the second
                                            ' threshold, the QD 台阶 values and the QD methods, with
                                            ' True as the flag. level and the intersection
                                            ' collections are shared.
                                            CalcQWallCGVol(solid1, len, level, bottomhole, Me.zcHeightQD, ruleList2, colQWBottom, Grid, colLB, colGDBQ, colDTDB, colGDBS, colADB, dblConditonValueDoor2,
                                                           isAddQDHeigh, addQDHeigh, methodJcmyWallWidthQD, methodJcmyWallDoorQD, methodJcmyWallLenQD, True, curRuleResultQD, p, lblx)

                                            lbmy.Add(curRuleResult, p)
                                            lbjs.Add(curRuleResultQD, p)
                                            Continue For
                                        Else
                                            ' Without isQDDERule only the deductions check runs,
                                            ' after the location type has already been appended to
                                            ' both remarks.
                                            Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                            lbmy.Add(curRuleResult, p)
                                            lbjs.Add(curRuleResult, p)
                                            Continue For

                                        End If

                                    ' Only arc locations are computed. Any other location type
                                    ' gets just the deductions check, and its result is stored in
                                    ' both tracks.
                                    Case "构件面积-弧形面积", "中线长度b"  '弧形墙面积
                                        '整体工程量----函数-圆弧墙(减洞口面积)
                                        If Not TypeOf Me.CurGraphy Is ArcBlock Then
                                            Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                            lbmy.Add(curRuleResult, p)
                                            lbjs.Add(curRuleResult, p)
                                            Continue For
                                        End If

                                        If PubModule.isQDDERule = True Then

                                            Dim ruleList1, ruleList2 As ArrayList
                                            ruleList1 = Nothing : ruleList2 = Nothing
                                            If GetUserDefineRule(curType, p, ruleList1, ruleList2) = True Then
                                                If w AndAlso (dblConditonValueDoor1 = dblConditonValueDoor2) AndAlso (topHole = bottomhole) Then
                                                    ' Here the value returned by CalcQWallVol is not
                                                    ' assigned. Unlike 中线长度a, this item does not update
                                                    ' curValue or curValueQD by assignment, on either
                                                    ' the shortcut or the two-track path.
                                                    CalcQWallVol(solid, len, topHole, ruleList1, colQWBottom, Grid, colLB, colGDBQ, colDTDB, colGDBS, colADB, dblConditonValueDoor1,
                                                                 False, curRuleResult, p)
                                                    lbmy.Add(curRuleResult, p)
                                                    lbjs.Add(curRuleResult, p)
                                                    Continue For
                                                End If

                                            End If

                                            '整体工程量
                                            CalcQWallVol(solid, len, topHole, ruleList1, colQWBottom, Grid, colLB, colGDBQ, colDTDB, colGDBS, colADB, dblConditonValueDoor1,
                                                         False, curRuleResult, p)
                                            CalcQWallVol(solid1, len, bottomhole, ruleList2, colQWBottom, Grid, colLB, colGDBQ, colDTDB, colGDBS, colADB, dblConditonValueDoor2,
                                                         True, curRuleResultQD, p)
                                            lbmy.Add(curRuleResult, p)
                                            lbjs.Add(curRuleResultQD, p)
                                            Continue For

                                        End If
                                        ' Without isQDDERule curValue takes the result's default
                                        ' value, as in 中线长度a, which later items then compare.
                                        curValue = curRuleResult.result
                                        Me.GetDedectionsCheckContent(Me.curEle, dvm, MemoryProperDataClass.CurType, p, curRuleResult)
                                        lbmy.Add(curRuleResult, p)
                                        lbjs.Add(curRuleResult, p)
                                        Continue For

                                    Case Else
                                        ' Items with no matching case are zeroed and stored in
                                        ' neither collection, so the collectors never see them.
                                        curRuleResult.formula = ""
                                        curRuleResult.result = 0
                                End Select

                            End If
                        Next

                        ' The collectors run only with isQDDERule. Each track is resolved in its
                        ' own mode (ZDYDE for lbmy, ZDYQD for lbjs), then GetQDResult receives
                        ' both and GetEnterpriseResult receives lbjs. Without isQDDERule the
                        ' collections built above are not passed on from here.
                        If PubModule.isQDDERule = True Then
                            Me.GetItemResult(lbmy, BaseGraphy.Mode.ZDYDE)
                            Me.GetItemResult(lbjs, BaseGraphy.Mode.ZDYQD)
                            Me.GetQDResult(lbmy, lbjs)
                            Me.GetEnterpriseResult(lbjs)

                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class
