' Computes an area quantity for the current column element (curEle with its solid and faces) and
' subtracts the areas where other modelled elements meet it. The arrRule list decides which
' element groups become deduction candidates. Finishing-layer groups are narrowed to elements that
' intersect curEle, while structural groups are handed over whole from the class's shared
' collections, all gathered into one PoleAreaInterElem. When the floor height exceeds cgHeight and
' area calculation is enabled, the code either sums the solid's sloped faces and subtracts
' GetPoleSubArea's deductions, or, when IsUD reports true, starts from the centre-line length and
' hands everything to CalcPoleCGModule. Results accumulate in the caller's calcResult formula,
' remark, characteristic and result.
Imports Autodesk.Revit.DB
Imports CADLib.ConstUtils
Imports CptLib
Imports ElevationLib
Imports RevitLib
Partial Public Class PoleClass
    Inherits BaseGraphy
#Region "属性变量"

#Region "扣减数据集合"
#Region "基础"
#End Region
#Region "柱"
#End Region
#Region "楼地面"
#End Region
#Region "楼板"
#End Region
#End Region

#End Region
    '计算c/qz扣减非实心砖
    Private Sub CalcQZPolyCGYSArea(elem As Autodesk.Revit.DB.Element, cursolid As Autodesk.Revit.DB.Solid, curFaceArr As Autodesk.Revit.DB.FaceArray, len As Double, zcHeight As Double, arrRule As ArrayList,
                                   cgHeight As Double, CGAreaMethod As CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod, mbGirderCondition As Double, colLJYParam As Collection, ByRef calcResult As CalcResult, countitem As String, characteristic As String)
        ' FilterZM turns True as soon as any checked finishing group (ZM, ZD, MTJ, DLJC, JSJ, JCL,
        ' TXJC, SBJC, yzytb, yzktb, yzlt) is non-empty; it is read only by CalcPoleCGModule in the
        ' IsUD branch.
        Dim FilterZM As Boolean = False

        ' Interelems carries every deduction group to GetPoleSubArea or CalcPoleCGModule; groups
        ' whose rule is absent keep whatever the constructor gave them.
        Dim Interelems As New PoleAreaInterElem()
        ' These three locals are set only when KZ, GZ or QZ is in arrRule; otherwise they are
        ' still Nothing when passed to AddTwoCollection.
        Dim PoleKAndGCollection As Collection
        Dim PoleQCollection As Collection
        Dim PoleGCollection As Collection
        Dim LJYCollection As Collection = Nothing
        '获取内容中所包含的计算规则
        If (arrRule IsNot Nothing AndAlso arrRule.Count > 0) Then
            '找到智膜
            If (arrRule.Contains(ColName.ZM)) Then
                ' Only these finishing groups are filtered down to elements intersecting curEle;
                ' the column, wall, beam and slab groups further down are assigned in full.
                Interelems.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Interelems.colInterZM IsNot Nothing AndAlso Interelems.colInterZM.Count > 0 Then
                    FilterZM = True
                End If
            End If

            '找到智丁
            If (arrRule.Contains(ColName.ZD)) Then
                Interelems.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Interelems.colInterZD IsNot Nothing AndAlso Interelems.colInterZD.Count > 0 Then
                    FilterZM = True
                End If
            End If
            '门踢脚
            If (arrRule.Contains(ColName.MTJ)) Then
                Interelems.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Interelems.colInterMTJ IsNot Nothing AndAlso Interelems.colInterMTJ.Count > 0 Then
                    FilterZM = True
                End If
            End If
            '底脚线 
            If (arrRule.Contains(ColName.DLJC) OrElse arrRule.Contains(ColName.DLJC1)) Then
                Interelems.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Interelems.colInterDLJC IsNot Nothing AndAlso Interelems.colInterDLJC.Count > 0 Then
                    FilterZM = True
                End If
            End If
            '顶墙胶
            If (arrRule.Contains(ColName.JSJ)) Then
                Interelems.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Interelems.colInterJSJ IsNot Nothing AndAlso Interelems.colInterJSJ.Count > 0 Then
                    FilterZM = True
                End If
            End If
            '基础类
            If (arrRule.Contains(ColName.JCL)) Then
                Interelems.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Interelems.colInterJCL IsNot Nothing AndAlso Interelems.colInterJCL.Count > 0 Then
                    FilterZM = True
                End If
            End If
            '腿线
            If (arrRule.Contains(ColName.TXJC) OrElse arrRule.Contains(ColName.KFMQ)) Then
                Interelems.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Interelems.colInterTXJC IsNot Nothing AndAlso Interelems.colInterTXJC.Count > 0 Then
                    FilterZM = True
                End If
            End If
            '设备基础
            If (arrRule.Contains(ColName.SBJC)) Then
                Interelems.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Interelems.colInterSBJC IsNot Nothing AndAlso Interelems.colInterSBJC.Count > 0 Then
                    FilterZM = True
                End If
            End If
            If (arrRule.Contains(ColName.KZ)) Then
                Interelems.listInterRFQPole = colRFQPole
                PoleKAndGCollection = colKPole
            End If

            If (arrRule.Contains(ColName.GZ)) Then
                PoleGCollection = colGPole
            End If


            If (arrRule.Contains(ColName.QZ)) Then
                PoleQCollection = colQPole
            End If
            ' K and G columns, then Q columns, are merged into colInterPole; a Pole rule right
            ' after replaces colInterPole with colPole outright, so this merge does not survive
            ' when Pole is also present.
            AddTwoCollection(PoleKAndGCollection, PoleGCollection, Interelems.colInterPole) '把矩形异形柱加入返回的Collection中
            AddTwoCollection(PoleQCollection, Nothing, Interelems.colInterPole)
            If (arrRule.Contains(ColName.Pole)) Then
                Interelems.colInterPole = colPole
                Interelems.listInterRFQPole = colRFQPole
            End If

            If (arrRule.Contains(ColName.TWall)) Then
                Interelems.colInterTWall = colTwall
            End If
            If (arrRule.Contains(ColName.Girder)) Then
                Interelems.colInterGirder = colGirder
                Interelems.listInterRFQGirder = colRFQGirder
            End If
            If (arrRule.Contains(ColName.Board)) Then
                Interelems.colInterBoard = colFloor
            End If
            If (arrRule.Contains(ColName.StairsLanding)) Then
                Interelems.colInterStairsLanding = colStairsLanding
            End If
            If (arrRule.Contains(ColName.LJY)) Then
                LJYCollection = colLJYParam
                Interelems.colInterLJY = colLJY
            End If
            If (arrRule.Contains(ColName.YZZ)) Then
                Interelems.colInterYZZ = colYZZ
            End If
            If (arrRule.Contains(ColName.YZL)) Then
                Interelems.colInterYZL = colYZL
            End If
            ' Both yzqcy and yzn_eq copy into the same colInterYZQ, so with both rules present it
            ' holds elements from both sources.
            If (arrRule.Contains(ColName.yzqcy)) Then
                CopyCollection(colYZQ, Interelems.colInterYZQ)
            End If
            If (arrRule.Contains(ColName.yzn_eq)) Then
                CopyCollection(colYZNEQ, Interelems.colInterYZQ)
            End If
            If (arrRule.Contains(ColName.yzb)) Then
                Interelems.colInterYZB = colYZB
            End If
            If (arrRule.Contains(ColName.yzytb)) Then
                Interelems.colInterYZYTB = colYZYTB
                If (Interelems.colInterYZYTB IsNot Nothing AndAlso Interelems.colInterYZYTB.Count > 0) Then
                    FilterZM = True
                End If
            End If
            If (arrRule.Contains(ColName.yzktb)) Then
                Interelems.colInterYZKTB = colYZKTB
                If (Interelems.colInterYZKTB IsNot Nothing AndAlso Interelems.colInterYZKTB.Count > 0) Then
                    FilterZM = True
                End If
            End If
            If (arrRule.Contains(ColName.yzlt)) Then
                Interelems.colInterYZLT = colYZLT
                If (Interelems.colInterYZLT IsNot Nothing AndAlso Interelems.colInterYZLT.Count > 0) Then
                    FilterZM = True
                End If
            End If
        End If
        Dim polyDeducteElems As New Collection
        ' When zcHeight does not exceed cgHeight, or the area method is "不计算", calcResult is left
        ' untouched.
        If zcHeight > cgHeight AndAlso CGAreaMethod.mode <> "不计算" Then
            '判断构件底部标高是不是高于本层标高

            If Not IsUD(m_doc, curEle, CurGraphy) Then
                Dim CThigh, CTLow As Integer
                If IsHaveCTDownPiller(m_doc, m_app, curEle) = True Then
                    '有不连续搜索到的，其到成图是有问题的了。检查是否在相同底部成图。检查有没有构件信息，构件信息与图集有偏差。
                    CThigh = 0
                    CTLow = 0
                    Call MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, CThigh, CTLow)
                End If
                If isPoleAmountByHeight Then

                    calcResult.remark &= "柱子按层高" & CTDbl(zcHeight) & "计算<br>"
                End If

                '获取过滤后的内容
                GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
                ' addFloor stays 0 unless GetAddfloor, which receives it below, changes it; that
                ' value later scales the whole result.
                Dim addFloor As Integer = 0
                Dim polySolid As Solid = cursolid
                Dim polyFloorArr As FaceArray = curFaceArr
                If CGAreaMethod.mode = "按数量均分" Then
                    ' Revit works in feet, so the millimetre height zcDownHeight + CGCondition is
                    ' divided by 304.8; e.g. 3000 + 3600 = 6600 mm places an upward-facing plane
                    ' at about 21.65 ft.
                    Dim PolyCutFace As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    ' CutWithHalfSpace keeps the part of the solid on the plane's positive side,
                    ' here above the cut height, and the face array is rebuilt from that cut solid
                    ' for GetPoleSubArea.
                    polySolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, PolyCutFace)
                    polyFloorArr = GetPoleMoudle(polySolid)
                End If
                Dim polyRange As FaceArray = New FaceArray
                Dim GZArea As Double = 0
                For Each face As Autodesk.Revit.DB.Face In polySolid.Faces
                    ' The normal is sampled once at the face's parametric midpoint; only faces
                    ' with |Z| strictly between 0 and 0.99 are kept, so exactly vertical faces and
                    ' near-horizontal top and bottom faces are excluded.
                    Dim normal As XYZ = face.ComputeNormal(New UV(0.5, 0.5))
                    If normal.Z < 0.99 And normal.Z > 0 Then
                        polyRange.Append(face)
                    ElseIf normal.Z > -0.99 And normal.Z < 0 Then
                        polyRange.Append(face)
                    End If
                Next
                If polyRange IsNot Nothing Then
                    For Each face As Autodesk.Revit.DB.Face In polyRange
                        ' Face.Area is in square feet; multiplying by 304.8² gives square
                        ' millimetres, e.g. 1 ft² becomes 92903.04 mm².
                        GZArea += face.Area * 304.8 * 304.8
                    Next
                End If
                ' Dividing by 1000 twice turns mm² into m², e.g. 92903.04 mm² is about 0.0929 m².
                calcResult.formula &= "多线段转柱截面面积:" & CTDbl(GZArea / 1000 / 1000) & "平方<br>"
                calcResult.result += GZArea / 1000 / 1000
                If (ZJCCondition > 0) Then
                    ' CInt rounds zcHeight and CGCondition to the nearest integer (ties to even)
                    ' before GetAddfloor; when ZJCCondition is 0 or less this call is skipped and
                    ' addFloor remains 0.
                    calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(CGCondition), ZJCCondition, CGAddFloorMethod.mode, addFloor) & ";"

                    calcResult.characteristic = characteristic & ",增加层高=" & addFloor & ";"
                End If
                ' Deductions are measured against the possibly cut solid and its faces;
                ' polyDeducteElems goes in here and is later passed to GetDedectionsCheckContent.
                Dim interArea As PoleModuleInfo = GetPoleSubArea(polySolid, polyFloorArr, True, Interelems, polyDeducteElems, countitem)

                calcResult.formula &= "智膜:" & CTDbl(interArea.InterYZZModule) & "平方+智丁:" & CTDbl(interArea.InterYZLModule) & ",智强胶:" & CTDbl(interArea.InterYZQModule) & ",内外腻子:" & CTDbl(interArea.InterYZNEQModule) & ",增面层:" & CTDbl(interArea.InterYZBModule) & ",遇水面层:" & CTDbl(interArea.InterYZYTBModule) & ",酸碱面层:" & CTDbl(interArea.InterYZKTBModule) & ",乐涂面层:" & CTDbl(interArea.InterYZLTModule) & ",面踢脚:" & CTDbl(interArea.InterMTJModule) & "平方+踢脚线:" & CTDbl(interArea.InterDLJCModule) & "平方+智丁:" & CTDbl(interArea.InterZDModule) & ",连接胶:" & CTDbl(interArea.InterJSJModule) & ",基础类:" & CTDbl(interArea.InterJCLModule) & "平方+腿线:" & CTDbl(interArea.InterTXJCModule) & ",设备基础:" & CTDbl(interArea.InterSBJCModule) & "平方+智膜:" & CTDbl(interArea.InterZMModule) & "平方+柱:" & CTDbl(interArea.InterPoleModule) & ",墙:" & CTDbl(interArea.InterTWallModule) & ",梁:" & CTDbl(interArea.InterGirderModule) & ",正方形的梁:" & CTDbl(interArea.InterRFQGirderModule) & ",面层:" & CTDbl(interArea.InterBoardModule) & ",楼梯休息平台:" & CTDbl(interArea.InterStairsLandingModule) & ",门窗洞:" & CTDbl(interArea.InterMCDModule) & ",量家园:" & CTDbl(interArea.InterLJYModule)
                ' The same 24 deduction terms written into the formula above are subtracted here;
                ' a new category must be added to both lists to keep the text and the number
                ' consistent.
                calcResult.result -= (interArea.InterYZZModule + interArea.InterYZLModule + interArea.InterYZQModule + interArea.InterYZNEQModule + interArea.InterYZBModule + interArea.InterYZYTBModule + interArea.InterYZKTBModule + interArea.InterMTJModule + interArea.InterDLJCModule + interArea.InterZDModule + interArea.InterJSJModule + interArea.InterJCLModule + interArea.InterTXJCModule + interArea.InterSBJCModule + interArea.InterZMModule + interArea.InterYZLTModule + interArea.InterPoleModule + interArea.InterTWallModule + interArea.InterGirderModule + interArea.InterRFQGirderModule + interArea.InterBoardModule + interArea.InterStairsLandingModule + interArea.InterMCDModule + interArea.InterLJYModule)
                ' The split is chosen by CGSplitMethod, independent of CGAreaMethod, which chose
                ' the cut; e.g. a net 0.5 with addFloor 3 becomes 1.5, and with addFloor still 0
                ' the result becomes 0.
                If CGSplitMethod.mode = "按数量均分" Then
                    calcResult.formula = "每个" & calcResult.formula & "*根数" & CStr(addFloor)
                    calcResult.result *= addFloor
                End If

                ' The original curFaceArr is passed here, not the cut face array used for the
                ' area.
                GetDedectionsCheckContent(curFaceArr, polyDeducteElems, MemoryProperDataClass.CurType, countitem, calcResult)

                Exit Sub
            Else
                ' This branch overwrites the formula and result instead of appending: it starts
                ' from the centre-line length (e.g. len 2400 gives 2.4), then CalcPoleCGModule
                ' receives every gathered group, FilterZM, LJYCollection and the three method
                ' modes to finish the calculation.
                calcResult.formula = "计算中心线长度:" & CTDbl(len / 1000)
                calcResult.result = len / 1000
                CalcPoleCGModule(curEle, cursolid, curFaceArr, True, FilterZM, cgHeight, mbGirderCondition, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, Interelems, LJYCollection, countitem, calcResult, polyDeducteElems, characteristic)
            End If
        End If
    End Sub

End Class
