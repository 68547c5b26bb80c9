' Works out the fill formula and the quantities a host solid must give up where other structural
' elements overlap it. GetSubVol and GetDCAndZMSubVol pass each group of overlapping elements to
' GetIntersectVolume, scale each result down by 10^9, and store the results in one
' VolumeModuleInfo. Elements that fail in any group are reported once through AddErrorInfo against
' the class-level curEle. GetIntersectModuleNotTangent instead removes the groups from the host
' solid one after another, so an overlap is not counted twice. It then measures the faces of each
' overlap that lie on a given planar face and converts them from square feet to square metres.
' Fields a method does not set keep whatever default VolumeModuleInfo gives them.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CptLib

Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports TJReportData
Imports CalcModuleLib
Partial Public Class BasicClass
    Inherits BaseGraphy
    ''' <param name="tfVol">填方量</param>
    ''' <param name="httVol">回填土体量</param>
    ''' <param name="hsxs">回填系数</param>
    ''' <param name="calcResult">计算数据对象</param>
    Protected Sub CalcTFWY(tfVol As Double, httVol As Double, hsxs As Double, ByRef calcResult As CalcResult)
        ' The display text follows the arithmetic on the next line, with each operand formatted by
        ' CTDbl, so the shown formula and the stored result stay in step.
        calcResult.formula = "（" & CTDbl(tfVol) & "-" & CTDbl(httVol) & "）/ " & CTDbl(hsxs)
        ' This is Double division, so an hsxs of 0 gives Infinity or NaN rather than an exception.
        ' For example, tfVol 10, httVol 4 and hsxs 1.5 give (10 - 4) / 1.5 = 4.
        calcResult.result = (tfVol - httVol) / hsxs
    End Sub

    ''' <summary>
    ''' 获取对应的各部分体积信息，用于计算中计算扣减工程量
    ''' </summary>
    ''' <param name="curSolid">最基础的Solid</param>
    ''' <param name="colInterZJ"></param>
    ''' <param name="colInterMTJ"></param>
    ''' <param name="colInterDLJC"></param>
    ''' <param name="colInterJSJ"></param>
    ''' <param name="colInterJCL"></param>
    ''' <param name="colInterTXJC"></param>
    ''' <param name="colInterDc"></param>
    ''' <param name="colInterZM"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 创建：2018-7-11 ;修改：2018-10-23 添加了连梁相关信息
    ''' </remarks>
    Public Function GetSubVol(curSolid As Solid,
                    colInterZJ As Collection,
                    colInterMTJ As Collection,
                    colInterDLJC As Collection,
                    colInterJSJ As Collection,
                    colInterJCL As Collection,
                    colInterTXJC As Collection,
                    colInterKJZ As Collection,
                    colInterQZ As Collection,
                    colInterGirder As Collection,
                    colInterLL As Collection,
                    colInterTQ As Collection,
                    colInterXJB As Collection,
                    colInterDc As Collection,
                    colInterZM As Collection,
                    colInterHJD As Collection,
                    ByRef col3DCheckId As Collection,
                    CalcItem As String) As VolumeModuleInfo
        ' This empty object is what both early exits return, so callers always get a
        ' VolumeModuleInfo and never Nothing.
        Dim tmpVolumeModuleInfo As New VolumeModuleInfo
        If curSolid Is Nothing Then
            GetSubVol = tmpVolumeModuleInfo
            Exit Function
        End If
        ' All fifteen groups are tested. Only when every one is Nothing or empty does the method
        ' return without any geometry work, and then AddErrorInfo is not called either.
        If (colInterMTJ Is Nothing OrElse colInterMTJ.Count = 0) AndAlso
                  (colInterDLJC Is Nothing OrElse colInterDLJC.Count = 0) AndAlso
                      (colInterJSJ Is Nothing OrElse colInterJSJ.Count = 0) AndAlso
                          (colInterJCL Is Nothing OrElse colInterJCL.Count = 0) AndAlso
                              (colInterTXJC Is Nothing OrElse colInterTXJC.Count = 0) AndAlso
                                  (colInterDc Is Nothing OrElse colInterDc.Count = 0) AndAlso
                                      (colInterKJZ Is Nothing OrElse colInterKJZ.Count = 0) AndAlso
                                          (colInterQZ Is Nothing OrElse colInterQZ.Count = 0) AndAlso
                                              (colInterGirder Is Nothing OrElse colInterGirder.Count = 0) AndAlso
                                                  (colInterLL Is Nothing OrElse colInterLL.Count = 0) AndAlso
                                                       (colInterTQ Is Nothing OrElse colInterTQ.Count = 0) AndAlso
                                                        (colInterXJB Is Nothing OrElse colInterXJB.Count = 0) AndAlso
                                                        (colInterZM Is Nothing OrElse colInterZM.Count = 0) AndAlso
                                                          (colInterZJ Is Nothing OrElse colInterZJ.Count = 0) AndAlso
                                                          (colInterHJD Is Nothing OrElse colInterHJD.Count = 0) Then
            GetSubVol = tmpVolumeModuleInfo
            Exit Function
        End If
        ' One error collection is shared by every group below, so a single AddErrorInfo call
        ' reports all failures together. That call uses curEle, which is class state rather than a
        ' parameter, so it must already refer to the host element before this method runs.
        Dim tmpErrEles As New Collection
        With tmpVolumeModuleInfo
            ' Each raw volume is divided by 1000 three times, a factor of 10^9, so a raw
            ' 2,500,000,000 becomes 2.5. col3DCheckId is passed ByRef through every call, so
            ' whatever the helpers record in it builds up across all groups.
            .interZJVol = GetIntersectVolume(colInterZJ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            ' Only the HJD group goes through GetIntersectVolumeHJD. All the other groups use
            ' GetIntersectVolume with the same arguments.
            .interHJDVol = GetIntersectVolumeHJD(colInterHJD, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interMtjVol = GetIntersectVolume(colInterMTJ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interDlctVol = GetIntersectVolume(colInterDLJC, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interJsjVol = GetIntersectVolume(colInterJSJ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interJCLVol = GetIntersectVolume(colInterJCL, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interTXJCVol = GetIntersectVolume(colInterTXJC, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interKJZVol = GetIntersectVolume(colInterKJZ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interQZVol = GetIntersectVolume(colInterQZ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interGirderVol = GetIntersectVolume(colInterGirder, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interLLVol = GetIntersectVolume(colInterLL, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interTQVol = GetIntersectVolume(colInterTQ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interXJBVol = GetIntersectVolume(colInterXJB, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interDcVol = GetIntersectVolume(colInterDc, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            ' interZDVol, interPoleVol and interDGVol are not set here. Only GetDCAndZMSubVol
            ' fills them, so after this method they keep their defaults.
            .interZMVol = GetIntersectVolume(colInterZM, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
        End With
        '记录异常构建
        AddErrorInfo(curEle, tmpErrEles, CalcItem)
        ' The result is returned even when some groups reported errors. Failed elements affect
        ' only the error record, not whether a value comes back.
        GetSubVol = tmpVolumeModuleInfo
    End Function

    ''' <summary>
    ''' 根据FoundationInterElem获取对应的各部分体积信息，用于计算中计算扣减工程量
    ''' </summary>
    ''' <param name="curSolid">最基础的Solid</param>
    ''' <param name="foundationInterElem"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <param name="CalcItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDCAndZMSubVol(curSolid As Solid,
                    foundationInterElem As FoundationInterElem,
                    ByRef col3DCheckId As Collection,
                    CalcItem As String) As VolumeModuleInfo
        Dim tmpVolumeModuleInfo As New VolumeModuleInfo
        ' Unlike GetSubVol, there is no all-groups-empty shortcut here. Empty or Nothing groups go
        ' straight to GetIntersectVolume, and its handling of them decides the stored value.
        If curSolid Is Nothing OrElse foundationInterElem Is Nothing Then
            GetDCAndZMSubVol = tmpVolumeModuleInfo
            Exit Function
        End If
        ' tmpColMtj starts as Nothing and is handed to AddTwoCollection together with the Mtj and
        ' slab-edge groups. Its contents after that call are what feeds interMtjVol.
        Dim tmpColMtj As Collection = Nothing
        AddTwoCollection(foundationInterElem.colInterMtj, foundationInterElem.colInterSlabEdge, tmpColMtj)
        ' As in GetSubVol, one error collection gathers failures from every group. It is reported
        ' once against curEle after all volumes are taken.
        Dim tmpErrEles As New Collection
        With tmpVolumeModuleInfo
            ' Every volume is scaled down by 10^9 in the same way as in GetSubVol, so values from
            ' the two methods are on the same scale and can be compared.
            .interZJVol = GetIntersectVolume(foundationInterElem.colInterZJ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interHJDVol = GetIntersectVolume(foundationInterElem.colInterDBHJD, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interMtjVol = GetIntersectVolume(tmpColMtj, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interDlctVol = GetIntersectVolume(foundationInterElem.colInterDLJC, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            ' The ZD, Pole and DG volumes are the fields this method sets that GetSubVol does not.
            .interZDVol = GetIntersectVolume(foundationInterElem.colInterZD, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interPoleVol = GetIntersectVolume(foundationInterElem.colInterPole, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interJsjVol = GetIntersectVolume(foundationInterElem.colInterJSJ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interJCLVol = GetIntersectVolume(foundationInterElem.colInterJCL, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interTXJCVol = GetIntersectVolume(foundationInterElem.colInterTXJC, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interKJZVol = GetIntersectVolume(foundationInterElem.colInterKJZ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interQZVol = GetIntersectVolume(foundationInterElem.colInterQZ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interGirderVol = GetIntersectVolume(foundationInterElem.colInterGirder, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interLLVol = GetIntersectVolume(foundationInterElem.colInterLL, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interTQVol = GetIntersectVolume(foundationInterElem.colInterTQ, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interXJBVol = GetIntersectVolume(foundationInterElem.colInterXJB, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interDGVol = GetIntersectVolume(foundationInterElem.colInterDG, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            ' The DC1 and ZM1 groups of foundationInterElem feed interDcVol and interZMVol. No
            ' other group feeds those two fields.
            .interDcVol = GetIntersectVolume(foundationInterElem.colInterDC1, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
            .interZMVol = GetIntersectVolume(foundationInterElem.colInterZM1, curSolid, tmpErrEles, col3DCheckId, False) / 1000 / 1000 / 1000
        End With
        '记录异常构建
        AddErrorInfo(curEle, tmpErrEles, CalcItem)
        GetDCAndZMSubVol = tmpVolumeModuleInfo
    End Function

    ''' <summary>
    ''' 计算所给实体集合与另一实体的相交体积对应的面层
    ''' </summary>
    ''' <param name="colInterZJ"></param>
    ''' <param name="colInterMTJ"></param>
    ''' <param name="colInterDLJC"></param>
    ''' <param name="colInterJSJ"></param>
    ''' <param name="colInterJCl"></param>
    ''' <param name="colInterTXJC"></param>
    ''' <param name="colInterDc"></param>
    ''' <param name="colInterZM"></param>
    ''' <param name="curFace"></param>
    ''' <param name="curSolid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIntersectModuleNotTangent(curSolid As Solid,
                                                 curFace As Face,
                                                 colInterZJ As Collection,
                                                 colInterMTJ As Collection,
                                                 colInterDLJC As Collection,
                                                 colInterJSJ As Collection,
                                                 colInterJCl As Collection,
                                                 colInterTXJC As Collection,
                                                 colInterDc As Collection,
                                                 colInterZM As Collection) As VolumeModuleInfo
        ' Both early exits return this empty object, so a missing solid or face gives default
        ' module values rather than Nothing.
        Dim tmpVolumeModuleInfo As New VolumeModuleInfo
        '无法对象所有的相交体积对象
        If curSolid Is Nothing OrElse curFace Is Nothing Then
            GetIntersectModuleNotTangent = tmpVolumeModuleInfo
            Exit Function
        End If
        '如果传入了对应的面集合为空则不进行处理直接进行下个处理
        If (colInterMTJ Is Nothing OrElse colInterMTJ.Count = 0) AndAlso
                (colInterDLJC Is Nothing OrElse colInterDLJC.Count = 0) AndAlso
                                    (colInterJSJ Is Nothing OrElse colInterJSJ.Count = 0) AndAlso
                                        (colInterJCl Is Nothing OrElse colInterJCl.Count = 0) AndAlso
                                            (colInterTXJC Is Nothing OrElse colInterTXJC.Count = 0) AndAlso
                                                (colInterDc Is Nothing OrElse colInterDc.Count = 0) AndAlso
                                                        (colInterZJ Is Nothing OrElse colInterZJ.Count = 0) AndAlso
                                                (colInterZM Is Nothing OrElse colInterZM.Count = 0) Then
            GetIntersectModuleNotTangent = tmpVolumeModuleInfo
            Exit Function
        End If
        Dim totalArea As Double = curFace.Area
        ' reduceCurve holds what is left of the host solid as each group is taken away in turn:
        ' ZJ, MTJ, DLJC, JSJ, JCL, TXJC, DC, then ZM. An overlap already given to an earlier group
        ' is therefore not measured again by a later one. Changing this order changes which group
        ' an overlap is credited to.
        Dim reduceCurve = curSolid

        Dim intersectZJ As Solid = Nothing
        '将柱构件合并
        If (Not colInterZJ Is Nothing) AndAlso (colInterZJ.Count > 0) Then
            ' Collection is 1-based, so colInterZJ(1) is the first element. It is joined with the
            ' whole group into one solid. If that join returns Nothing, the group is skipped and
            ' intersectZJ stays Nothing.
            Dim tmp3Dz As Solid = Intersect.GetUnionSolid(colInterZJ(1), colInterZJ)
            If Not tmp3Dz Is Nothing Then
                intersectZJ = Intersect.GetIntersectSolid(reduceCurve, tmp3Dz)
                ' The overlap is cut out of the remaining host so later groups only see the rest.
                ' If the difference returns Nothing, reduceCurve is left unchanged, and the next
                ' group may measure that same region again.
                Dim resultSolidCur As Solid = Intersect.GetDifferenceSolid(reduceCurve, tmp3Dz)
                If Not resultSolidCur Is Nothing Then
                    reduceCurve = resultSolidCur
                End If
            End If
        End If

        Dim intersectMTJ As Solid = Nothing
        If Not (colInterMTJ Is Nothing) AndAlso colInterMTJ.Count > 0 Then
            ' Same pattern as the ZJ block: join the group, take its overlap with what is left of
            ' the host, then cut that overlap away before the next group.
            Dim tmp3Dmtj As Solid = Intersect.GetUnionSolid(colInterMTJ(1), colInterMTJ)
            If Not tmp3Dmtj Is Nothing Then
                intersectMTJ = Intersect.GetIntersectSolid(reduceCurve, tmp3Dmtj)
                Dim resultSolidCur As Solid = Intersect.GetDifferenceSolid(reduceCurve, tmp3Dmtj)
                If Not resultSolidCur Is Nothing Then
                    reduceCurve = resultSolidCur
                End If
            End If
        End If

        Dim intersectDLJC As Solid = Nothing
        If Not (colInterDLJC Is Nothing) AndAlso colInterDLJC.Count > 0 Then
            ' The DLJC block repeats the join, overlap and cut steps, so only the part not already
            ' taken by ZJ or MTJ is credited here.
            Dim tmp3Dz As Solid = Intersect.GetUnionSolid(colInterDLJC(1), colInterDLJC)
            If Not tmp3Dz Is Nothing Then
                intersectDLJC = Intersect.GetIntersectSolid(reduceCurve, tmp3Dz)
                Dim resultSolidCur As Solid = Intersect.GetDifferenceSolid(reduceCurve, tmp3Dz)
                If Not resultSolidCur Is Nothing Then
                    reduceCurve = resultSolidCur
                End If
            End If
        End If

        Dim intersectJSJ As Solid = Nothing
        If Not (colInterJSJ Is Nothing) AndAlso colInterJSJ.Count > 0 Then
            ' JSJ is the fourth group taken away. Its overlap is measured against the host after
            ' ZJ, MTJ and DLJC have been removed.
            Dim tmp3Djsj As Solid = Intersect.GetUnionSolid(colInterJSJ(1), colInterJSJ)
            If Not tmp3Djsj Is Nothing Then
                intersectJSJ = Intersect.GetIntersectSolid(reduceCurve, tmp3Djsj)
                Dim resultSolidCur As Solid = Intersect.GetDifferenceSolid(reduceCurve, tmp3Djsj)
                If Not resultSolidCur Is Nothing Then
                    reduceCurve = resultSolidCur
                End If
            End If
        End If

        Dim intersectJCL As Solid = Nothing
        If Not (colInterJCl Is Nothing) AndAlso colInterJCl.Count > 0 Then
            ' The JCL group follows the same pattern. A failed join leaves intersectJCL as
            ' Nothing, and interJCLModule is then not set.
            Dim tmp3DJCL As Solid = Intersect.GetUnionSolid(colInterJCl(1), colInterJCl)
            If Not tmp3DJCL Is Nothing Then
                intersectJCL = Intersect.GetIntersectSolid(reduceCurve, tmp3DJCL)
                Dim resultSolidCur As Solid = Intersect.GetDifferenceSolid(reduceCurve, tmp3DJCL)
                If Not resultSolidCur Is Nothing Then
                    reduceCurve = resultSolidCur
                End If
            End If
        End If
        Dim intersectTXJC As Solid = Nothing
        If Not colInterTXJC Is Nothing AndAlso colInterTXJC.Count > 0 Then
            ' TXJC follows the same pattern. A failed difference keeps the previous remaining
            ' solid rather than clearing it.
            Dim tmp3Dtxjc As Solid = Intersect.GetUnionSolid(colInterTXJC(1), colInterTXJC)
            If Not tmp3Dtxjc Is Nothing Then
                intersectTXJC = Intersect.GetIntersectSolid(reduceCurve, tmp3Dtxjc)
                Dim resultSolidCur As Solid = Intersect.GetDifferenceSolid(reduceCurve, tmp3Dtxjc)
                If Not resultSolidCur Is Nothing Then
                    reduceCurve = resultSolidCur
                End If
            End If
        End If

        Dim intersectDC As Solid = Nothing
        If Not colInterDc Is Nothing AndAlso colInterDc.Count > 0 Then
            ' DC follows the same pattern and is the last group whose overlap is cut from the
            ' remaining host.
            Dim tmp3Ddc As Solid = Intersect.GetUnionSolid(colInterDc(1), colInterDc)
            If Not tmp3Ddc Is Nothing Then
                intersectDC = Intersect.GetIntersectSolid(reduceCurve, tmp3Ddc)
                Dim resultSolidCur As Solid = Intersect.GetDifferenceSolid(reduceCurve, tmp3Ddc)
                If Not resultSolidCur Is Nothing Then
                    reduceCurve = resultSolidCur
                End If
            End If
        End If

        Dim intersectZM As Solid = Nothing
        If Not colInterZM Is Nothing AndAlso colInterZM.Count > 0 Then
            Dim tmp3Dzm As Solid = Intersect.GetUnionSolid(colInterZM(1), colInterZM)
            If Not tmp3Dzm Is Nothing Then
                ' ZM comes last, so only its overlap is taken. No difference is needed because no
                ' later group reads reduceCurve.
                intersectZM = Intersect.GetIntersectSolid(reduceCurve, tmp3Dzm)
            End If
        End If

        '获取柱相关子项信息
        Dim faceArea As Double = 0
        ' CType to PlanarFace throws InvalidCastException when curFace is not planar, so callers
        ' must pass a planar face. An intersect solid that stayed Nothing still reaches
        ' GetNeedDedctionFace, and the Nothing and Size checks below handle an empty answer.
        Dim tmpFacesZJ As FaceArray = GetNeedDedctionFace(CType(curFace, PlanarFace), intersectZJ, True)
        If Not tmpFacesZJ Is Nothing AndAlso tmpFacesZJ.Size > 0 Then
            For Each tmpFace In tmpFacesZJ
                faceArea += CType(tmpFace, Face).Area
            Next
            ' Revit reports areas in square feet, and 0.3048 squared is 0.09290304. So faces
            ' totalling 10 sq ft store 0.929 m².
            tmpVolumeModuleInfo.interZJModule = faceArea * 0.3048 * 0.3048
        End If

        ' faceArea must be reset before each group. Without the reset, the previous group's area
        ' would be added into this group's module value.
        faceArea = 0
        Dim tmpFacesMTJ As FaceArray = GetNeedDedctionFace(CType(curFace, PlanarFace), intersectMTJ, True)
        If Not tmpFacesMTJ Is Nothing AndAlso tmpFacesMTJ.Size > 0 Then
            For Each tmpFace In tmpFacesMTJ
                faceArea += CType(tmpFace, Face).Area
            Next
            ' As with ZJ, the module is written only when at least one face came back. Otherwise
            ' interMtjModule keeps its default.
            tmpVolumeModuleInfo.interMtjModule = faceArea * 0.3048 * 0.3048
        End If

        ' The same reset, sum and convert steps follow for each remaining group, each reading the
        ' overlap solid worked out for it above.
        faceArea = 0
        Dim tmpFacesDLJC As FaceArray = GetNeedDedctionFace(CType(curFace, PlanarFace), intersectDLJC, True)
        If Not tmpFacesDLJC Is Nothing AndAlso tmpFacesDLJC.Size > 0 Then
            For Each tmpFace In tmpFacesDLJC
                faceArea += CType(tmpFace, Face).Area
            Next
            tmpVolumeModuleInfo.interDlctModule = faceArea * 0.3048 * 0.3048
        End If

        faceArea = 0
        Dim tmpFacesJSJ As FaceArray = GetNeedDedctionFace(CType(curFace, PlanarFace), intersectJSJ, True)
        If Not tmpFacesJSJ Is Nothing AndAlso tmpFacesJSJ.Size > 0 Then
            For Each tmpFace In tmpFacesJSJ
                faceArea += CType(tmpFace, Face).Area
            Next
            tmpVolumeModuleInfo.interJsjModule = faceArea * 0.3048 * 0.3048
        End If
        faceArea = 0
        ' The JCL faces are taken from the overlap that was left after the four earlier groups
        ' were removed.
        Dim tmpFacesJCL As FaceArray = GetNeedDedctionFace(CType(curFace, PlanarFace), intersectJCL, True)
        If Not tmpFacesJCL Is Nothing AndAlso tmpFacesJCL.Size > 0 Then
            For Each tmpFace In tmpFacesJCL
                faceArea += CType(tmpFace, Face).Area
            Next
            tmpVolumeModuleInfo.interJCLModule = faceArea * 0.3048 * 0.3048
        End If

        faceArea = 0
        Dim tmpFacesTXJC As FaceArray = GetNeedDedctionFace(CType(curFace, PlanarFace), intersectTXJC, True)
        If Not tmpFacesTXJC Is Nothing AndAlso tmpFacesTXJC.Size > 0 Then
            For Each tmpFace In tmpFacesTXJC
                faceArea += CType(tmpFace, Face).Area
            Next
            tmpVolumeModuleInfo.interTXJCModule = faceArea * 0.3048 * 0.3048
        End If

        faceArea = 0
        ' The DC faces come from the overlap that was measured before DC was cut from the host.
        Dim tmpFacesDc As FaceArray = GetNeedDedctionFace(CType(curFace, PlanarFace), intersectDC, True)
        If Not tmpFacesDc Is Nothing AndAlso tmpFacesDc.Size > 0 Then
            For Each tmpFace In tmpFacesDc
                faceArea += CType(tmpFace, Face).Area
            Next
            tmpVolumeModuleInfo.interDcModule = faceArea * 0.3048 * 0.3048
        End If

        faceArea = 0
        ' ZM uses the overlap taken after all seven earlier groups were removed, so its faces
        ' exclude any region already credited to them.
        Dim tmpFacesZM As FaceArray = GetNeedDedctionFace(CType(curFace, PlanarFace), intersectZM, True)
        If Not tmpFacesZM Is Nothing AndAlso tmpFacesZM.Size > 0 Then
            For Each tmpFace In tmpFacesZM
                faceArea += CType(tmpFace, Face).Area
            Next
            tmpVolumeModuleInfo.interZMModule = faceArea * 0.3048 * 0.3048
        End If

        ' Groups whose intersect solid was Nothing, or that produced no faces, leave their module
        ' field at its default.
        GetIntersectModuleNotTangent = tmpVolumeModuleInfo
    End Function

End Class
