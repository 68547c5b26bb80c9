Imports System.Math
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports Func

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase
    Private Sub CalcPoleBWC1()
        Dim bIsRecWall As Boolean
        Dim curWallLen As Double = 0
        bIsRecWall = IsRectangularWall(PubModule.m_doc, curEle, curWallLen, 0)

        '顶与柱高突出宽度
        Dim decoUpHeight As Double = 0
        Dim decoDownheight As Double = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, curEle, decoUpHeight, decoDownheight)
        lineDecoUpheight = decoUpHeight
        lineDecoDownheight = decoDownheight
        Dim curWallHeight As Double = GetWallHeight(PubModule.m_doc, curEle)
        Dim lowsHeight As Double = 0
        Dim topHeight As Double = 0
        Dim d_stand As String
        d_stand = "外墙面、栏杆、栏板装饰线条"
        '查找当前规则的 标志面面积范围的连接线 条件值对应的高度范围
        GetConditionValue(d_stand, lowsHeight, topHeight)
        '找到梁板之间的粉刷高度
        Dim curDedecLen As Double = 0
        Dim cutDedecArea As Double = 0
        Dim curHeight As Double = 0
        Dim defQm3dId As New QM3DCheckIdClass
        GetPoleBWOverGirderAndBoardArea(curEle, 0, colFloor, colGirder, True, False, 0, Nothing, Nothing, curDedecLen, curHeight, cutDedecArea, defQm3dId)
        '三大面不能大于粉刷高度
        Dim dLargeHeight As Double = 0
        If topHeight <> 99999 Then
            dLargeHeight = topHeight * 1000 * 1000

        End If
        If cutDedecArea > (topHeight * 1000 * 1000) Then
            dLargeHeight = cutDedecArea
        End If
        If cutDedecArea < (lowsHeight * 1000 * 1000) Then
            cutDedecArea = 0
        End If
        Dim curgraphlean As Double = CurGraphy.CalcLen()

        Dim typeDict As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim resultDict As New Collection
        ''出墙面值
        Dim resultQDDict As New Collection
        ''清单值
        Dim d_Key As String = ""
        Dim d_Type As String = ""
        Dim tempNeed As String = ""
        Dim needActual As String = ""
        d_Key = MemoryProperDataClass.CurType
        d_Type = ""
        AddCharacteristic(curEle, tempNeed)
        needActual = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), "建筑构件", PubModule.m_doc)
        AddCharacteristic("建筑构件", needActual, tempNeed)

        AddCharacteristic("粉刷层厚度", CTDbl(BaoWenPly), tempNeed)
        AddAnnotation(curEle, tempNeed)
        For Each sType As String In typeDict
            Dim cpyCalcResult As New CalcResult With {
                .characteristic = tempNeed,
                .remark = GetRemark(curEle, curValue.cptClass, sType)
            }
            Dim qdCalcResult As New CalcResult With {
                .characteristic = tempNeed,
                .remark = GetRemark(curEle, curValue.cptClass, sType)
            }
            Dim tempQDDict As New Collection
            Select Case sType
                Case KeyStr.主墙身面积, KeyStr.与柱相连的板下侧壁面积增加
                    If TypeOf CurGraphy Is PolyLineBlock Then
                        cpyCalcResult.remark &= "POLYLINE_REMARK"
                        qdCalcResult.remark &= "POLYLINE_REMARK"
                    ElseIf TypeOf CurGraphy Is ArcBlock Then
                        cpyCalcResult.remark &= "ARC_REMARK"
                        qdCalcResult.remark &= "ARC_REMARK"
                    End If
                    ' 墙面积
                    Dim lxlst As ArrayList = Nothing
                    Dim lxlst2 As ArrayList = Nothing
                    If GetUserDefineRule(d_Key, sType, lxlst, lxlst2) AndAlso lowsHeight = topHeight Then
                        CalcPoleBaoWenArea(curgraphlean, curWallHeight, curWallLen, bIsRecWall, lxlst, curHeight, cutDedecArea, defQm3dId, cpyCalcResult, sType)
                        resultDict.Add(cpyCalcResult, sType)
                        resultQDDict.Add(cpyCalcResult, sType)
                    Else
                        CalcPoleBaoWenArea(curgraphlean, curWallHeight, curWallLen, bIsRecWall, lxlst, curHeight, cutDedecArea, defQm3dId, cpyCalcResult, sType)
                        CalcPoleBaoWenArea(curgraphlean, curWallHeight, curWallLen, bIsRecWall, lxlst2, curHeight, dLargeHeight, defQm3dId, qdCalcResult, sType)
                        resultDict.Add(cpyCalcResult, sType)
                        resultQDDict.Add(qdCalcResult, sType)
                    End If

                Case KeyStr.柱增加面层厚
                    Dim colQDCollect As New Collection
                    Dim colKeyCollect As New Collection
                    Dim tAppendArr As ArrayList = Nothing
                    Dim tAppendArr2 As ArrayList = Nothing
                    If GetUserDefineRule(d_Key, sType, tAppendArr, tAppendArr2) AndAlso lowsHeight = topHeight Then
                        CalcPoleBaoWenArea(curgraphlean, curWallHeight, curWallLen, bIsRecWall, tAppendArr, curHeight, cutDedecArea, defQm3dId, cpyCalcResult, sType)
                        qdCalcResult = cpyCalcResult.Copy()
                    Else
                        CalcPoleBaoWenArea(curgraphlean, curWallHeight, curWallLen, bIsRecWall, tAppendArr, curHeight, cutDedecArea, defQm3dId, cpyCalcResult, sType)
                        CalcPoleBaoWenArea(curgraphlean, curWallHeight, curWallLen, bIsRecWall, tAppendArr2, curHeight, dLargeHeight, defQm3dId, qdCalcResult, sType)
                    End If
                    GetXsPly(sType, cpyCalcResult, qdCalcResult, colQDCollect, colKeyCollect, tempNeed)
                    resultDict.Add(colKeyCollect, sType)
                    resultQDDict.Add(colQDCollect, sType)

                Case KeyStr.屋面标高以下面积增加
                    cpyCalcResult.formula = ""
                    cpyCalcResult.result = 0
                    Dim rQdMd As New Collection
                    Dim rMdCl As New Collection
                    Dim rsAdd As Collection = Nothing
                    Dim rqAdd As Collection = Nothing
                    GetItemAddValue(MemoryProperDataClass.CurType, sType, "ADD_VALUE_KEY", rsAdd, rqAdd)
                    Dim rsMd As ArrayList = Nothing
                    Dim rqMd As ArrayList = Nothing
                    Dim inx As Integer
                    If GetUserDefineRule(d_Key, sType, rsMd, rqMd) AndAlso lowsHeight = topHeight Then
                        Dim tAdd1 As Double = 0
                        Dim sAdd1 As String = ""
                        CalcPoleBaoWenVol(curgraphlean, curWallHeight, curWallLen, bIsRecWall, rsMd, curHeight, cutDedecArea, defQm3dId, cpyCalcResult, tAdd1, sAdd1, sType)
                        Dim keyLxarrt As New Collection
                        If rsAdd.Count > 0 Then
                            For inx = 1 To rsAdd.Count Step 2
                                If keyLxarrt.Contains(CType(rsAdd(inx), String)) Then
                                    qdCalcResult = CType(keyLxarrt(rsAdd(inx)), CalcResult)
                                    rMdCl.Add(qdCalcResult.Copy(), rsAdd(inx + 1), Nothing, Nothing)
                                Else
                                    Dim tvalue As Double = CType(rsAdd(inx), Double)
                                    If (sAdd1 IsNot Nothing AndAlso sAdd1.Length > 0) Then
                                        cpyCalcResult.formula = d01_ceilDecoStr _
                                        + sAdd1 + d03_addStr + CTDbl(tvalue / 1000)
                                        cpyCalcResult.result = tAdd1 * tvalue / 1000
                                    End If
                                    rMdCl.Add(cpyCalcResult.Copy(), rsAdd(inx + 1), Nothing, Nothing)
                                    keyLxarrt.Add(cpyCalcResult.Copy(), CType(rsAdd(inx), String), Nothing, Nothing)
                                End If
                            Next
                        End If
                        If rqAdd.Count > 0 Then
                            For inx = 1 To rqAdd.Count Step 2
                                If keyLxarrt.Contains(CType(rqAdd(inx), String)) Then
                                    cpyCalcResult = CType(keyLxarrt(rqAdd(inx)), CalcResult)
                                    rQdMd.Add(cpyCalcResult.Copy(), rqAdd(inx + 1), Nothing, Nothing)
                                Else
                                    Dim tvalue As Double = CType(rqAdd(inx), Double)
                                    If (sAdd1 IsNot Nothing AndAlso sAdd1.Length > 0) Then
                                        cpyCalcResult.formula = d01_ceilDecoStr _
                                        + sAdd1 + d03_addStr + CTDbl(tvalue / 1000)
                                        cpyCalcResult.result = tAdd1 * tvalue / 1000
                                    End If
                                    rQdMd.Add(cpyCalcResult.Copy(), rqAdd(inx + 1), Nothing, Nothing)
                                    keyLxarrt.Add(cpyCalcResult.Copy(), CType(rqAdd(inx), String), Nothing, Nothing)
                                End If
                            Next
                        End If
                        resultDict.Add(rMdCl, sType)
                        resultQDDict.Add(rQdMd, sType)
                    Else
                        Dim kRst As Collection = New Collection
                        If rsAdd.Count > 0 Then
                            Dim tAdd1 As Double = 0
                            Dim sAdd1 As String = ""
                            CalcPoleBaoWenVol(curgraphlean, curWallHeight, curWallLen,
                                                bIsRecWall, rsMd, curHeight, cutDedecArea, defQm3dId,
                                                qdCalcResult, tAdd1, sAdd1, sType)

                            For inx = 1 To rsAdd.Count Step 2
                                If kRst.Contains(CType(rsAdd(inx), String)) Then
                                    qdCalcResult = CType(kRst(rsAdd(inx)), CalcResult)
                                    rMdCl.Add(qdCalcResult.Copy(), rsAdd(inx + 1), Nothing, Nothing)
                                Else
                                    Dim tvalue As Double = CType(rsAdd(inx), Double)
                                    If (sAdd1 IsNot Nothing AndAlso sAdd1.Length > 0) Then
                                        qdCalcResult.formula = d01_ceilDecoStr _
                                        + sAdd1 + d03_addStr + CTDbl(tvalue / 1000)
                                        qdCalcResult.result = tAdd1 * tvalue / 1000
                                    End If
                                    rMdCl.Add(qdCalcResult.Copy(), rsAdd(inx + 1), Nothing, Nothing)
                                    kRst.Add(qdCalcResult.Copy(), CType(rsAdd(inx), String), Nothing, Nothing)
                                End If
                            Next
                        End If
                        Dim qRst As Collection = New Collection
                        If rqAdd.Count > 0 Then
                            Dim tAdd1 As Double = 0
                            Dim sAdd1 As String = ""
                            CalcPoleBaoWenVol(curgraphlean, curWallHeight, curWallLen, bIsRecWall, rqMd, curHeight, dLargeHeight, defQm3dId, cpyCalcResult, tAdd1, sAdd1, sType)

                            For inx = 1 To rqAdd.Count Step 2
                                If qRst.Contains(CType(rqAdd(inx), String)) Then
                                    cpyCalcResult = CType(qRst(rqAdd(inx)), CalcResult)
                                    rQdMd.Add(cpyCalcResult.Copy(), rqAdd(inx + 1), Nothing, Nothing)
                                Else
                                    Dim tvalue As Double = CType(rqAdd(inx), Double)
                                    If (sAdd1 IsNot Nothing AndAlso sAdd1.Length > 0) Then
                                        cpyCalcResult.formula = d01_ceilDecoStr _
                                        + sAdd1 + d03_addStr + CTDbl(tvalue / 1000)
                                        cpyCalcResult.result = tAdd1 * tvalue / 1000
                                    End If
                                    rQdMd.Add(cpyCalcResult.Copy(), rqAdd(inx + 1), Nothing, Nothing)
                                    qRst.Add(cpyCalcResult.Copy(), CType(rqAdd(inx), String), Nothing, Nothing)
                                End If
                            Next
                        End If
                        resultDict.Add(rMdCl, sType)
                        resultQDDict.Add(rQdMd, sType)
                    End If

                Case Else
                    GetDedectionsCheckContent(curEle, tempQDDict, MemoryProperDataClass.CurType, sType, cpyCalcResult)
                    resultDict.Add(cpyCalcResult, sType)
                    resultQDDict.Add(cpyCalcResult, sType)
            End Select
        Next
        GetItemResult(resultDict, BaseGraphy.Mode.ZDYDE)
        GetItemResult(resultQDDict, BaseGraphy.Mode.ZDYQD)
        GetQDResult(resultDict, resultQDDict)
        GetEnterpriseResult(resultQDDict)
    End Sub
    ''' <summary>
    ''' 外墙面粉刷勒脚线
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcWQFS()
        '一.外墙面粉刷确定长度

        Dim bIsrecwall As Boolean
        Dim curWallLen As Double = 0
        bIsrecwall = IsRectangularWall(PubModule.m_doc, curEle, curWallLen, 0)

        Dim qm3dCheckId As New QM3DCheckIdClass
        Dim qdqm3dCheckId As New QM3DCheckIdClass
        Dim fse33fsdWallL As List(Of Autodesk.Revit.DB.Wall) = Nothing
        Dim qdfse33fsdWallL As List(Of Autodesk.Revit.DB.Wall) = Nothing
        If DedMcmPRECISION = BaseGraphy.DedMcmPRECISIONQD Then
            fse33fsdWallL = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, DedMcmPRECISION)

            qdfse33fsdWallL = fse33fsdWallL
        Else
            fse33fsdWallL = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, DedMcmPRECISION)

            qdfse33fsdWallL = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, BaseGraphy.DedMcmPRECISIONQD)

        End If
        Dim qnfsCellCount As Integer = 0
        Dim qnscLength As Double = 0
        Dim qndcInx As Integer
        Dim qndcCount As Integer = 0
        Dim qndcAdd As Collection = Nothing
        Dim qndcUnit As Collection = Nothing
        Dim qnwdImg As String = ""
        Dim qnflgrph As String = ""
        Dim qnjsskx As String = ""
        Dim qnbaowencxe As String = ""
        Dim qnbwBayWindow As New Collection

        Dim jsqmCellCount As Integer = 0
        Dim jsscLength As Double = 0
        Dim jsdcInx As Integer
        Dim jsPanelHeight As Integer
        Dim jsdcCount As Integer = 0
        Dim jsdcAdd As Collection = Nothing
        Dim jsdcUnit As Collection = Nothing
        Dim jswdImg As String = ""
        Dim jsflgrph As String = ""
        Dim jsjsskx As String = ""
        Dim jsbaowencxe As String = ""
        Dim opeBayS As New Collection
        Dim opeCeilBayLen As Double = 0
        Dim opWinId As String = ""
        SubBayWindows(curEle, colBayWindow, opeCeilBayLen, opWinId)

        Dim panelHeight As Integer = GetWallHeight(PubModule.m_doc, curEle)

        If DedMcmPRECISION = BaseGraphy.DedMcmPRECISIONQD Then
            GetWqfsParam(qm3dCheckId, fse33fsdWallL, qnfsCellCount, qnscLength,
                         qndcInx, panelHeight, qndcCount, qndcAdd, qndcUnit, qnwdImg, qnflgrph,
                         qnjsskx, qnbaowencxe, qnbwBayWindow)

            qdqm3dCheckId = qm3dCheckId
            qdfse33fsdWallL = fse33fsdWallL
            jsqmCellCount = qnfsCellCount
            jsscLength = qnscLength
            jsdcInx = qndcInx
            jsPanelHeight = panelHeight
            jsdcCount = qndcCount
            jsdcAdd = qndcAdd
            jsdcUnit = qndcUnit
            jswdImg = qnwdImg
            jsflgrph = qnflgrph
            jsjsskx = qnjsskx
            jsbaowencxe = qnbaowencxe
            opeBayS = qnbwBayWindow
        Else
            GetWqfsParam(qm3dCheckId, fse33fsdWallL, qnfsCellCount, qnscLength,
                         qndcInx, panelHeight, qndcCount, qndcAdd, qndcUnit, qnwdImg, qnflgrph,
                         qnjsskx, qnbaowencxe, qnbwBayWindow)


            GetWqfsParam(qdqm3dCheckId, qdfse33fsdWallL, jsqmCellCount, jsscLength,
                         jsdcInx, panelHeight, jsdcCount, jsdcAdd, jsdcUnit, jswdImg, jsflgrph,
                         jsjsskx, jsbaowencxe, opeBayS)
        End If
        Dim j As Integer = 0
        Dim k As Integer = 0
        If (panelHeight > 0) Then
            qnfsCellCount = 0
            qnscLength = 0
            qndcInx = 0
            qndcAdd = New Collection
            qndcUnit = New Collection
            jsqmCellCount = 0
            jsscLength = 0
            jsdcInx = 0
            jsdcAdd = New Collection
            jsdcUnit = New Collection
            For j = 1 To qnbwBayWindow.Count Step 6
                qnfsCellCount += CInt(qnbwBayWindow(j))
                qnscLength += CDbl(qnbwBayWindow(j + 1))
                panelHeight = qnbwBayWindow(j + 2)
                qndcInx += CInt(qnbwBayWindow(j + 3))
                Dim sptr As Collection = qnbwBayWindow(j + 4)
                If (sptr IsNot Nothing) Then
                    For k = 1 To sptr.Count Step 1
                        qndcUnit.Add(sptr(k))
                    Next
                End If
                Dim ssptr As Collection = qnbwBayWindow(j + 5)
                If (ssptr IsNot Nothing) Then
                    For k = 1 To ssptr.Count Step 1
                        qndcAdd.Add(ssptr(k))
                    Next
                End If
            Next
            For j = 1 To opeBayS.Count Step 6
                jsqmCellCount += CInt(opeBayS(j))
                jsscLength += CDbl(opeBayS(j + 1))
                jsPanelHeight = opeBayS(j + 2)
                jsdcInx += CInt(opeBayS(j + 3))
                Dim sptr As Collection = opeBayS(j + 4)
                If (sptr IsNot Nothing) Then
                    For k = 1 To sptr.Count Step 1
                        jsdcUnit.Add(sptr(k))
                    Next
                End If
                Dim ssptr As Collection = opeBayS(j + 5)
                If (ssptr IsNot Nothing) Then
                    For k = 1 To ssptr.Count Step 1
                        jsdcAdd.Add(ssptr(k))
                    Next
                End If
            Next


            qnfsCellCount = CType(CurGraphy.CalcLen(), Integer)
            jsqmCellCount = CType(CurGraphy.CalcLen(), Integer)

            Dim typeDict As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
            Dim resultDict As New Collection
            ''出墙面值
            Dim resultQDDict As New Collection
            ''清单值
            Dim d_Key As String = ""
            Dim d_Type As String = ""
            Dim tempNeed As String = ""
            Dim needActual As String = ""
            d_Key = MemoryProperDataClass.CurType
            d_Type = ""
            AddCharacteristic(curEle, tempNeed)
            needActual = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), "建筑构件", PubModule.m_doc)
            AddCharacteristic("建筑构件", needActual, tempNeed)
            AddCharacteristic("粉刷层厚度", CTDbl(BaoWenPly), tempNeed)
            AddAnnotation(curEle, tempNeed)


            For Each sType As String In typeDict
                Dim cpyCalcResult As New CalcResult With {
                    .characteristic = tempNeed,
                    .remark = GetRemark(curEle, curValue.cptClass, sType)
                }
                Dim qdCalcResult As New CalcResult With {
                    .characteristic = tempNeed,
                    .remark = GetRemark(curEle, curValue.cptClass, sType)
                }
                Dim tempQDDict As New Collection

                Select Case sType
                    Case KeyStr.沿中心线长度
                        Dim lxlst As ArrayList = Nothing
                        Dim lxlst2 As ArrayList = Nothing
                        If GetUserDefineRule(d_Key, sType, lxlst, lxlst2) AndAlso DedMcmPRECISION = BaseGraphy.DedMcmPRECISIONQD Then
                            CalcWQFS(qnfsCellCount, panelHeight, curWallLen, bIsrecwall, lxlst, qnscLength, qndcInx,
                                     qnbaowencxe, qndcUnit, qndcAdd, opeCeilBayLen, opWinId,
                                     qm3dCheckId, cpyCalcResult, sType)

                            resultDict.Add(cpyCalcResult, sType)
                            resultQDDict.Add(cpyCalcResult, sType)
                        Else
                            CalcWQFS(qnfsCellCount, panelHeight, curWallLen, bIsrecwall, lxlst, qnscLength, qndcInx,
                                     qnbaowencxe, qndcUnit, qndcAdd, opeCeilBayLen, opWinId,
                                     qm3dCheckId, cpyCalcResult, sType)

                            CalcWQFS(jsqmCellCount, jsPanelHeight, curWallLen, bIsrecwall, lxlst2, jsscLength, jsdcInx,
                                     jsbaowencxe, jsdcUnit, jsdcAdd, opeCeilBayLen, opWinId,
                                     qdqm3dCheckId, qdCalcResult, sType)

                            resultDict.Add(cpyCalcResult, sType)
                            resultQDDict.Add(qdCalcResult, sType)
                        End If
                End Select
            Next
            GetItemResult(resultDict, BaseGraphy.Mode.ZDYDE)
            GetItemResult(resultQDDict, BaseGraphy.Mode.ZDYQD)
            GetQDResult(resultDict, resultQDDict)
            GetEnterpriseResult(resultQDDict)
        End If
    End Sub
End Class
