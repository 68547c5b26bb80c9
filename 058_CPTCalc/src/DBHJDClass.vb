' Computes quantity results for one selected door-opening element, curEle, which may be a Revit
' Group, a FilledRegion detail, a DirectShape, or a family instance whose host is classified as
' CensusStr.门头线 or CensusStr.基础圈梁. Calc runs the steps in a fixed order: SetPosValue, then
' InitIntersectComponent recreates the shared colMtj/colJCL/colTXJC/colDLJC/colSlabEdge
' collections, then GetAllDBHJDInterElems fills them from elements that meet curEle's bounding
' box, then CalcDBHJD runs. CalcDBHJD works out same-level hosts, module faces, group data and a
' joint length once. For each count item of CurType it then calls one of the Calc* volume, area or
' length methods, which write CalcResult objects into two keyed collections that are handed to the
' base result helpers. Revit solids are in feet, so volumes and face areas are scaled by powers of
' 0.3048 (or by 304.8 and then divided by powers of 1000) into m³ and m². Lengths and areas of 2D
' graphics are divided by 1000 or 1000².
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports RevitLib.CalcGeometry2D
Imports RevitLib.CalcGeometry3D
Imports RevitLib.RevitDBOClass

''' <summary>
''' Members used below but not declared here, such as curEle, CurGraphy, CurType, m_doc, m_app,
''' isQDDERule and the colMtj/colJCL/colTXJC/colDLJC/colSlabEdge collections, come from BasicClass
''' or the imported modules. The public Calc* methods read collections that Calc rebuilds, so their
''' results depend on Calc having run for the current curEle.
''' </summary>
Public Class DBHJDClass
    Inherits BasicClass

    Public Shared MFno As Integer = 708  '模份号 三个一样
    Public Shared MidFno As Integer = 707 '中分隔缝

    ''' <summary>
    ''' Set by Calc to the midpoint of CurGraphy's begin and end points, with each coordinate
    ''' rounded to a whole number by CInt.
    ''' </summary>
    Private CenPt As New CadLib.PointDouble '电梯门洞基线中部点

    ''' <summary>
    ''' Lists the same four classification strings that GetAllDBHJDInterElems uses to sort
    ''' intersecting elements into colMtj, colDLJC, colTXJC and colJCL.
    ''' </summary>
    Public Shared NeedSubClassNames As String() = {CensusStr.门头线, CensusStr.端头柱, CensusStr.填心角柱, CensusStr.基础圈梁}

    ''' <summary>
    ''' Holds two parallel groups of fields: mtj* for the element classified CensusStr.门头线 and jcl*
    ''' for the one classified CensusStr.基础圈梁. Both GetHJDProperty overloads fill it through GetTQD
    ''' and IsMs. Fields that no matching element reaches keep their defaults (0, False, Nothing).
    ''' CalcDBHJD passes one group or the other to AddTQDCharacteristic and AddTQDRemark.
    ''' </summary>
    Private Class HJDProperty
        Public mtjTQD As Integer           '门头线的挑檐度
        Public mtjMsx As Boolean            '门头线是否有滴水线
        Public mtjHNTType As String         '门头线的混凝土强度，及其计算防水面积
        Public mtjKSDJ As Integer           '门头线的口水洞距
        Public jclTQD As Integer           '基础梁的挑檐度
        Public jclMsx As Boolean            '基础梁是否有滴水线
        Public jclHNTType As String         '基础梁的混凝土强度，及其计算防水面积
        Public jclKSDJ As Integer           '基础梁的口水洞距
    End Class

    ''' <summary>
    ''' 电梯门洞汇总计算体积
    ''' </summary>
    ''' <param name="hjdElem">电梯门洞本身图元</param>
    ''' <param name="mtjHjd">电梯门洞上的门头线图元，可为空</param>
    ''' <param name="colHostMtj">已按层计算，电梯门洞同层的门头线</param>
    ''' <param name="isGroup">电梯门洞是否组合构件，</param>
    ''' <param name="groupHjdVmInfo">电梯门洞组合体积模数</param>
    ''' <param name="arrRule">自定义规范，含多条用|隔开的规范</param>
    ''' <param name="calcResult">分析结果，作为引用类型返回</param>
    ''' <remarks></remarks>
    Public Sub CalcMtjHjdVol(hjdElem As Autodesk.Revit.DB.Element, mtjHjd As Autodesk.Revit.DB.Element, colHostMtj As Collection,
                           isGroup As Boolean, groupHjdVmInfo As VolumeModuleInfo, arrRule As ArrayList,
                            ByRef calcResult As CalcResult, countItem As String)

        ' Nothing in this method adds to this collection, so GetDedectionsCheckContent at the end
        ' receives it empty.
        Dim colCross3DCheckId As New Collection '3D 模式碰撞的Id
        Dim colMtjRule As Collection = Nothing
        Dim colJclRule As Collection = Nothing
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim str0 As String = censusStr.门洞圈定范围
            If arrRule.Contains(str0) Then
                colMtjRule = colMtj
            End If
            If arrRule.Contains(censusStr.装修地面) OrElse arrRule.Contains(censusStr.装修底面) Then
                colJclRule = colTXJC
            End If
        End If

        ' A Group already had its combined volume computed once in CalcDBHJD by
        ' GetHjdVolumeAndModuleInGroup. This branch copies interMtjVol into the result and ignores
        ' colHostMtj and the rule list.
        If isGroup Then
            '电梯门洞组合体积模数
            calcResult.formula = "体积：" & CTDbl(groupHjdVmInfo.interMtjVol)
            calcResult.result = groupHjdVmInfo.interMtjVol
        Else
            ' A FilledRegion has no solid of its own. For each same-level element in colHostMtj,
            ' the region is extruded between that element's heights and clipped by the element's
            ' solid, and the volumes are summed. An empty colHostMtj leaves calcResult as the
            ' caller passed it.
            If TypeOf hjdElem Is Autodesk.Revit.DB.FilledRegion Then
                '门洞是详图

                '分层处理，处理详图与门头线碰撞
                If colHostMtj.Count > 0 Then
                    For Each mbcElem As Autodesk.Revit.DB.Element In colHostMtj
                        ' The element's solids at Fine detail are merged into one. An element that
                        ' yields no solid adds nothing to the total.
                        Dim mbcUnionSolid As Autodesk.Revit.DB.Solid = Intersect.GetUnionSolid(GetSolids(mbcElem, False, ViewDetailLevel.Fine))
                        If mbcUnionSolid Is Nothing Then Continue For

                        Dim udHeight As Double = 0 : Dim absHeight As Double = 0
                        ' GetBoardAbsoluteUDHeight fills two heights that are divided by 304.8 on
                        ' the next line, turning millimetres into Revit's feet before GetHJDSolid
                        ' extrudes the detail between them.
                        GetBoardAbsoluteUDHeight(m_doc, mbcElem, udHeight, absHeight)
                        '得到详图洞门拉伸体
                        Dim hjdSolid As Autodesk.Revit.DB.Solid = GetHJDSolid(hjdElem, udHeight / 304.8, absHeight / 304.8)
                        ' Only the part of the extruded detail that lies inside this element
                        ' counts. A Nothing result means no overlap on this level, and the element
                        ' is skipped.
                        hjdSolid = Intersect.GetIntersectSolid(hjdSolid, mbcUnionSolid)
                        If hjdSolid Is Nothing Then Continue For

                        ' Solid.Volume is in cubic feet; multiplying by 304.8³ gives mm³, and the
                        ' division by 1000³ below gives m³. For example, 1 ft³ becomes
                        ' 28,316,846.6 mm³, which is 0.0283 m³.
                        Dim vol As Double = hjdSolid.Volume * 304.8 * 304.8 * 304.8

                        '各个楼层的门洞体积
                        calcResult.formula += ("＋" & mbcElem.Name & ("体积:" & CTDbl(vol / 1000 / 1000 / 1000) & "m3"))
                        calcResult.result += (vol / 1000 / 1000 / 1000)
                    Next

                    ' Removes only the leading full-width plus that the first loop pass added, so
                    ' the formula starts with the first element's name. An empty formula is left
                    ' as it is.
                    If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = "＋" Then
                        calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
                    End If
                End If

            Else
                '门头线单独一个构件，两个图元相交，但是门头线在墙外，不需要再计算，此时应该予的排除。
                If mtjHjd Is Nothing Then Exit Sub
                ' This branch is reached only when mtjHjd is not Nothing; the Exit Sub above also
                ' skips the deduction step at the end. Only a family instance whose host is
                ' classified CensusStr.门头线 is measured here.
                If IsMtjHjd(m_doc, mtjHjd) Then
                    Dim mtjHjdSolid As Autodesk.Revit.DB.Solid = ExtraSolid(mtjHjd)
                    ' The whole solid of mtjHjd is intersected with the union of every element in
                    ' colMtj (all intersecting ones, not only same-level ones), and the overlap
                    ' volume in m³ becomes the result.
                    Dim 门头线门洞数值 As VolumeModuleInfo = GetMtjHjdSubVol(mtjHjdSolid, colMtj)
                    calcResult.formula = "体积：" & CTDbl(门头线门洞数值.interMtjVol)
                    calcResult.result = 门头线门洞数值.interMtjVol
                End If
            End If

        End If

        '获取扣减工程量
        GetDedectionsCheckContent(curEle, colCross3DCheckId, CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 基础圈梁门洞体积计算
    ''' </summary>
    ''' <param name="hjdElem">hjdElem 基础圈梁的门洞</param>
    ''' <param name="colHostJCL">已按层计算，电梯门洞同层的基础圈梁构件</param>
    ''' <param name="mtjHjd">基础圈梁的门洞图元</param>
    ''' <param name="isGroup">门洞如果是组合组件的话，直接取组合组件的体积数据；否则计算单个组件的体积数据</param>
    ''' <param name="groupHjdVmInfo">计算的组合组件体积数据</param>
    ''' <param name="arrRule">分析用户定义规范名称的数组</param>
    ''' <param name="calcResult">结果计算结果</param>
    ''' <remarks></remarks>
    Public Sub CalcJclHjdVol(hjdElem As Autodesk.Revit.DB.Element, colHostJCL As Collection, mtjHjd As Autodesk.Revit.DB.Element,
                           isGroup As Boolean, groupHjdVmInfo As VolumeModuleInfo, arrRule As ArrayList,
                           ByRef calcResult As CalcResult, countItem As String)
        Dim colCross端头柱 As Collection = Nothing '如果规范要求减端头柱，则值为colMtj
        Dim colCrossTXJC As Collection = Nothing '如果规范要求减填心角柱，则值为colTXJC
        Dim colCross3DCheckId As New Collection '3D 模式碰撞的Id
        ' The rule names select what is deducted. CensusStr.门洞圈定范围 brings in colMtj, and either
        ' CensusStr.装修地面 or CensusStr.装修底面 brings in colTXJC. A Nothing or empty arrRule leaves
        ' both passed as Nothing.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim str0 As String = censusStr.门洞圈定范围
            If arrRule.Contains(str0) Then
                colCross端头柱 = colMtj
            End If
            If arrRule.Contains(censusStr.装修地面) OrElse arrRule.Contains(censusStr.装修底面) Then
                colCrossTXJC = colTXJC
            End If
        End If

        ' For a Group, interJCLVol comes from the combined calculation in CalcDBHJD. No rule-based
        ' deductions are applied in this branch.
        If isGroup Then '组合组件,直接取得VolumeModuleInfo中的数据
            calcResult.formula = "体积：" & CTDbl(groupHjdVmInfo.interJCLVol)
            calcResult.result = groupHjdVmInfo.interJCLVol
        Else
            ' The same per-level extrusion as in CalcMtjHjdVol, but against same-level elements in
            ' colHostJCL, whose heights come from GetJCLUDHeight rather than
            ' GetBoardAbsoluteUDHeight.
            If TypeOf hjdElem Is Autodesk.Revit.DB.FilledRegion Then

                '分层处理，处理详图与基础圈梁碰撞
                If colHostJCL.Count > 0 Then
                    For Each jclElem As Autodesk.Revit.DB.Element In colHostJCL
                        Dim jcUnionSolid As Autodesk.Revit.DB.Solid = Intersect.GetUnionSolid(GetSolids(jclElem, False, ViewDetailLevel.Fine))
                        If jcUnionSolid Is Nothing Then Continue For

                        Dim udHeight As Double = 0 : Dim absHeight As Double = 0
                        GetJCLUDHeight(m_doc, m_app, jclElem, udHeight, absHeight)
                        '得到详图洞门拉伸体
                        Dim hjdSolid As Autodesk.Revit.DB.Solid = GetHJDSolid(hjdElem, udHeight / 304.8, absHeight / 304.8)
                        hjdSolid = Intersect.GetIntersectSolid(hjdSolid, jcUnionSolid)
                        If hjdSolid Is Nothing Then Continue For

                        ' GetJclHjdSubVol returns the full clipped volume as interJCLVol, together
                        ' with its overlap with the rule-selected colMtj and colTXJC sets, all in
                        ' m³.
                        Dim jslObj As VolumeModuleInfo = GetJclHjdSubVol(hjdSolid, colCross端头柱, colCrossTXJC, colCross3DCheckId, countItem)

                        calcResult.formula += ("＋" & jclElem.Name & ("体积:" & CTDbl(jslObj.interJCLVol) & "-" & CTDbl(jslObj.interMtjVol) & "-" & CTDbl(jslObj.interTXJCVol) & "m3"))
                        ' Net volume per element is interJCLVol − interMtjVol − interTXJCVol. For
                        ' example, 0.8 − 0.1 − 0.05 adds 0.65 m³ and appends
                        ' "name体积:0.8-0.1-0.05m3" (numbers formatted by CTDbl).
                        calcResult.result += ((jslObj.interJCLVol - jslObj.interMtjVol - jslObj.interTXJCVol))
                    Next

                    If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = "＋" Then
                        calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
                    End If
                End If

            Else
                If mtjHjd Is Nothing Then Exit Sub
                ' CalcDBHJD passes curElem as mtjHjd here, so this measures curEle itself when its
                ' host is not classified CensusStr.门头线. A Nothing mtjHjd exits before the
                ' deduction step.
                If Not IsMtjHjd(m_doc, mtjHjd) Then
                    Dim mtjHjdSolid As Autodesk.Revit.DB.Solid = ExtraSolid(mtjHjd)
                    ' The whole solid of the element is taken as interJCLVol, and the
                    ' rule-selected overlaps are subtracted on the following lines. The result
                    ' overwrites the formula instead of appending to it.
                    Dim mtjHjdVolInfo As VolumeModuleInfo = GetJclHjdSubVol(mtjHjdSolid, colCross端头柱, colCrossTXJC, colCross3DCheckId, countItem)
                    calcResult.formula = "体积：" & CTDbl(mtjHjdVolInfo.interJCLVol) & "-" & CTDbl(mtjHjdVolInfo.interMtjVol) & "-" & CTDbl(mtjHjdVolInfo.interTXJCVol)
                    calcResult.result = mtjHjdVolInfo.interJCLVol - mtjHjdVolInfo.interMtjVol - mtjHjdVolInfo.interTXJCVol
                End If
            End If
        End If

        '获取扣减工程量
        GetDedectionsCheckContent(curEle, colCross3DCheckId, CurType, countItem, calcResult)
    End Sub


    ''' <summary>
    ''' 基础圈梁的门洞面积、模数
    ''' </summary>
    ''' <param name="xsVal">系数</param>
    ''' <param name="hjdElem">hjdElem 基础圈梁的门洞</param>
    ''' <param name="colHostJCL">已按层计算，电梯门洞同层的基础圈梁构件</param>
    ''' <param name="hjdModuleFaceArr">基础圈梁的门洞模数面，不存在上下底面</param>
    ''' <param name="mtjHjd">基础圈梁的门洞图元</param>
    ''' <param name="isGroup">门洞如果是组合组件的话，直接取组合组件的模数数据；否则计算单个组件的数据</param>
    ''' <param name="groupHjdVmInfo">计算的组合组件体积数据</param>
    ''' <param name="arrRule">分析用户定义规范名称的数组</param>
    ''' <param name="calcResult">结果计算结果</param>
    ''' <remarks></remarks>
    Public Sub CalcJclHjdArea(xsVal As Double, hjdElem As Autodesk.Revit.DB.Element, colHostJCL As Collection, hjdModuleFaceArr As Autodesk.Revit.DB.FaceArray, mtjHjd As Autodesk.Revit.DB.Element,
                           isGroup As Boolean, groupHjdVmInfo As VolumeModuleInfo, arrRule As ArrayList,
                           ByRef calcResult As CalcResult, countItem As String)
        Dim colCross端头柱 As Collection = Nothing '如果规范要求减端头柱，则值为colMtj
        Dim colCrossTXJC As Collection = Nothing '如果规范要求减填心角柱，则值为colTXJC
        Dim colCross框架柱 As Collection = Nothing
        Dim colCross3DCheckId As New Collection '3D 模式碰撞的Id
        ' Same rule mapping as in CalcJclHjdVol, plus CensusStr.外侧基础面, which passes colJCL as
        ' colCross框架柱. That collection reaches GetJclHjdSubArea as the priority-2 deduction set.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim str0 As String = censusStr.门洞圈定范围
            If arrRule.Contains(str0) Then
                colCross端头柱 = colMtj
            End If
            If arrRule.Contains(censusStr.装修地面) OrElse arrRule.Contains(censusStr.装修底面) Then
                colCrossTXJC = colTXJC
            End If
            If arrRule.Contains(censusStr.外侧基础面) Then
                colCross框架柱 = colJCL
            End If
        End If

        ' The text and the numeric total are built separately and combined with xsVal only at the
        ' end. Because of that, calcResult.formula is replaced, not appended, in every branch that
        ' reaches the end.
        Dim hjdSelfModule As String = ""
        Dim hjdIntersectModule As Double = 0.0
        ' For a Group, the precomputed interJCLModule is used as it is, with no face areas or
        ' deductions.
        If isGroup Then
            hjdSelfModule = ("模数（不扣框架柱）：" & CTDbl(groupHjdVmInfo.interJCLModule))
            hjdIntersectModule = groupHjdVmInfo.interJCLModule
        Else
            If TypeOf hjdElem Is Autodesk.Revit.DB.FilledRegion Then
                '分层处理，处理详图与基础圈梁碰撞
                If colHostJCL.Count > 0 Then
                    For Each jclElem As Autodesk.Revit.DB.Element In colHostJCL
                        Dim jcUnionSolid As Autodesk.Revit.DB.Solid = Intersect.GetUnionSolid(GetSolids(jclElem, False, ViewDetailLevel.Fine))
                        If jcUnionSolid Is Nothing Then Continue For

                        Dim udHeight As Double = 0 : Dim absHeight As Double = 0
                        GetJCLUDHeight(m_doc, m_app, jclElem, udHeight, absHeight)
                        '得到详图洞门拉伸体
                        Dim hjdSolid As Autodesk.Revit.DB.Solid = GetHJDSolid(hjdElem, udHeight / 304.8, absHeight / 304.8)
                        hjdSolid = Intersect.GetIntersectSolid(hjdSolid, jcUnionSolid)
                        If hjdSolid Is Nothing Then Continue For

                        ' Module faces of the clipped solid exclude horizontal planar faces
                        ' (normal Z of ±1). Their summed area is the gross figure, and the
                        ' per-priority overlap areas are subtracted from it.
                        Dim hjdModuleFace As Autodesk.Revit.DB.FaceArray = GetHJDModuleFaces(hjdSolid)
                        Dim hjdSelfValue As VolumeModuleInfo = GetJclHjdSubArea(hjdSolid, hjdModuleFace, colCross端头柱, colCross框架柱, colCrossTXJC, colCross3DCheckId, countItem)
                        ' Face.Area is in square feet, and 0.3048² turns it into m². For example,
                        ' 10 ft² gives 0.929 m².
                        Dim 等面积 As Double = hjdModuleFace.OfType(Of Autodesk.Revit.DB.Face)().Sum(Function(f) f.Area * 0.3048 * 0.3048)

                        hjdSelfModule += ("＋" & jclElem.Name & ("面积:" & CTDbl(等面积) & "-" & CTDbl(hjdSelfValue.interMtjModule) & "-" & CTDbl(hjdSelfValue.interJCLModule) & "-" & CTDbl(hjdSelfValue.interTXJCModule) & "m3"))
                        ' Net area per element is gross − interMtjModule − interJCLModule −
                        ' interTXJCModule, all in m² because GetJclHjdSubArea divides its 2D areas
                        ' by 1000².
                        hjdIntersectModule += 等面积 - hjdSelfValue.interMtjModule - hjdSelfValue.interJCLModule - hjdSelfValue.interTXJCModule
                    Next

                    If hjdSelfModule.Length > 0 AndAlso hjdSelfModule.Substring(0, 1) = "＋" Then
                        hjdSelfModule = hjdSelfModule.Substring(1, hjdSelfModule.Length - 1)
                    End If
                End If

            Else
                If mtjHjd Is Nothing Then Exit Sub
                ' This branch uses the module faces that CalcDBHJD computed from curElem
                ' (hjdModuleFaceArr) rather than recomputing them from the solid.
                If Not IsMtjHjd(m_doc, mtjHjd) Then
                    Dim mtjHjdSolid As Autodesk.Revit.DB.Solid = ExtraSolid(mtjHjd)
                    Dim mtjhjdSelfValue As VolumeModuleInfo = GetJclHjdSubArea(mtjHjdSolid, hjdModuleFaceArr, colCross端头柱, colCross框架柱, colCrossTXJC, colCross3DCheckId, countItem)
                    Dim 等面积 As Double = hjdModuleFaceArr.OfType(Of Autodesk.Revit.DB.Face)().Sum(Function(f) f.Area * 0.3048 * 0.3048)

                    hjdSelfModule = ("模数（不扣框架柱）：" & CTDbl(等面积) & "-" & CTDbl(mtjhjdSelfValue.interMtjModule) & "-" & CTDbl(mtjhjdSelfValue.interJCLModule) & "-" & CTDbl(mtjhjdSelfValue.interTXJCModule))
                    hjdIntersectModule = 等面积 - mtjhjdSelfValue.interMtjModule - mtjhjdSelfValue.interJCLModule - mtjhjdSelfValue.interTXJCModule
                End If
            End If

        End If
        ' The combined text is wrapped in brackets and multiplied by xsVal. For example, a net 2.5
        ' m² with xsVal 1.2 gives the result 3.0 and the formula "(…)×1.2". An earlier Exit Sub
        ' skips this step and the deduction step.
        calcResult.formula = "(" & hjdSelfModule & ")×" & xsVal
        calcResult.result = hjdIntersectModule * xsVal
        '获取扣减工程量
        GetDedectionsCheckContent(hjdModuleFaceArr, colCross3DCheckId, CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 门头线的门洞面积、模数
    ''' </summary>
    ''' <param name="xsVal">系数</param>
    ''' <param name="mtjHjd">门洞图元，可为空</param>
    ''' <param name="colHostMtj">已按层计算的门头线构件集合</param>
    ''' <param name="hjdModuleFaceArr">门洞的模数面，不包含上下底面</param>
    ''' <param name="isGroup">是否为组合构件</param>
    ''' <param name="groupHjdVmInfo">计算的组合组件门头线体积相关数据</param>
    ''' <param name="arrRule">分析用户定义规范名称的数组</param>
    ''' <param name="calcResult">结果计算结果</param>
    ''' <remarks></remarks>
    Public Sub CalcMTJHjdArea(xsVal As Double, mtjHjd As Autodesk.Revit.DB.Element, colHostMtj As Collection, hjdModuleFaceArr As Autodesk.Revit.DB.FaceArray,
                           isGroup As Boolean, groupHjdVmInfo As VolumeModuleInfo, arrRule As ArrayList,
                           ByRef calcResult As CalcResult, countItem As String)
        Dim colCross端头柱 As Collection = Nothing '如果规范要求减端头柱，则值为colMtj
        Dim colCross3DCheckId As New Collection '3D 模式碰撞的Id
        ' Only CensusStr.门洞圈定范围 matters here; when it is present, colMtj is passed as the
        ' deduction set.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim str0 As String = censusStr.门洞圈定范围
            If arrRule.Contains(str0) Then
                colCross端头柱 = colMtj
            End If
        End If

        Dim mtjhjdSelfModule As String = ""
        Dim mtjhjdIntersectModule As Double = 0.0
        If isGroup Then
            mtjhjdSelfModule = ("模数（不扣框架柱）：" & CTDbl(groupHjdVmInfo.interMtjModule))
            mtjhjdIntersectModule = groupHjdVmInfo.interMtjModule
        Else
            ' CalcDBHJD passes curEle as mtjHjd for a FilledRegion, so this test decides between
            ' the per-level detail path and the single-element path.
            If TypeOf mtjHjd Is Autodesk.Revit.DB.FilledRegion Then
                '详图模式，先获取每一个门头线与详图的碰撞区域，再将碰撞区域的模数加到一起
                If colHostMtj.Count > 0 Then
                    For Each mbcElem As Autodesk.Revit.DB.Element In colHostMtj
                        Dim mbcUnionSolid As Autodesk.Revit.DB.Solid = Intersect.GetUnionSolid(GetSolids(mbcElem, False, ViewDetailLevel.Fine))
                        If mbcUnionSolid Is Nothing Then Continue For

                        Dim udHeight As Double = 0 : Dim absHeight As Double = 0
                        GetBoardAbsoluteUDHeight(m_doc, mbcElem, udHeight, absHeight)
                        '得到详图洞门拉伸体
                        Dim hjdSolid As Autodesk.Revit.DB.Solid = GetHJDSolid(mtjHjd, udHeight / 304.8, absHeight / 304.8)
                        hjdSolid = Intersect.GetIntersectSolid(hjdSolid, mbcUnionSolid)
                        If hjdSolid Is Nothing Then Continue For

                        Dim jcModuleFace As Autodesk.Revit.DB.FaceArray = GetHJDModuleFaces(hjdSolid)
                        ' Only the rule-selected colMtj is passed as a deduction set; Nothing is
                        ' passed for the JCL and TXJC sets.
                        Dim hjdSelfValue As VolumeModuleInfo = GetMTJHjdSubArea(hjdSolid, jcModuleFace, colCross端头柱, Nothing, Nothing, colCross3DCheckId, countItem)
                        Dim 等面积 As Double = jcModuleFace.OfType(Of Autodesk.Revit.DB.Face)().Sum(Function(f) f.Area * 0.3048 * 0.3048)

                        mtjhjdSelfModule += ("＋" & mbcElem.Name & ("面积:" & CTDbl(等面积) & "-" & CTDbl(hjdSelfValue.interMtjModule) & "-" & CTDbl(hjdSelfValue.interJCLModule) & "m3"))
                        ' Net area per element is the gross face area minus interMtjModule and
                        ' interJCLModule, and it accumulates across same-level elements.
                        mtjhjdIntersectModule += (等面积 - hjdSelfValue.interMtjModule - hjdSelfValue.interJCLModule)
                    Next

                    If mtjhjdSelfModule.Length > 0 AndAlso mtjhjdSelfModule.Substring(0, 1) = "＋" Then
                        mtjhjdSelfModule = mtjhjdSelfModule.Substring(1, mtjhjdSelfModule.Length - 1)
                    End If
                End If

            Else
                '干挂石材模式
                If mtjHjd Is Nothing Then Exit Sub
                ' The single-element path runs only for a family instance whose host is classified
                ' CensusStr.门头线. Its module faces come from the caller.
                If IsMtjHjd(m_doc, mtjHjd) Then
                    Dim mtjHjdSolid As Autodesk.Revit.DB.Solid = ExtraSolid(mtjHjd)
                    Dim mtjhjdSelfValue As VolumeModuleInfo = GetMTJHjdSubArea(mtjHjdSolid, hjdModuleFaceArr, colCross端头柱, Nothing, Nothing, colCross3DCheckId, countItem)
                    Dim 等面积 As Double = hjdModuleFaceArr.OfType(Of Autodesk.Revit.DB.Face)().Sum(Function(f) f.Area * 0.3048 * 0.3048)
                    mtjhjdSelfModule = ("模数（不扣框架柱）：" & CTDbl(等面积) & "-" & CTDbl(mtjhjdSelfValue.interMtjModule) & "-" & CTDbl(mtjhjdSelfValue.interJCLModule) & "-" & CTDbl(mtjhjdSelfValue.interTXJCModule))
                    mtjhjdIntersectModule = 等面积 - mtjhjdSelfValue.interMtjModule - mtjhjdSelfValue.interTXJCModule
                End If
            End If

        End If
        ' As in CalcJclHjdArea, the formula is replaced by "(text)×xsVal" and the result is the
        ' net total multiplied by xsVal.
        calcResult.formula = "(" & mtjhjdSelfModule & ")×" & xsVal
        calcResult.result = mtjhjdIntersectModule * xsVal
        '获取扣减工程量
        GetDedectionsCheckContent(hjdModuleFaceArr, colCross3DCheckId, CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 基础圈梁的门洞临边长
    ''' </summary>
    ''' <param name="colHostJCL">已按层计算的基础圈梁集合</param>
    ''' <param name="arrRule">要求计算扣减碰撞部分的规范，为空则不计算</param>
    ''' <param name="calcResult">计算结果</param>
    ''' <remarks></remarks>
    Public Sub CalcJclHjdLen(colHostJCL As Collection, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        Dim colCross端头柱 As Collection = Nothing '如果规范要求减端头柱，则值为colMtj
        Dim colCross3DCheckId As New Collection '3D 模式碰撞的Id
        ' Unlike the other Calc* methods, this one does not check the rule names: any non-empty
        ' arrRule makes colMtj the deduction set for GetSubLen.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            colCross端头柱 = colMtj
        End If

        ' The branch is chosen from curEle, not from a parameter, so the method always measures
        ' the element that Calc was run for.
        If TypeOf Me.curEle Is Autodesk.Revit.DB.FilledRegion Then
            '详图

            If colHostJCL.Count > 0 Then
                Dim 临边长之和 As Double = 0
                Dim 扣减线长 As Double = 0

                ' Each same-level element contributes one joined length per piece where its line
                ' graphic overlaps the opening's graphic, CurGraphy.
                For Each jclElem As Autodesk.Revit.DB.Element In colHostJCL
                    Dim 所在层洞口宽度 As Integer = 0 : Dim 所在洞口高度 As Integer = 0
                    ' Arguments are passed height first, then width. The width is halved below to
                    ' thicken each overlap piece into an area.
                    GetGriderHeight(m_doc, jclElem, 所在洞口高度, 所在层洞口宽度, m_app)

                    Dim jclLineGraphy As CadLib.GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, jclElem)
                    If jclLineGraphy Is Nothing Then Continue For

                    Dim tpAreaArr As CadLib.GraphicsBlock() = Nothing
                    ' GetOverObj1Graphy returns the pieces of the element's line graphic that fall
                    ' within CurGraphy. An element with no overlap is skipped.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, jclLineGraphy, CurGraphy, tpAreaArr)
                    If tpAreaArr Is Nothing Then Continue For

                    For Each tpArea As CadLib.GraphicsBlock In tpAreaArr
                        ' Each overlap piece is grown by half the width into an area, and that
                        ' area's boundary lines are scanned for the two short sides.
                        Dim arr As CadLib.GraphicsBlock = GetAreaObj(tpArea, 所在层洞口宽度 / 2)
                        Dim doorWidthObj As CadLib.GraphicsBlock = Nothing
                        Dim hjdDoorwayPt As CadLib.GraphicsBlock = Nothing
                        ' The first two boundary lines not parallel to the element's line are
                        ' kept, in the order TransAreaobjToLineObj returns them. The parallel long
                        ' sides are ignored.
                        For Each tpLineObj As CadLib.GraphicsBlock In TransAreaobjToLineObj(arr)
                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(tpLineObj, jclLineGraphy) = False Then
                                If doorWidthObj Is Nothing Then
                                    doorWidthObj = tpLineObj
                                ElseIf hjdDoorwayPt Is Nothing Then
                                    hjdDoorwayPt = tpLineObj
                                End If
                            End If
                        Next

                        Dim doorWidthObjMiddlePt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(doorWidthObj)
                        Dim hjdDoorwayMiddlePt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(hjdDoorwayPt)
                        ' The measured length runs between the midpoints of the two kept sides,
                        ' which gives the centre-line length of the piece.
                        Dim constructLine As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(doorWidthObjMiddlePt, hjdDoorwayMiddlePt)
                        临边长之和 += constructLine.CalcLen
                        ' GetSubLen adds, into 扣减线长, the part of this line that lies on colMtj
                        ' elements whose height range meets the opening.
                        GetSubLen(jclElem, constructLine, 1, colCross端头柱, 扣减线长)
                    Next
                Next

                ' Graphic lengths are divided by 1000. For example, 2400 and 600 give the formula
                ' "总长2.4-0.6" and the result 1.8.
                calcResult.formula = "总长" & CTDbl(临边长之和 / 1000) & "-" & CTDbl(扣减线长 / 1000)
                calcResult.result = 临边长之和 / 1000 - 扣减线长 / 1000
            End If
        ElseIf Not IsMtjHjd(m_doc, curEle) Then
            '门洞是幕墙模式

            Dim hostElem As Autodesk.Revit.DB.Element = GetComponentHost(curEle)
            ' This path covers non-detail elements whose host is not classified CensusStr.门头线.
            ' With no host nothing is written. When the host is classified CensusStr.门头线, neither
            ' branch runs and calcResult is left as the caller passed it.
            If hostElem IsNot Nothing Then
                Dim HjdLine As CadLib.GraphicsBlock = Nothing
                ' For a DirectShape, the first two lines of CurGraphy that are not parallel to the
                ' host's line are joined at their midpoints. Any other element uses its own line
                ' graphic.
                If TypeOf curEle Is Autodesk.Revit.DB.DirectShape Then
                    Dim hostLineGraphy As CadLib.GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, hostElem)
                    Dim srcLine0 As CadLib.GraphicsBlock = Nothing
                    Dim srcLine1 As CadLib.GraphicsBlock = Nothing

                    For Each lineBlock As CadLib.GraphicsBlock In CType(CurGraphy, CadLib.UnionBlock).data
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineBlock, hostLineGraphy) Then Continue For
                        If srcLine0 Is Nothing Then
                            srcLine0 = lineBlock
                        ElseIf srcLine1 Is Nothing Then
                            srcLine1 = lineBlock
                        End If
                    Next
                    Dim pt0 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(srcLine0)
                    Dim pt1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(srcLine1)
                    HjdLine = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt0, pt1)
                Else
                    HjdLine = GetComponentLineGraphy(m_doc, m_app, curEle)
                End If

                Dim 门洞临边长 As Double = HjdLine.CalcLen

                Dim 扣减线长 As Double = 0
                ' The deduction is computed along the same line whose length is reported, so both
                ' terms share units before the division by 1000.
                GetSubLen(curEle, HjdLine, 1, colCross端头柱, 扣减线长)

                calcResult.formula = "总长" & CTDbl(门洞临边长 / 1000) & "-" & CTDbl(扣减线长 / 1000)
                calcResult.result = 门洞临边长 / 1000 - 扣减线长 / 1000
            End If
        End If

        '获取扣减工程量
        GetDedectionsCheckContent(curEle, colCross3DCheckId, CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 必须调用的函数，进行构件初始化，并计算所有计算项目
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calc()
        '对象初始化，并设定基线的位置关系
        SetPosValue(True)

        ' The base graphic's end points are read once to set CenPt; the collections are rebuilt
        ' afterwards.
        Dim stPt As New CadLib.PointDouble
        Dim EDPt As New CadLib.PointDouble
        CurGraphy.GetBegEndPoint(stPt, EDPt)
        ' CInt rounds halves to even. For example, stPt (0,0) and EDPt (1001,3) give CenPt
        ' (500,2), because 500.5 rounds to 500 and 1.5 rounds to 2.
        CenPt.X = CInt((stPt.X + EDPt.X) / 2)
        CenPt.Y = CInt((stPt.Y + EDPt.Y) / 2)

        '初始化碰撞构件
        InitIntersectComponent()
        ' Must follow InitIntersectComponent, which creates the collections this call adds to.
        ' Without it, elements from an earlier Calc would remain or Add would meet Nothing.
        GetAllDBHJDInterElems(curEle.Document, curEle)

        ' Runs last because every calculation item reads the collections filled above.
        CalcDBHJD()
    End Sub

    ''' <summary>
    ''' 初始化碰撞构件，仅初始化门洞所需的构件集合
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub InitIntersectComponent()
        ' Creating fresh collections on each call keeps elements from one Calc out of the next.
        colMtj = New Collection
        colSlabEdge = New Collection
        colJCL = New Collection
        colDLJC = New Collection
        colTXJC = New Collection
        colZD = New Collection
    End Sub

    ''' <summary>
    ''' 电梯门洞的计算
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcDBHJD()
        ' curElem stays Nothing for a Group. The Calc* methods then get Nothing as their element
        ' but use only the group data.
        Dim curElem As Autodesk.Revit.DB.Element = Nothing
        Dim colJclHjd As Collection = Nothing
        Dim mtjHjd As Autodesk.Revit.DB.Element = Nothing
        Dim isGroup As Boolean = False
        If TypeOf Me.curEle Is Autodesk.Revit.DB.Group Then
            isGroup = True
        End If

        '获取存储门洞同层的基础圈梁、门头线图元
        Dim colHostJcl As New Collection
        Dim colHostMtj As New Collection

        Dim hjdProp As HJDProperty = Nothing
        If TypeOf Me.curEle Is Autodesk.Revit.DB.Group Then
            ' GetHjdInGroup picks the member hosted on CensusStr.门头线 as mtjHjd and collects the
            ' CensusStr.基础圈梁-hosted members. Properties then come from mtjHjd; if it is Nothing,
            ' GetHJDProperty returns defaults.
            GetHjdInGroup(m_doc, curEle, mtjHjd, colJclHjd)
            hjdProp = GetHJDProperty(m_doc, mtjHjd, colMtj, colJCL)
        ElseIf TypeOf Me.curEle Is Autodesk.Revit.DB.FilledRegion Then
            ' For a detail, the region itself stands in for both curElem and mtjHjd, so the Calc*
            ' methods see it on both parameters.
            curElem = curEle
            mtjHjd = curElem
            hjdProp = GetHJDProperty(m_doc, curElem, colMtj, colJCL, colHostMtj, colHostJcl)
        Else
            curElem = curEle

            ' mtjHjd is set only when the host is classified CensusStr.门头线. Otherwise it stays
            ' Nothing, which is what sends later steps down the 基础圈梁 paths.
            If IsMtjHjd(m_doc, curElem) Then '判断是否是门头线干挂式
                mtjHjd = curElem
            End If
            hjdProp = GetHJDProperty(m_doc, curElem, colMtj, colJCL)
        End If

        '获取门洞模数面
        Dim jclHjdModuleFace As Autodesk.Revit.DB.FaceArray = Nothing
        ' Module faces are taken from the element's own solid only for non-detail, non-group
        ' elements; a detail gets faces per level inside the Calc* methods.
        If curElem IsNot Nothing Then
            If Not TypeOf Me.curEle Is Autodesk.Revit.DB.FilledRegion Then jclHjdModuleFace = GetHJDModuleFaces(curElem)
        End If

        '如果是组合构件，获取组合电梯门洞的模数、体积
        Dim groupHjdVolumeAndModule As VolumeModuleInfo = Nothing
        ' The combined volume and module of all group members are computed once here and reused by
        ' every item below.
        If isGroup Then
            groupHjdVolumeAndModule = GetHjdVolumeAndModuleInGroup(mtjHjd, colJclHjd, colMtj, colJCL)
        End If

        ' GetWaterStopLength returns metres only when the host is classified CensusStr.门头线, and 0
        ' otherwise. For a FilledRegion with same-level elements, the value is replaced by the
        ' summed length computed below.
        Dim waterStopLength As Double = 0
        If mtjHjd IsNot Nothing Then
            '获取湿接头构件长度
            waterStopLength = GetWaterStopLength(m_doc, curElem)
        End If

        '获取当前类型所有项
        Dim countItem As Collection = GetClassnameCount(CurType)
        ' Collection.Add throws an ArgumentException on a duplicate key, so each item string may
        ' appear only once in countItem.
        Dim colZDYDE As New Collection '自定义定额
        Dim colZDYQD As New Collection '自定义清单

        Dim curTypeStr As String = CurType
        Dim code As String = String.Empty

        Dim lineLengthByDTM As Double = 0
        Dim waterStoplineGraphy As CadLib.GraphicsBlock = Nothing
        Dim characterStr As String = ""

        ' characterStr is built up by several helpers and then copied into every result's
        ' characteristic, so it must be complete before the item loop.
        AddCharacteristic(Me.curEle, characterStr)

        ' For a detail, the joint length is the sum, over same-level colHostMtj elements, of the
        ' lengths across each overlap between the element's bottom area and CurGraphy.
        If TypeOf Me.curEle Is Autodesk.Revit.DB.FilledRegion Then
            '计算详图门洞边线长度
            If colHostMtj.Count > 0 Then
                AddTQDCharacteristic(hjdProp.mtjTQD, hjdProp.mtjKSDJ, hjdProp.mtjMsx, hjdProp.mtjHNTType, characterStr)

                For Each mbElem As Autodesk.Revit.DB.Element In colHostMtj
                    Dim bottomLineGraphy As CadLib.GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(mbElem)
                    If bottomLineGraphy Is Nothing Then Continue For

                    Dim overObjArr As CadLib.UnionBlock() = Nothing
                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, bottomLineGraphy, CurGraphy, overObjArr)
                    If overObjArr Is Nothing Then Continue For

                    For i As Integer = 0 To overObjArr.Length - 1
                        Dim maxLine As CadLib.GraphicsBlock = Nothing

                        Dim sndLine As CadLib.GraphicsBlock = Nothing

                        ' Despite its name, maxLine ends up as the shortest line and sndLine as
                        ' the next shortest. For lengths 3000, 200, 3000, 200, maxLine becomes the
                        ' first 200 and sndLine the second 200.
                        For Each lineObj As CadLib.GraphicsBlock In overObjArr(i).data
                            If maxLine Is Nothing Then
                                maxLine = lineObj
                            ElseIf maxLine.CalcLen > lineObj.CalcLen Then
                                sndLine = maxLine
                                maxLine = lineObj
                            ElseIf sndLine Is Nothing OrElse sndLine.CalcLen > lineObj.CalcLen Then
                                sndLine = lineObj
                            End If

                        Next
                        Dim pt0 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(maxLine)
                        Dim pt1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(sndLine)
                        ' The cross line joins the midpoints of the two shortest sides, so its
                        ' length is the span of the overlap region along its long direction.
                        waterStoplineGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt0, pt1)
                        lineLengthByDTM += waterStoplineGraphy.CalcLen
                    Next
                Next
                ' The summed graphic length is divided by 1000 before it is stored, and the
                ' 干挂湿接头长度 item later doubles this value.
                waterStopLength = lineLengthByDTM / 1000
            End If
        Else
            ' A Nothing mtjHjd fails IsMtjHjd, because TypeOf Nothing is False, so it takes the
            ' 基础圈梁 branch below.
            If IsMtjHjd(m_doc, mtjHjd) = True Then
                '门头线增加特殊标注
                AddTQDCharacteristic(hjdProp.mtjTQD, hjdProp.mtjKSDJ, hjdProp.mtjMsx, hjdProp.mtjHNTType, characterStr)
                If TypeOf Me.curEle Is Autodesk.Revit.DB.DirectShape Then
                    '得到门头线的多个图元后，取最短的两条线
                    Dim jclLine0 As CadLib.GraphicsBlock = Nothing
                    Dim jclLine1 As CadLib.GraphicsBlock = Nothing

                    ' The same two-shortest-lines selection as in the detail path, applied to the
                    ' lines of CurGraphy's UnionBlock.
                    For Each lineObj As CadLib.GraphicsBlock In CType(CurGraphy, CadLib.UnionBlock).data
                        If jclLine0 Is Nothing Then
                            jclLine0 = lineObj
                        ElseIf jclLine0.CalcLen > lineObj.CalcLen Then
                            jclLine1 = jclLine0
                            jclLine0 = lineObj
                        ElseIf jclLine1 Is Nothing OrElse jclLine1.CalcLen > lineObj.CalcLen Then
                            jclLine1 = lineObj
                        End If

                    Next
                    Dim pt0 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(jclLine0)
                    Dim pt1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(jclLine1)
                    waterStoplineGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt0, pt1)
                Else
                    waterStoplineGraphy = GetComponentLineGraphy(m_doc, m_app, curEle)
                End If
                lineLengthByDTM = waterStoplineGraphy.CalcLen
            Else
                ' For elements not hosted on CensusStr.门头线, the 基础圈梁 property group is used, and
                ' the length runs between midpoints of the two sides not parallel to the host's
                ' line.
                AddTQDCharacteristic(hjdProp.jclTQD, hjdProp.jclKSDJ, hjdProp.jclMsx, hjdProp.jclHNTType, characterStr)
                '临边长：取与宿主不平行的两条边的中点形成线条
                Dim hostElem As Autodesk.Revit.DB.Element = GetComponentHost(curEle)
                If TypeOf Me.curEle Is Autodesk.Revit.DB.DirectShape Then

                    Dim hostLineGraphy As CadLib.GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, hostElem)
                    Dim srcLine0 As CadLib.GraphicsBlock = Nothing
                    Dim srcLine1 As CadLib.GraphicsBlock = Nothing

                    For Each lineBlock As CadLib.GraphicsBlock In CType(CurGraphy, CadLib.UnionBlock).data
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineBlock, hostLineGraphy) Then Continue For
                        If srcLine0 Is Nothing Then
                            srcLine0 = lineBlock
                        ElseIf srcLine1 Is Nothing Then
                            srcLine1 = lineBlock
                        End If
                    Next
                    Dim pt0 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(srcLine0)
                    Dim pt1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(srcLine1)
                    waterStoplineGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt0, pt1)
                Else
                    waterStoplineGraphy = GetComponentLineGraphy(m_doc, m_app, curEle)
                End If
                lineLengthByDTM = waterStoplineGraphy.CalcLen
            End If
        End If

        ' The joint length is reported in metres as a characteristic, before the annotation that
        ' takes the whole characterStr is added.
        AddCharacteristic("湿接头/防水层长度", CTDbl(lineLengthByDTM / 1000), characterStr)

        AddAnnotation(curEle, characterStr)  '添加备注
        ' Each pass builds two fresh results: tempRet feeds colZDYDE and quotaResult feeds
        ' colZDYQD. Both carry the same characteristic and a remark for this item.
        For Each tempstr As String In countItem
            Dim tpCol As New Collection '扣减面积的集合
            Dim tempRet As New CalcResult With {.characteristic = characterStr, .remark = GetRemark(curEle, curValue.cptClass, tempstr)}
            Dim quotaResult As New CalcResult With {.characteristic = characterStr, .remark = GetRemark(curEle, curValue.cptClass, tempstr)}

            Select Case tempstr
                Case "定额工程量"
                    ' The remark is added before the isQDDERule check, but it matters only when
                    ' the item reaches the collections.
                    AddTQDRemark(hjdProp.mtjTQD, hjdProp.mtjKSDJ, hjdProp.mtjMsx, hjdProp.mtjHNTType, tempRet, quotaResult)

                    tempRet.formula = ""
                    tempRet.result = 0
                    ' When isQDDERule is False, this item is skipped and nothing is stored for it
                    ' in either collection.
                    If isQDDERule = False Then Continue For

                    Dim arrRuleByDefine1 As System.Collections.ArrayList = Nothing
                    Dim arrRuleByDefine2 As System.Collections.ArrayList = Nothing
                    ' When GetUserDefineRule returns True, one calculation with the first rule
                    ' list is stored in both collections. Otherwise the first list fills tempRet
                    ' and the second fills quotaResult.
                    If GetUserDefineRule(curTypeStr, tempstr, arrRuleByDefine1, arrRuleByDefine2) Then
                        CalcMtjHjdVol(curElem, mtjHjd, colHostMtj, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, tempRet, tempstr)

                        colZDYDE.Add(tempRet, tempstr) '自定义定额
                        colZDYQD.Add(tempRet, tempstr) '自定义清单
                    Else
                        CalcMtjHjdVol(curElem, mtjHjd, colHostMtj, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, tempRet, tempstr)
                        CalcMtjHjdVol(curElem, mtjHjd, colHostMtj, isGroup, groupHjdVolumeAndModule, arrRuleByDefine2, quotaResult, tempstr)
                        colZDYDE.Add(tempRet, tempstr) '自定义定额
                        colZDYQD.Add(quotaResult, tempstr) '自定义清单
                    End If

                Case "部分定额工程量"
                    tempRet.formula = ""
                    tempRet.result = 0
                    If isQDDERule = False Then Continue For
                    Dim arrRuleByDefine1 As ArrayList = Nothing
                    Dim arrRuleByDefine2 As ArrayList = Nothing
                    If GetUserDefineRule(curTypeStr, tempstr, arrRuleByDefine1, arrRuleByDefine2) Then
                        CalcMtjHjdVol(curElem, mtjHjd, colHostMtj, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, tempRet, tempstr)
                        colZDYDE.Add(tempRet, tempstr) '自定义定额
                        colZDYQD.Add(tempRet, tempstr) '自定义清单
                    Else
                        CalcMtjHjdVol(curElem, mtjHjd, colHostMtj, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, tempRet, tempstr)
                        CalcMtjHjdVol(curElem, mtjHjd, colHostMtj, isGroup, groupHjdVolumeAndModule, arrRuleByDefine2, quotaResult, tempstr)
                        colZDYDE.Add(tempRet, tempstr) '自定义定额
                        colZDYQD.Add(quotaResult, tempstr) '自定义清单
                    End If
                ' Each coefficient in the lists from GetItemAddValue yields its own area result
                ' stored under a subtitle key, so the stored value for this item is a nested keyed
                ' Collection rather than a single CalcResult.
                Case "基础圈梁临边长"
                    tempRet.formula = ""
                    tempRet.result = 0
                    'Key =小标题，值=计算结果
                    Dim colBasicDefineRetResultWithKey As New Collection
                    Dim colAdditionDefineRetResultWithKey As New Collection
                    If isQDDERule = False Then Continue For

                    Dim arrRuleByDefine1 As System.Collections.ArrayList = Nothing
                    Dim arrRuleByDefine2 As System.Collections.ArrayList = Nothing

                    Dim extRetResultWithKey1 As Collection = Nothing
                    Dim extRetResultWithKey2 As Collection = Nothing
                    ' The two returned collections hold alternating pairs: entry i is the
                    ' coefficient passed as xsVal, and entry i+1 is the subtitle key for storing
                    ' the result.
                    GetItemAddValue(CurType, tempstr, CensusStr.门洞添加面积, extRetResultWithKey1, extRetResultWithKey2)

                    '判断是否指定为用户定义规范
                    Dim tempExtRetResultWithKey As Collection
                    ' In this branch one cache serves both lists, so a coefficient already
                    ' computed for the first list is copied into the second instead of being
                    ' computed with the second rule list.
                    If GetUserDefineRule(curTypeStr, tempstr, arrRuleByDefine1, arrRuleByDefine2) Then
                        tempExtRetResultWithKey = New Collection
                        If extRetResultWithKey1.Count > 0 Then
                            ' Step 2 walks the pairs. For {1.2, "A", 1.2, "B"}, "A" is computed
                            ' and cached under the coefficient, and "B" copies the cached result.
                            For i As Integer = 1 To extRetResultWithKey1.Count Step 2
                                If tempExtRetResultWithKey.Contains(extRetResultWithKey1(i)) Then
                                    ' Copies are stored so that each entry is independent of later
                                    ' calls that write into quotaResult.
                                    quotaResult = tempExtRetResultWithKey(extRetResultWithKey1(i)).Copy
                                    colAdditionDefineRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i + 1))
                                Else
                                    Dim temparea As Double = extRetResultWithKey1(i)
                                    CalcMTJHjdArea(temparea, mtjHjd, colHostMtj, jclHjdModuleFace, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, quotaResult, tempstr)
                                    colAdditionDefineRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i + 1))
                                    tempExtRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i))
                                End If
                            Next
                        End If
                        If extRetResultWithKey2.Count > 0 Then
                            For i As Integer = 1 To extRetResultWithKey2.Count Step 2
                                If tempExtRetResultWithKey.Contains(extRetResultWithKey2(i)) Then
                                    tempRet = tempExtRetResultWithKey(extRetResultWithKey2(i)).Copy
                                    colBasicDefineRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i + 1))
                                Else
                                    Dim temparea As Double = extRetResultWithKey2(i)
                                    CalcMTJHjdArea(temparea, mtjHjd, colHostMtj, jclHjdModuleFace, isGroup, groupHjdVolumeAndModule, arrRuleByDefine2, tempRet, tempstr)
                                    colBasicDefineRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i + 1))
                                    tempExtRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i))
                                End If
                            Next
                        End If
                        ' Both nested collections are stored even when empty, so every item that
                        ' passes the isQDDERule check has an entry.
                        colZDYDE.Add(colAdditionDefineRetResultWithKey, tempstr) '自定义定额
                        colZDYQD.Add(colBasicDefineRetResultWithKey, tempstr) '自定义清单
                    Else
                        ' In this branch the two lists use separate caches, so each coefficient is
                        ' computed once per rule list.
                        Dim tempAddRetResultWithKey As New Collection '存储已计算过的结果集合
                        If extRetResultWithKey1.Count > 0 Then
                            For i As Integer = 1 To extRetResultWithKey1.Count Step 2
                                If tempAddRetResultWithKey.Contains(extRetResultWithKey1(i)) Then
                                    quotaResult = tempAddRetResultWithKey(extRetResultWithKey1(i)).Copy
                                    colAdditionDefineRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i + 1))
                                Else
                                    Dim temparea As Double = extRetResultWithKey1(i)
                                    CalcMTJHjdArea(temparea, mtjHjd, colHostMtj, jclHjdModuleFace, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, quotaResult, tempstr)
                                    colAdditionDefineRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i + 1))
                                    tempAddRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i))
                                End If
                            Next
                        End If

                        Dim tempBasicRetResultWithKey As New Collection '存储已计算过的结果集合
                        If extRetResultWithKey2.Count > 0 Then
                            For i As Integer = 1 To extRetResultWithKey2.Count Step 2
                                If tempBasicRetResultWithKey.Contains(extRetResultWithKey2(i)) Then
                                    tempRet = tempBasicRetResultWithKey(extRetResultWithKey2(i)).Copy
                                    colBasicDefineRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i + 1))
                                Else
                                    Dim temparea As Double = extRetResultWithKey2(i)
                                    CalcMTJHjdArea(temparea, mtjHjd, colHostMtj, jclHjdModuleFace, isGroup, groupHjdVolumeAndModule, arrRuleByDefine2, tempRet, tempstr)

                                    colBasicDefineRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i + 1))
                                    tempBasicRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i))
                                End If
                            Next
                        End If
                        colZDYDE.Add(colAdditionDefineRetResultWithKey, tempstr) '自定义定额
                        colZDYQD.Add(colBasicDefineRetResultWithKey, tempstr) '自定义清单
                    End If

                Case "汇总工程量"
                    tempRet.formula = ""
                    tempRet.result = 0
                    ' The length is filled only when PubModule.IsUserDefineRule is set and curEle
                    ' is a detail or is hosted on CensusStr.门头线. This item does not check
                    ' isQDDERule.
                    If PubModule.IsUserDefineRule Then
                        '只汇总门头线干挂模式与详图模式的门洞长度
                        If IsMtjHjd(m_doc, curEle) OrElse TypeOf Me.curEle Is Autodesk.Revit.DB.FilledRegion Then
                            tempRet.formula = "总长" + CTDbl(lineLengthByDTM / 1000)
                            tempRet.result = lineLengthByDTM / 1000
                        End If
                    End If

                    '获取扣减工程量
                    GetDedectionsCheckContent(curEle, tpCol, CurType, tempstr, tempRet)
                    ' The same tempRet object goes into both collections, so both modes report the
                    ' same value for this item.
                    colZDYDE.Add(tempRet, tempstr) '自定义定额
                    colZDYQD.Add(tempRet, tempstr) '自定义清单

                ' tempRet is not cleared here, so CalcJclHjdVol appends to a freshly constructed
                ' CalcResult.
                Case "基础圈梁体积"
                    AddTQDRemark(hjdProp.jclTQD, hjdProp.jclKSDJ, hjdProp.jclMsx, hjdProp.jclHNTType, tempRet, quotaResult)
                    If isQDDERule = False Then Continue For
                    Dim arrRuleByDefine1 As ArrayList = Nothing
                    Dim arrRuleByDefine2 As ArrayList = Nothing
                    If GetUserDefineRule(curTypeStr, tempstr, arrRuleByDefine1, arrRuleByDefine2) Then
                        CalcJclHjdVol(curElem, colHostJcl, curElem, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, tempRet, tempstr)
                        colZDYDE.Add(tempRet, tempstr) '自定义定额
                        colZDYQD.Add(tempRet, tempstr) '自定义清单
                    Else
                        CalcJclHjdVol(curElem, colHostJcl, curElem, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, tempRet, tempstr)
                        CalcJclHjdVol(curElem, colHostJcl, curElem, isGroup, groupHjdVolumeAndModule, arrRuleByDefine2, quotaResult, tempstr)
                        colZDYDE.Add(tempRet, tempstr) '自定义定额
                        colZDYQD.Add(quotaResult, tempstr) '自定义清单
                    End If

                ' This item runs the same volume routine as the item above, with the same argument
                ' pattern.
                Case "基础圈梁等面积"
                    If isQDDERule = False Then Continue For
                    Dim arrRuleByDefine1 As ArrayList = Nothing
                    Dim arrRuleByDefine2 As ArrayList = Nothing
                    If GetUserDefineRule(curTypeStr, tempstr, arrRuleByDefine1, arrRuleByDefine2) Then
                        CalcJclHjdVol(curElem, colHostJcl, curElem, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, tempRet, tempstr)
                        colZDYDE.Add(tempRet, tempstr) '自定义定额
                        colZDYQD.Add(tempRet, tempstr) '自定义清单
                    Else
                        CalcJclHjdVol(curElem, colHostJcl, curElem, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, tempRet, tempstr)
                        CalcJclHjdVol(curElem, colHostJcl, curElem, isGroup, groupHjdVolumeAndModule, arrRuleByDefine2, quotaResult, tempstr)
                        colZDYDE.Add(tempRet, tempstr) '自定义定额
                        colZDYQD.Add(quotaResult, tempstr) '自定义清单
                    End If

                ' Same paired-coefficient scheme as the 基础圈梁临边长 case, but each coefficient runs
                ' CalcJclHjdArea, with curElem passed as both the opening and the single-element
                ' input.
                Case "基础圈梁不等面积"
                    tempRet.formula = ""
                    tempRet.result = 0
                    'Key =小标题，值=计算结果
                    Dim colBasicDefineRetResultWithKey As New Collection
                    Dim colAdditionDefineRetResultWithKey As New Collection
                    If isQDDERule = False Then Continue For

                    Dim arrRuleByDefine1 As System.Collections.ArrayList = Nothing
                    Dim arrRuleByDefine2 As System.Collections.ArrayList = Nothing

                    Dim extRetResultWithKey1 As Collection = Nothing
                    Dim extRetResultWithKey2 As Collection = Nothing
                    GetItemAddValue(CurType, tempstr, CensusStr.门洞添加面积, extRetResultWithKey1, extRetResultWithKey2)

                    '判断是否指定为用户定义规范
                    Dim tempExtRetResultWithKey As Collection
                    If GetUserDefineRule(curTypeStr, tempstr, arrRuleByDefine1, arrRuleByDefine2) Then
                        tempExtRetResultWithKey = New Collection
                        If extRetResultWithKey1.Count > 0 Then
                            For i As Integer = 1 To extRetResultWithKey1.Count Step 2
                                If tempExtRetResultWithKey.Contains(extRetResultWithKey1(i)) Then
                                    quotaResult = tempExtRetResultWithKey(extRetResultWithKey1(i)).Copy
                                    colAdditionDefineRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i + 1))
                                Else
                                    Dim temparea As Double = extRetResultWithKey1(i)
                                    CalcJclHjdArea(temparea, curElem, colHostJcl, jclHjdModuleFace, curElem, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, quotaResult, tempstr)
                                    colAdditionDefineRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i + 1))
                                    tempExtRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i))
                                End If
                            Next
                        End If
                        If extRetResultWithKey2.Count > 0 Then
                            For i As Integer = 1 To extRetResultWithKey2.Count Step 2
                                If tempExtRetResultWithKey.Contains(extRetResultWithKey2(i)) Then
                                    tempRet = tempExtRetResultWithKey(extRetResultWithKey2(i)).Copy
                                    colBasicDefineRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i + 1))
                                Else
                                    Dim temparea As Double = extRetResultWithKey2(i)
                                    CalcJclHjdArea(temparea, curElem, colHostJcl, jclHjdModuleFace, curElem, isGroup, groupHjdVolumeAndModule, arrRuleByDefine2, tempRet, tempstr)
                                    colBasicDefineRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i + 1))
                                    tempExtRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i))
                                End If
                            Next
                        End If
                        colZDYDE.Add(colAdditionDefineRetResultWithKey, tempstr) '自定义定额
                        colZDYQD.Add(colBasicDefineRetResultWithKey, tempstr) '自定义清单
                    Else
                        Dim tempAddRetResultWithKey As New Collection '存储已计算过的结果集合
                        If extRetResultWithKey1.Count > 0 Then
                            For i As Integer = 1 To extRetResultWithKey1.Count Step 2
                                If tempAddRetResultWithKey.Contains(extRetResultWithKey1(i)) Then
                                    quotaResult = tempAddRetResultWithKey(extRetResultWithKey1(i)).Copy
                                    colAdditionDefineRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i + 1))
                                Else
                                    Dim temparea As Double = extRetResultWithKey1(i)
                                    CalcJclHjdArea(temparea, curElem, colHostJcl, jclHjdModuleFace, curElem, isGroup, groupHjdVolumeAndModule, arrRuleByDefine1, quotaResult, tempstr)
                                    colAdditionDefineRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i + 1))
                                    tempAddRetResultWithKey.Add(quotaResult.Copy, extRetResultWithKey1(i))
                                End If
                            Next
                        End If

                        Dim tempBasicRetResultWithKey As New Collection '存储已计算过的结果集合
                        If extRetResultWithKey2.Count > 0 Then
                            For i As Integer = 1 To extRetResultWithKey2.Count Step 2
                                If tempBasicRetResultWithKey.Contains(extRetResultWithKey2(i)) Then
                                    tempRet = tempBasicRetResultWithKey(extRetResultWithKey2(i)).Copy
                                    colBasicDefineRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i + 1))
                                Else
                                    Dim temparea As Double = extRetResultWithKey2(i)
                                    CalcJclHjdArea(temparea, curElem, colHostJcl, jclHjdModuleFace, curElem, isGroup, groupHjdVolumeAndModule, arrRuleByDefine2, tempRet, tempstr)

                                    colBasicDefineRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i + 1))
                                    tempBasicRetResultWithKey.Add(tempRet.Copy, extRetResultWithKey2(i))
                                End If
                            Next
                        End If
                        colZDYDE.Add(colAdditionDefineRetResultWithKey, tempstr) '自定义定额
                        colZDYQD.Add(colBasicDefineRetResultWithKey, tempstr) '自定义清单
                    End If

                ' Lengths come from CalcJclHjdLen, which measures curEle directly and uses the
                ' rule list only to decide whether colMtj is deducted.
                Case "基础圈梁临底长度"
                    tempRet.formula = ""
                    tempRet.result = 0
                    If isQDDERule = False Then Continue For

                    Dim arrRuleByDefine1 As System.Collections.ArrayList = Nothing
                    Dim arrRuleByDefine2 As System.Collections.ArrayList = Nothing
                    If GetUserDefineRule(curTypeStr, tempstr, arrRuleByDefine1, arrRuleByDefine2) Then
                        CalcJclHjdLen(colHostJcl, arrRuleByDefine1, tempRet, tempstr)
                        colZDYDE.Add(tempRet, tempstr) '自定义定额
                        colZDYQD.Add(tempRet, tempstr) '自定义清单
                    Else
                        CalcJclHjdLen(colHostJcl, arrRuleByDefine1, tempRet, tempstr)
                        CalcJclHjdLen(colHostJcl, arrRuleByDefine2, quotaResult, tempstr)
                        colZDYDE.Add(tempRet, tempstr) '自定义定额
                        colZDYQD.Add(quotaResult, tempstr) '自定义清单
                    End If

                ' The joint length from above is doubled. For example, 1.2 m gives the formula
                ' "长度1.2×2" and the result 2.4. Without the user-defined-rule flag, only the
                ' deduction step fills the result.
                Case "干挂湿接头长度"
                    If PubModule.IsUserDefineRule Then
                        tempRet.formula = "长度" & CTDbl(waterStopLength) & "×2"
                        tempRet.result = waterStopLength * 2
                    End If

                    '获取扣减工程量
                    GetDedectionsCheckContent(curEle, tpCol, CurType, tempstr, tempRet)
                    colZDYDE.Add(tempRet, tempstr) '自定义定额
                    colZDYQD.Add(tempRet, tempstr) '自定义清单

                ' Unknown item names produce a cleared result that is not stored.
                Case Else
                    tempRet.formula = ""
                    tempRet.result = 0
            End Select

        Next

        ' The collected results are processed only when isQDDERule is set, in the order shown.
        If isQDDERule Then
            GetItemResult(colZDYDE, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colZDYQD, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colZDYDE, colZDYQD)
            GetEnterpriseResult(colZDYQD)

        End If
    End Sub


    ''' <summary>
    ''' 提取基坑门洞平面图形的最大面域，并根据与基坑的高差扩展
    ''' </summary>
    ''' <param name="hjdElem">电梯门洞</param>
    ''' <param name="graphy">得到的面域图元</param>
    ''' <param name="notOverCuttingArea">高差引起的附加面积</param>
    ''' <remarks></remarks>
    Public Sub ConstructSinkingHJDAreaGraphy(hjdElem As Autodesk.Revit.DB.Element, ByRef graphy As CadLib.GraphicsBlock, ByRef notOverCuttingArea As Double)
        ' The element's sinking-area property must contain "基坑". Otherwise the sub returns and
        ' leaves graphy and notOverCuttingArea unchanged.
        Dim equipStr As String = RevitLib.RevitDBOClass.GetProperValue(hjdElem, PubModule.m_doc, DTMPropStr.sinkingAreaByRevisionEle)
        If equipStr IsNot Nothing AndAlso equipStr.Contains("基坑") Then
        Else
            Exit Sub
        End If

        ' graphy is set to the largest area graphic before the later checks, so any early exit
        ' from here on still returns that unwidened area.
        Dim maxLine As CadLib.GraphicsBlock = RevitLib.CalcGeometry2D.GetMaxAreaGraphy(PubModule.m_doc, PubModule.m_app, hjdElem)
        If maxLine Is Nothing Then Exit Sub
        graphy = maxLine

        ' The connected element is stored as a numeric id string. A missing or non-numeric value
        ' keeps the unwidened area.
        Dim stFilledRegionType As String = RevitLib.RevitDBOClass.GetProperValue(hjdElem, PubModule.m_doc, DTMPropStr.sinkingHJDConnEle)
        If stFilledRegionType Is Nothing OrElse stFilledRegionType.Length = 0 OrElse IsNumeric(stFilledRegionType) = False Then Exit Sub

        '得到连接的基坑图元
        Dim posedge As Autodesk.Revit.DB.Element = m_doc.GetElement(New ElementId(CInt(stFilledRegionType)))
        Dim posedgeudHeight As Double = 0
        Dim posedgeabsHeight As Double = 0
        ' The connected element's heights come from GetBoardAbsoluteUDHeight, and the opening's
        ' from GetQFAbsoluteUDHeight. Note the differing argument order of the two out values.
        GetBoardAbsoluteUDHeight(m_doc, posedge, posedgeudHeight, posedgeabsHeight)

        '得到门洞图元的标高
        Dim hjdUidHeight As Double = 0
        Dim hjdAbsAbsHeight As Double = 0
        GetQFAbsoluteUDHeight(m_doc, m_app, hjdElem, hjdAbsAbsHeight, hjdUidHeight)
        ' ysh is the absolute height gap between the connected element and the opening. Gaps under
        ' 1 keep the unwidened area.
        Dim ysh As Double = Math.Abs(posedgeabsHeight - hjdAbsAbsHeight)

        If ysh < 1 Then Exit Sub

        '获取组件的定位图元
        Dim curElemGraphy As CadLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, hjdElem)

        Dim lineArr As Collection = TransAreaobjToLineObj(maxLine)
        If lineArr Is Nothing OrElse lineArr.Count = 0 Then Exit Sub

        ' The boundary sides parallel to the location graphic are collected. Widening needs
        ' exactly two of them, so any other count exits.
        Dim sameLineArr As New Collection
        For Each lineObj As CadLib.GraphicsBlock In lineArr
            Dim isSame As Boolean = GraphicsMathLib.LayerObjectClass.IsParallelObj(curElemGraphy, lineObj)
            If isSame Then sameLineArr.Add(lineObj)
        Next

        If sameLineArr.Count <> 2 Then
            Exit Sub
        End If

        ' The distance between the two parallel sides is the inner width. A width under 1 is
        ' treated as degenerate and exits.
        Dim innerWaterStopLength As Double = BaseGraphy.GetTowObjDist(sameLineArr(1), sameLineArr(2))
        If innerWaterStopLength < 1 Then
            Exit Sub
        End If
        ' The location graphic is grown by half the width plus the height gap on each side. For
        ' example, a width of 1000 and ysh of 300 give an offset of 800.
        Dim fotLine As CadLib.GraphicsBlock = BaseGraphy.GetAreaObj(curElemGraphy, CInt(innerWaterStopLength / 2 + ysh))
        If fotLine Is Nothing Then
            Exit Sub
        End If
        graphy = fotLine
        ' The extra area is a trapezoid whose parallel sides are w and w + 2·ysh, with height ysh.
        ' For w = 1000 and ysh = 300 it is (1000 + 1000 + 600) × 300 / 2 = 390,000.
        notOverCuttingArea = (innerWaterStopLength + innerWaterStopLength + ysh * 2) * ysh / 2

    End Sub

    '获取组合构件中的门头线图元及所有基础圈梁构件
    Private Sub GetHjdInGroup(doc As Autodesk.Revit.DB.Document, elem As Autodesk.Revit.DB.Element, ByRef mtjHjd As Autodesk.Revit.DB.Element,
                               ByRef colJclHjd As Collection)
        ' colJclHjd is always replaced with a new collection. mtjHjd is left as passed when no
        ' member qualifies.
        colJclHjd = New Collection
        If TypeOf elem Is Autodesk.Revit.DB.Group Then
            Dim ids As List(Of ElementId) = CType(elem, Autodesk.Revit.DB.Group).GetMemberIds
            Dim jclHjdElem As Autodesk.Revit.DB.Element = Nothing
            Dim hostElem As Autodesk.Revit.DB.Element = Nothing
            Dim id_classification As String = String.Empty
            For Each id As ElementId In ids
                jclHjdElem = doc.GetElement(id)
                ' Only family instances are considered, and a member without a host is skipped.
                If jclHjdElem Is Nothing OrElse TypeOf jclHjdElem Is Autodesk.Revit.DB.FamilyInstance = False Then Continue For

                hostElem = GetComponentHost(jclHjdElem)
                If hostElem Is Nothing Then Continue For

                ' Classification is read from the host, not the member, using the "Classification"
                ' key.
                id_classification = ElevationLib.MemoryProperDataClass.GetComponentClassName(hostElem, doc, "Classification")
                Select Case id_classification
                    Case CensusStr.基础圈梁
                        colJclHjd.Add(jclHjdElem)
                    Case CensusStr.门头线
                        ' If several members are hosted on CensusStr.门头线, the last one in member
                        ' order wins.
                        mtjHjd = jclHjdElem
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获得门洞模数面，此门洞可以是组合式的也可以是单个的门洞
    ''' </summary>
    ''' <param name="hjd">门洞组件</param>
    ''' <returns>门洞模数面</returns>
    ''' <remarks></remarks>
    Private Function GetHJDModuleFaces(hjd As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.FaceArray
        ' An element with no solid yields an empty array, which the callers treat as "no module
        ' faces".
        Dim rstArr As New Autodesk.Revit.DB.FaceArray
        Dim hjdSolid As Autodesk.Revit.DB.Solid = ExtraSolid(hjd)
        If hjdSolid Is Nothing Then Return rstArr
        ' Without a LocationCurve, every face of the solid counts, including horizontal ones.
        If hjd.Location Is Nothing OrElse TypeOf hjd.Location Is Autodesk.Revit.DB.LocationCurve = False Then
            For Each f As Autodesk.Revit.DB.Face In hjdSolid.Faces
                rstArr.Append(f)
            Next
        Else

            Dim cve As Autodesk.Revit.DB.Curve = Nothing

            ' The reference curve comes from the element itself when its host is classified
            ' CensusStr.门头线, and from the host's LocationCurve otherwise.
            If IsMtjHjd(m_doc, hjd) Then
                cve = CType(hjd.Location, LocationCurve).Curve
            Else
                Dim host As Autodesk.Revit.DB.Element = GetComponentHost(hjd)
                If host IsNot Nothing Then
                    If host.Location IsNot Nothing AndAlso TypeOf host.Location Is LocationCurve Then
                        cve = CType(host.Location, LocationCurve).Curve
                    End If
                End If
            End If


            ' With a curve found, horizontal planar faces are removed. Without one, the loop below
            ' keeps all faces.
            If cve IsNot Nothing Then
                Dim stPt As Autodesk.Revit.DB.XYZ = cve.GetEndPoint(0)
                Dim edPt As Autodesk.Revit.DB.XYZ = cve.GetEndPoint(1)
                cve.MakeUnbound()

                For Each f As Autodesk.Revit.DB.Face In hjdSolid.Faces
                    If TypeOf f Is Autodesk.Revit.DB.PlanarFace = True Then
                        ' A planar face has a constant normal, so sampling it at UV (0.5, 0.5) is
                        ' enough. Normals with Z within PRECISION of +1 or −1 mark top and bottom
                        ' faces. Non-planar faces are always kept.
                        If Math.Abs(f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                            Math.Abs(f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z + 1) < PRECISION Then Continue For
                    End If
                    rstArr.Append(f)
                Next

                Return rstArr
            End If

            For Each f As Autodesk.Revit.DB.Face In hjdSolid.Faces
                rstArr.Append(f)
            Next
        End If

        Return rstArr
    End Function

    ''' <summary>
    ''' 获得门洞模数面（排除上下底面）
    ''' </summary>
    ''' <param name="hjdSolid">门洞Solid实体</param>
    ''' <returns>门洞模数面</returns>
    ''' <remarks></remarks>
    Private Function GetHJDModuleFaces(hjdSolid As Autodesk.Revit.DB.Solid) As Autodesk.Revit.DB.FaceArray
        ' Same horizontal-face filter as the Element overload, with no location check. A Nothing
        ' solid returns an empty array.
        Dim rstArr As New Autodesk.Revit.DB.FaceArray
        If hjdSolid Is Nothing Then Return rstArr

        For Each f As Autodesk.Revit.DB.Face In hjdSolid.Faces
            If TypeOf f Is Autodesk.Revit.DB.PlanarFace = True Then
                If Math.Abs(f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                    Math.Abs(f.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z + 1) < PRECISION Then Continue For
            End If
            rstArr.Append(f)
        Next

        Return rstArr
    End Function

    ''' <summary>
    ''' 获得门头线、基础圈梁的挑檐度、口水洞距、滴水线、混凝土类型
    ''' </summary>
    ''' <param name="doc">项目信息</param>
    ''' <param name="hjd">门洞首要构件（门头线、基础圈梁）</param>
    ''' <param name="colCrossMtj">门头线集合对象，便于判断是否有该族类进行相交</param>
    ''' <param name="colCrossJcl">基础圈梁集合对象，便于判断是否有该族类进行相交</param>
    ''' <returns>门洞属性</returns>
    ''' <remarks></remarks>
    Private Function GetHJDProperty(doc As Autodesk.Revit.DB.Document, hjd As Autodesk.Revit.DB.Element,
                                     colCrossMtj As Collection, colCrossJcl As Collection) As HJDProperty
        ' Only a hosted family instance gets properties. Anything else, including Nothing, returns
        ' all defaults.
        Dim rstProperty As New HJDProperty
        If TypeOf hjd Is Autodesk.Revit.DB.FamilyInstance Then
            Dim host As Autodesk.Revit.DB.Element = GetComponentHost(hjd)
            If host IsNot Nothing Then
                Dim hostClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(host, doc, "Classification")
                Dim hjdTQDStr As String = String.Empty

                ' The host's category decides which field group is read from the host. The other
                ' group is read from the first element of the other category whose solid
                ' intersects the opening.
                If hostClassName = censusStr.基础圈梁 Then
                    '计算基础圈梁属性
                    GetTQD(host, "", rstProperty.jclTQD, rstProperty.jclKSDJ, hjdTQDStr, rstProperty.jclHNTType)
                    rstProperty.jclMsx = IsMs(hjdTQDStr)

                    If colCrossMtj IsNot Nothing Then
                        For Each mtjElem As Autodesk.Revit.DB.Element In colCrossMtj
                            ' Only the first intersecting element is used, because of the Exit
                            ' For. Later intersecting elements do not change the properties.
                            If Intersect.IsSolidIntersect(hjd, mtjElem) = True Then
                                GetTQD(mtjElem, "", rstProperty.mtjTQD, rstProperty.mtjKSDJ, hjdTQDStr, rstProperty.mtjHNTType)
                                rstProperty.mtjMsx = IsMs(hjdTQDStr)
                                Exit For
                            End If
                        Next
                    End If
                ElseIf hostClassName = censusStr.门头线 Then
                    '计算门头线属性
                    GetTQD(host, "", rstProperty.mtjTQD, rstProperty.mtjKSDJ, hjdTQDStr, rstProperty.mtjHNTType)
                    rstProperty.mtjMsx = IsMs(hjdTQDStr)

                    If colCrossJcl IsNot Nothing Then
                        For Each jclElem As Autodesk.Revit.DB.Element In colCrossJcl
                            If Intersect.IsSolidIntersect(hjd, jclElem) = True Then
                                GetTQD(jclElem, "", rstProperty.jclTQD, rstProperty.jclKSDJ, hjdTQDStr, rstProperty.jclHNTType)
                                rstProperty.jclMsx = IsMs(hjdTQDStr)
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If

        Return rstProperty
    End Function

    ''' <summary>
    ''' 获取详图门洞同层的门头线、基础圈梁及其属性
    ''' </summary>
    ''' <param name="doc">项目信息</param>
    ''' <param name="hjd">门洞首要构件（详图）</param>
    ''' <param name="colCrossMtj">门头线集合对象</param>
    ''' <param name="colCrossJcl">基础圈梁集合对象</param>
    ''' <param name="colHostMtj">存储同层门头线</param>
    ''' <param name="colHostJcl">存储同层基础圈梁</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHJDProperty(doc As Autodesk.Revit.DB.Document, hjd As Autodesk.Revit.DB.Element,
                                    colCrossMtj As Collection, colCrossJcl As Collection,
                                    colHostMtj As Collection, colHostJcl As Collection) As HJDProperty
        ' Same-level elements are detected by level and added to the caller's host collections,
        ' which CalcDBHJD passes on to the Calc* methods.
        Dim rstProperty As New HJDProperty

        ' A detail whose level cannot be found returns defaults and leaves both host collections
        ' empty.
        Dim hjdLevel As Autodesk.Revit.DB.Level = GetFilledRegionHJDLevel(hjd)
        If hjdLevel Is Nothing Then Return rstProperty

        Dim hjdTQDStr As String = String.Empty
        For Each mtjElem As Autodesk.Revit.DB.Element In colCrossMtj
            Dim mtjHostLevel As Autodesk.Revit.DB.Element = Elevation.GetGirderElementElevation(PubModule.m_doc, mtjElem, listProjectLevel)
            ' Level ids are compared as integers. Each matching element overwrites the mtj fields,
            ' so the last same-level element's properties remain.
            If mtjHostLevel IsNot Nothing AndAlso mtjHostLevel.Id.IntegerValue = hjdLevel.Id.IntegerValue Then
                '加入到门头线集合
                colHostMtj.Add(mtjElem)

                GetTQD(mtjElem, "", rstProperty.mtjTQD, rstProperty.mtjKSDJ, hjdTQDStr, rstProperty.mtjHNTType)
                rstProperty.mtjMsx = IsMs(hjdTQDStr)
            End If
        Next

        For Each jclElem As Autodesk.Revit.DB.Element In colCrossJcl
            Dim jclHostLevel As Autodesk.Revit.DB.Element = Elevation.GetGirderElementElevation(PubModule.m_doc, jclElem, listProjectLevel)
            If jclHostLevel IsNot Nothing AndAlso jclHostLevel.Id.IntegerValue = hjdLevel.Id.IntegerValue Then
                '加入到基础圈梁集合
                colHostJcl.Add(jclElem)

                GetTQD(jclElem, "", rstProperty.jclTQD, rstProperty.jclKSDJ, hjdTQDStr, rstProperty.jclHNTType)
                rstProperty.jclMsx = IsMs(hjdTQDStr)
            End If
        Next

        Return rstProperty
    End Function

    ''' <summary>
    ''' 功能：计算一个附加门洞对于一个基础圈梁的内部体积及模数
    ''' </summary>
    ''' <param name="jclHjd">基础圈梁门洞</param>
    ''' <param name="colCrossMtj">已经按层计算的门头线集合</param>
    ''' <param name="colCrossJcl">已经按层计算的基础圈梁集合</param>
    ''' <returns>体积及模数</returns>
    ''' <remarks></remarks>
    Private Function GetSingleJclHjdVolumeAndModule(jclHjd As Autodesk.Revit.DB.Element, hjdModuleFace As Autodesk.Revit.DB.FaceArray,
                                                    colCrossMtj As Collection, colCrossTXJC As Collection, colCrossJcl As Collection) As VolumeModuleInfo
        ' The element's solid is reduced step by step: first by the union of colCrossMtj, then by
        ' the union of colCrossTXJC. Only what remains is intersected with the union of
        ' colCrossJcl for interJCLVol and passed to MTJClass for interJCLModule.
        Dim rstVm As New VolumeModuleInfo

        '基础圈梁的Solid实体
        Dim jclSolid As Autodesk.Revit.DB.Solid = ExtraSolid(jclHjd)
        If jclSolid Is Nothing Then Return rstVm

        Dim solid0 As Autodesk.Revit.DB.Solid = jclSolid
        Dim mtjJclSolid As Autodesk.Revit.DB.Solid = Nothing
        Dim calcMtjJclSolid As Autodesk.Revit.DB.Solid = Nothing

        '计算与门头线相交的部分，需要减去
        If colCrossMtj IsNot Nothing AndAlso colCrossMtj.Count > 0 Then
            ' Intersect.GetUnionSolid is seeded with the first element of the collection
            ' (Collection indexes start at 1) and merges the rest of the collection into it.
            mtjJclSolid = Intersect.GetUnionSolid(CType(colCrossMtj(1), Autodesk.Revit.DB.Element), colCrossMtj)
            If mtjJclSolid IsNot Nothing Then
                '获取相交的门头线Solid
                Dim interMtjSolid As Autodesk.Revit.DB.Solid = Intersect.GetIntersectSolid(solid0, mtjJclSolid)

                Dim dijclSolid As Autodesk.Revit.DB.Solid = Intersect.GetDifferenceSolid(solid0, mtjJclSolid)
                If dijclSolid IsNot Nothing Then
                    solid0 = dijclSolid
                End If
                calcMtjJclSolid = mtjJclSolid
            End If
        End If

        '计算与填心角柱相交的部分
        Dim txJclSolid As Autodesk.Revit.DB.Solid = Nothing
        If colCrossTXJC IsNot Nothing AndAlso colCrossTXJC.Count > 0 Then
            txJclSolid = Intersect.GetUnionSolid(CType(colCrossTXJC(1), Autodesk.Revit.DB.Element), colCrossTXJC)
            If txJclSolid IsNot Nothing Then
                '获取相交的填心角柱Solid
                Dim interTXJCSolid As Autodesk.Revit.DB.Solid = Intersect.GetIntersectSolid(solid0, txJclSolid)

                Dim dijclSolid As Autodesk.Revit.DB.Solid = Intersect.GetDifferenceSolid(solid0, txJclSolid)
                If dijclSolid IsNot Nothing Then
                    solid0 = dijclSolid
                End If
                calcMtjJclSolid = Intersect.GetDifferenceSolid(txJclSolid, calcMtjJclSolid)
            End If
        End If

        '计算与基础圈梁相交的集合，分别计算体积和模数。
        Dim mullionlSolid As Autodesk.Revit.DB.Solid = Nothing
        Dim jclHjdInterSolid As Autodesk.Revit.DB.Solid = Nothing
        Dim lstCrossSolidInfo As Collection = Nothing
        Dim mullionHjdInterSolid As Autodesk.Revit.DB.Solid = Nothing
        ' The overlap with the JCL union gives the volume, and GetSolidIntersectSolid gives
        ' per-element overlap information for the module step.
        If colCrossJcl IsNot Nothing AndAlso colCrossJcl.Count > 0 Then
            mullionlSolid = Intersect.GetUnionSolid(CType(colCrossJcl(1), Autodesk.Revit.DB.Element), colCrossJcl)
            If mullionlSolid IsNot Nothing Then
                jclHjdInterSolid = Intersect.GetIntersectSolid(solid0, mullionlSolid)

                lstCrossSolidInfo = Intersect.GetSolidIntersectSolid(solid0, colCrossJcl)

                ' Cubic feet are turned into m³ with 0.3048³, which is about 0.0283168.
                If jclHjdInterSolid IsNot Nothing Then rstVm.interJCLVol = jclHjdInterSolid.Volume * 0.3048 * 0.3048 * 0.3048

                Dim dijclSolid As Autodesk.Revit.DB.Solid = Intersect.GetDifferenceSolid(solid0, mullionlSolid)
                If dijclSolid IsNot Nothing Then solid0 = dijclSolid

                mullionHjdInterSolid = Intersect.GetDifferenceSolid(mullionlSolid, calcMtjJclSolid)
            End If
        End If

        If hjdModuleFace Is Nothing OrElse hjdModuleFace.Size = 0 Then Return rstVm

        '计算附加洞门与基础圈梁碰撞的模数
        Dim mtjHjdModule As New MTJClass '用于计算公式的实例
        Dim hjdAxisX As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线X轴
        Dim hjdAxisY As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线Y轴
        Dim hjdXRef As Double = 0.0  '面域的水平参考值
        Dim hjdYRef As Double = 0.0 '面域的垂直参考值
        Dim hjdXYZRef As String = "XZ"  '面域所在平面
        Dim hjdAxisInfo As New MTJClass.AxisInformation '面域对应的Axis

        Dim tpObjLst As Collection = Nothing '返回的扣除后的面域
        If hjdModuleFace Is Nothing OrElse hjdModuleFace.Size = 0 Then Return rstVm

        ' Each module face is mapped to a 2D reference frame, converted to a graphic, and passed
        ' to MTJClass. Its overlap area is added into interJCLModule. Faces that fail conversion
        ' or have no module face are skipped.
        For Each moduleFace As Autodesk.Revit.DB.Face In hjdModuleFace
            GetRelativeCoordinate(moduleFace, hjdAxisX, hjdAxisY, hjdYRef, hjdXRef, hjdXYZRef)

            hjdAxisInfo.axisX = hjdAxisX
            hjdAxisInfo.axisY = hjdAxisY
            hjdAxisInfo.yRef = hjdYRef
            hjdAxisInfo.xRef = hjdXRef
            hjdAxisInfo.xyzRef = hjdXYZRef

            '转换3D到2D
            Dim hjdModuleGraphy As CadLib.GraphicsBlock = Transform3DTo2DGraphy(moduleFace, hjdAxisX, hjdAxisY, hjdXYZRef, hjdXRef, hjdYRef)
            If hjdModuleGraphy Is Nothing Then Continue For

            '计算面域扣除后的核心区面域和扣除部分的面域
            Dim tpOverArr As CadLib.GraphicsBlock() = Nothing
            tpObjLst = mtjHjdModule.GetModuleFace(mullionHjdInterSolid, lstCrossSolidInfo, moduleFace)
            If tpObjLst Is Nothing OrElse tpObjLst.Count = 0 Then Continue For

            Dim tpMullionHjdOverArr As CadLib.GraphicsBlock() = Nothing
            rstVm.interJCLModule += mtjHjdModule.GetModuleOverArea(hjdModuleGraphy, tpOverArr, moduleFace, mullionHjdInterSolid, lstCrossSolidInfo, hjdAxisInfo, tpMullionHjdOverArr)
            If tpMullionHjdOverArr IsNot Nothing Then mtjHjdModule.AddTwoAreaGraphys(tpOverArr, tpMullionHjdOverArr)

        Next

        Return rstVm
    End Function

    Private Function GetJclHjdSubVol(hjdSolid As Autodesk.Revit.DB.Solid, colCrossMtj As Collection,
                                     colCrossTXJC As Collection, ByVal col3DCheckId As Collection, calcItem As String) As Object
        Dim rstVm As New VolumeModuleInfo '用于返回除碰撞以外的计扣数值
        ' The whole solid counts as the 基础圈梁 volume: cubic feet times 0.3048³. For example, 10 ft³
        ' gives 0.283 m³.
        If hjdSolid Is Nothing Then Return rstVm

        '计算附加洞与基础圈梁碰撞的体积
        rstVm.interJCLVol = hjdSolid.Volume * 0.3048 * 0.3048 * 0.3048

        Dim colSlidVol As New Collection '存储实体与实体碰撞的Id、体积
        ' Overlaps with each deduction set are divided by 1000³ before being stored. Both calls
        ' share colSlidVol, whose id/volume records go to AddErrorInfo.
        rstVm.interMtjVol = GetIntersectVolume(colCrossMtj, hjdSolid, colSlidVol, col3DCheckId, False) / 1000 / 1000 / 1000 '获取门头线碰撞

        rstVm.interTXJCVol = GetIntersectVolume(colCrossTXJC, hjdSolid, colSlidVol, col3DCheckId, False) / 1000 / 1000 / 1000 '填心角柱碰撞
        ' col3DCheckId is passed ByVal, but a Collection is a reference type, so ids that
        ' GetIntersectVolume adds are still visible to the caller.
        AddErrorInfo(curEle, colSlidVol, calcItem) '添加错误信息

        Return rstVm
    End Function

    ''' <summary>
    ''' 计算附加门洞与基础圈梁碰撞面域模数的面积求和
    ''' </summary>
    ''' <param name="hjdSolid">门洞实体</param>
    ''' <param name="colCrossMtj">已经按层计算的门头线集合</param>
    ''' <param name="col3DCheckId">3D体积检测用的集合</param>
    ''' <param name="calcItem">计算项目名称</param>
    ''' <returns>碰撞的表面积及模数</returns>
    ''' <remarks></remarks>
    Private Function GetJclHjdSubArea(hjdSolid As Autodesk.Revit.DB.Solid, hjdModuleFace As Autodesk.Revit.DB.FaceArray,
                                      colCrossMtj As Collection, colCrossJCL As Collection, colCrossTXJC As Collection,
                                      col3DCheckId As Collection, calcItem As String) As Object
        ' Three deduction sets are resolved per face by priority (1 colCrossMtj, 2 colCrossJCL, 3
        ' colCrossTXJC). Each area left to a priority is added to the matching module field in m².
        Dim rstVm As New VolumeModuleInfo
        If hjdSolid Is Nothing Then Return rstVm

        '将门洞投影并排除碰撞区域，计算面域内的模数与投影面积
        Dim LineBlockList As New Collection
        Dim mtjARRList As New List(Of CptLib.SolidInfo) '与门头线碰撞的几何体信息
        Dim mtjDifSolidARRList As New List(Of CptLib.SolidInfo) '与门头线差集的几何体信息
        ' All three calls append to the same LineBlockList, which is reported once through
        ' AddErrorInfo at the end.
        GetInterAndDiffSolid(hjdSolid, colCrossMtj, mtjARRList, mtjDifSolidARRList, LineBlockList, False)

        Dim jclARRList As New List(Of CptLib.SolidInfo)
        Dim jclDifSolidARRList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(hjdSolid, colCrossJCL, jclARRList, jclDifSolidARRList, LineBlockList, False)

        Dim txjcARRList As New List(Of CptLib.SolidInfo)
        Dim txjcDifSolidARRList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(hjdSolid, colCrossTXJC, txjcARRList, txjcDifSolidARRList, LineBlockList, False)

        Dim hjdAxisX As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线X轴
        Dim hjdAxisY As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线Y轴
        Dim hjdOriginPt As Autodesk.Revit.DB.XYZ = Nothing
        Dim hjdVectorX As Autodesk.Revit.DB.XYZ = Nothing
        Dim hjdVectorY As Autodesk.Revit.DB.XYZ = Nothing
        Dim hjdXRef As Double = 0.0  '面域的水平参考值
        Dim hjdYRef As Double = 0.0 '面域的垂直参考值
        Dim hjdXYZRef As String = "XZ"  '面域所在平面
        Dim hjdAxisInfo As New MTJClass.AxisInformation '面域对应的Axis

        For Each moduleFace As Autodesk.Revit.DB.Face In hjdModuleFace
            ' Non-planar faces are skipped entirely. Horizontal ones are flagged because they are
            ' converted to 2D without the face's reference frame.
            If TypeOf moduleFace Is Autodesk.Revit.DB.PlanarFace Then
                Dim isUpDownFace As Boolean = False '标记是否为上下底面
                If Math.Abs(moduleFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                    Math.Abs(moduleFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z + 1) < PRECISION Then isUpDownFace = True

                ' A face whose reference frame cannot be built stops the whole method. The totals
                ' gathered so far are returned, and AddErrorInfo is skipped.
                If GetRelativeCoordinate(moduleFace, hjdAxisX, hjdAxisY, hjdOriginPt, hjdVectorX, hjdVectorY, hjdXYZRef) = False Then Return rstVm

                hjdAxisInfo.axisX = hjdAxisX
                hjdAxisInfo.axisY = hjdAxisY
                hjdAxisInfo.originPt = hjdOriginPt
                hjdAxisInfo.vectorX = hjdVectorX
                hjdAxisInfo.vectorY = hjdVectorY
                hjdAxisInfo.yRef = hjdYRef
                hjdAxisInfo.xRef = hjdXRef
                hjdAxisInfo.xyzRef = hjdXYZRef

                '转换3D到2D
                Dim overObjsArr As CptLib.GraphicsWithHole() = Nothing
                If isUpDownFace = True Then
                    CalcTransform.TransformFaceToAreaGraphy(moduleFace, overObjsArr)
                Else
                    CalcTransform.TransformFaceToAreaGraphy(moduleFace, hjdAxisInfo, overObjsArr)
                End If

                ' A face that yields no 2D regions also ends the method early with the partial
                ' totals.
                If overObjsArr Is Nothing Then
                    Return rstVm
                Else
                    For Each groupObj As CptLib.GraphicsWithHole In overObjsArr
                        '计算面域扣除后的核心区面域和扣除部分的面域
                        Dim 所有碰撞结果 As List(Of CptLib.BasicOverObjClass1) = Nothing

                        ' The priority number given to each call is what the Select Case below
                        ' uses to decide which module field receives the area.
                        GetAreaGraphyParam(groupObj, moduleFace, isUpDownFace, mtjDifSolidARRList, mtjARRList, hjdAxisInfo, 1, 所有碰撞结果)
                        GetAreaGraphyParam(groupObj, moduleFace, isUpDownFace, jclDifSolidARRList, hjdAxisInfo, 2, 所有碰撞结果)
                        GetAreaGraphyParam(groupObj, moduleFace, isUpDownFace, txjcDifSolidARRList, hjdAxisInfo, 3, 所有碰撞结果)

                        If 所有碰撞结果 Is Nothing OrElse 所有碰撞结果.Count = 0 Then Continue For

                        Dim baseOverObj As CptLib.BasicOverObjClass1 = New CptLib.BasicOverObjClass1 With {.priority = 0, .obj = groupObj}

                        Dim hjdSubIdResult As List(Of CptLib.BasicOverObjClass) = Nothing
                        ' GetModuleOverObj resolves the overlaps against the whole region
                        ' (priority 0), producing the pieces assigned to each priority.
                        GetModuleOverObj(baseOverObj, 所有碰撞结果, hjdSubIdResult)

                        If hjdSubIdResult Is Nothing OrElse hjdSubIdResult.Count = 0 Then Continue For


                        For Each result As CptLib.BasicOverObjClass In hjdSubIdResult
                            ' 2D areas are divided by 1000², so 250,000 becomes 0.25 m².
                            Dim resultArea As Double = result.obj.CalcArea / 1000 / 1000
                            Select Case result.priority
                                Case 1
                                    rstVm.interMtjModule += resultArea
                                Case 2
                                    rstVm.interJCLModule += resultArea
                                Case 3
                                    rstVm.interTXJCModule += resultArea
                            End Select

                            ' Each colliding element id is recorded once, keyed by its string
                            ' form, so the same element met on several faces is not added twice.
                            If col3DCheckId.Contains(result.id.ToString) = False Then
                                col3DCheckId.Add(result.id, result.id.ToString)
                            End If
                        Next
                    Next
                End If
            End If
        Next

        '添加错误信息
        AddErrorInfo(curEle, LineBlockList, calcItem)

        Return rstVm
    End Function


    ''' <summary>
    ''' 计算门洞与门头线、基础圈梁、填心角柱碰撞面域的面积
    ''' </summary>
    ''' <param name="hjdSolid">实体对象</param>
    ''' <param name="hjdModuleFace">面域对象</param>
    ''' <param name="colCrossMtj">门头线碰撞</param>
    ''' <param name="colCrossJCL">基础圈梁碰撞</param>
    ''' <param name="colCrossTXJC">填心角柱碰撞</param>
    ''' <param name="col3DCheckId">碰撞的检测体集合</param>
    ''' <param name="calcItem">指定项目名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMTJHjdSubArea(hjdSolid As Autodesk.Revit.DB.Solid, hjdModuleFace As Autodesk.Revit.DB.FaceArray,
                                     colCrossMtj As Collection, colCrossJCL As Collection, colCrossTXJC As Collection,
                                    col3DCheckId As Collection, calcItem As String) As Object
        ' Follows the same face-by-face priority scheme as GetJclHjdSubArea. Here the priority-1
        ' call is given only the difference list for colCrossMtj.
        Dim rstVm As New VolumeModuleInfo
        If hjdSolid Is Nothing Then Return rstVm

        '将门洞投影并排除碰撞区域，计算面域内的模数与投影面积
        Dim lineBlockList As New Collection
        Dim mtjSolidInfoList As New List(Of CptLib.SolidInfo) '与门头线碰撞的几何体信息
        Dim mtjDifSolidInfoList As New List(Of CptLib.SolidInfo) '与门头线差集的几何体信息
        GetInterAndDiffSolid(hjdSolid, colCrossMtj, mtjSolidInfoList, mtjDifSolidInfoList, lineBlockList, False)

        Dim jclSolidInfoList As New List(Of CptLib.SolidInfo)
        Dim jclDifSolidInfoList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(hjdSolid, colCrossJCL, jclSolidInfoList, jclDifSolidInfoList, lineBlockList, False)

        Dim txjcSolidInfoList As New List(Of CptLib.SolidInfo)
        Dim txjcDifSolidInfoList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(hjdSolid, colCrossTXJC, txjcSolidInfoList, txjcDifSolidInfoList, lineBlockList, False)

        Dim hjdAxisX As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线X轴
        Dim hjdAxisY As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线Y轴
        Dim hjdOriginPt As Autodesk.Revit.DB.XYZ = Nothing
        Dim hjdVectorX As Autodesk.Revit.DB.XYZ = Nothing
        Dim hjdVectorY As Autodesk.Revit.DB.XYZ = Nothing
        Dim hjdXRef As Double = 0.0  '面域的水平参考值
        Dim hjdYRef As Double = 0.0 '面域的垂直参考值
        Dim hjdXYZRef As String = "XZ"  '面域所在平面
        Dim hjdAxisInfo As New MTJClass.AxisInformation ' 创建面域的axisInfo

        For Each moduleFace As Autodesk.Revit.DB.Face In hjdModuleFace
            If TypeOf moduleFace Is Autodesk.Revit.DB.PlanarFace Then
                Dim isUpDownFace As Boolean = False '标记是否为上下底面
                If Math.Abs(moduleFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                    Math.Abs(moduleFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z + 1) < PRECISION Then isUpDownFace = True

                If GetRelativeCoordinate(moduleFace, hjdAxisX, hjdAxisY, hjdOriginPt, hjdVectorX, hjdVectorY, hjdXYZRef) = False Then Return rstVm

                hjdAxisInfo.axisX = hjdAxisX
                hjdAxisInfo.axisY = hjdAxisY
                hjdAxisInfo.originPt = hjdOriginPt
                hjdAxisInfo.vectorX = hjdVectorX
                hjdAxisInfo.vectorY = hjdVectorY
                hjdAxisInfo.yRef = hjdYRef
                hjdAxisInfo.xRef = hjdXRef
                hjdAxisInfo.xyzRef = hjdXYZRef

                '转换3D到2D，水平面与垂直面分别处理
                Dim overObjsArr As CptLib.GraphicsWithHole() = Nothing
                If isUpDownFace = True Then
                    CalcTransform.TransformFaceToAreaGraphy(moduleFace, overObjsArr)
                Else
                    CalcTransform.TransformFaceToAreaGraphy(moduleFace, hjdAxisInfo, overObjsArr)
                End If

                If overObjsArr Is Nothing Then
                    Return rstVm
                Else
                    For Each groupObj As CptLib.GraphicsWithHole In overObjsArr
                        '计算面域扣除后的核心区面域和扣除部分的面域
                        Dim 所有碰撞结果 As List(Of CptLib.BasicOverObjClass1) = Nothing

                        GetAreaGraphyParam(groupObj, moduleFace, isUpDownFace, mtjDifSolidInfoList, hjdAxisInfo, 1, 所有碰撞结果)
                        GetAreaGraphyParam(groupObj, moduleFace, isUpDownFace, jclDifSolidInfoList, hjdAxisInfo, 2, 所有碰撞结果)
                        GetAreaGraphyParam(groupObj, moduleFace, isUpDownFace, txjcDifSolidInfoList, hjdAxisInfo, 3, 所有碰撞结果)

                        If 所有碰撞结果 Is Nothing OrElse 所有碰撞结果.Count = 0 Then Continue For

                        Dim baseOverObj As CptLib.BasicOverObjClass1 = New CptLib.BasicOverObjClass1 With {.priority = 0, .obj = groupObj}

                        Dim hjdSubIdResult As List(Of CptLib.BasicOverObjClass) = Nothing
                        GetModuleOverObj(baseOverObj, 所有碰撞结果, hjdSubIdResult)

                        If hjdSubIdResult Is Nothing OrElse hjdSubIdResult.Count = 0 Then Continue For


                        For Each result As CptLib.BasicOverObjClass In hjdSubIdResult
                            Dim resultArea As Double = result.obj.CalcArea / 1000 / 1000
                            Select Case result.priority
                                Case 1
                                    rstVm.interMtjModule += resultArea
                                Case 2
                                    rstVm.interJCLModule += resultArea
                                Case 3
                                    rstVm.interTXJCModule += resultArea
                            End Select

                            If col3DCheckId.Contains(result.id.ToString) = False Then
                                col3DCheckId.Add(result.id, result.id.ToString)
                            End If
                        Next
                    Next
                End If
            End If
        Next

        '添加错误信息
        AddErrorInfo(curEle, lineBlockList, calcItem)

        Return rstVm
    End Function

    ''' <summary>
    ''' 计算一个附加门洞对于一个门头线的内部体积及模数
    ''' </summary>
    ''' <param name="jclHjd">门洞图元</param>
    ''' <param name="colCrossMtj">已经按层计算的门头线集合</param>
    ''' <returns>体积及模数</returns>
    ''' <remarks></remarks>
    Private Function GetSingleMtjHjdVolumeAndModule(jclHjd As Autodesk.Revit.DB.Element, hjdModuleFace As Autodesk.Revit.DB.FaceArray,
                                                    colCrossMtj As Collection) As VolumeModuleInfo
        ' The element's solid is intersected with the union of colCrossMtj for interMtjVol, and
        ' that same intersection is passed to MTJClass for each module face to build
        ' interMtjModule.
        Dim rstVm As New VolumeModuleInfo

        '门洞的Solid实体
        Dim jclSolid As Autodesk.Revit.DB.Solid = ExtraSolid(jclHjd)
        If jclSolid Is Nothing Then Return rstVm
        Dim solid0 As Autodesk.Revit.DB.Solid = jclSolid


        '计算与门头线相交的体积
        Dim mtjSolid As Autodesk.Revit.DB.Solid = Nothing
        Dim interMtjSolid As Autodesk.Revit.DB.Solid = Nothing
        If colCrossMtj IsNot Nothing AndAlso colCrossMtj.Count > 0 Then
            mtjSolid = Intersect.GetUnionSolid(CType(colCrossMtj(1), Autodesk.Revit.DB.Element), colCrossMtj)
            If mtjSolid IsNot Nothing Then
                '获取相交的门头线Solid
                interMtjSolid = Intersect.GetIntersectSolid(solid0, mtjSolid)
                If interMtjSolid IsNot Nothing Then rstVm.interMtjVol = interMtjSolid.Volume * 0.3048 * 0.3048 * 0.3048

                Dim dijclSolid As Autodesk.Revit.DB.Solid = Intersect.GetDifferenceSolid(solid0, mtjSolid)
                If dijclSolid IsNot Nothing Then solid0 = dijclSolid
            End If
        End If


        If hjdModuleFace Is Nothing OrElse hjdModuleFace.Size = 0 Then Return rstVm

        '计算附加洞门与门头线碰撞的模数
        Dim mtjHjdModule As New MTJClass '用于计算公式的实例
        Dim hjdAxisX As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线X轴
        Dim hjdAxisY As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线Y轴
        Dim hjdXRef As Double = 0.0  '面域的水平参考值
        Dim hjdYRef As Double = 0.0 '面域的垂直参考值
        Dim hjdXYZRef As String = "XZ"  '面域所在平面
        Dim hjdAxisInfo As New MTJClass.AxisInformation '面域对应的Axis

        Dim tpObjLst As Collection = Nothing '返回的扣除后的面域
        If hjdModuleFace Is Nothing OrElse hjdModuleFace.Size = 0 Then Return rstVm

        For Each moduleFace As Autodesk.Revit.DB.Face In hjdModuleFace
            GetRelativeCoordinate(moduleFace, hjdAxisX, hjdAxisY, hjdYRef, hjdXRef, hjdXYZRef)

            hjdAxisInfo.axisX = hjdAxisX
            hjdAxisInfo.axisY = hjdAxisY
            hjdAxisInfo.yRef = hjdYRef
            hjdAxisInfo.xRef = hjdXRef
            hjdAxisInfo.xyzRef = hjdXYZRef

            '转换3D到2D
            Dim hjdModuleGraphy As CadLib.GraphicsBlock = Transform3DTo2DGraphy(moduleFace, hjdAxisX, hjdAxisY, hjdXYZRef, hjdXRef, hjdYRef)
            If hjdModuleGraphy Is Nothing Then Continue For

            '计算面域扣除后的核心区面域和扣除部分的面域
            tpObjLst = mtjHjdModule.GetModuleFace(Nothing, interMtjSolid, moduleFace)
            ' A face for which GetModuleFace finds nothing contributes no area.
            If tpObjLst Is Nothing OrElse tpObjLst.Count = 0 Then Continue For

            Dim tpOverArr As CadLib.GraphicsBlock() = Nothing
            rstVm.interMtjModule += mtjHjdModule.GetModuleOverArea(hjdModuleGraphy, Nothing, moduleFace, Nothing, interMtjSolid, hjdAxisInfo, tpOverArr)
        Next

        Return rstVm
    End Function

    ''' <summary>
    ''' 计算一个门洞与门头线相交的体积
    ''' </summary>
    ''' <param name="hjdSolid">门洞实体</param>
    ''' <param name="colCrossMtj">已经按层计算的门头线集合</param>
    ''' <returns>以体积的形式返回</returns>
    ''' <remarks></remarks>
    Private Function GetMtjHjdSubVol(hjdSolid As Autodesk.Revit.DB.Solid, colCrossMtj As Collection) As Object
        ' Only interMtjVol is filled: the overlap between hjdSolid and the union of colCrossMtj,
        ' in m³. Empty or Nothing inputs give zero.
        Dim rstVm As New VolumeModuleInfo
        If hjdSolid Is Nothing Then Return rstVm

        Dim solid0 As Autodesk.Revit.DB.Solid = hjdSolid
        Dim mtjSolid As Autodesk.Revit.DB.Solid = Nothing
        Dim currentSolid As Autodesk.Revit.DB.Solid = Nothing
        If colCrossMtj IsNot Nothing AndAlso colCrossMtj.Count > 0 Then
            mtjSolid = Intersect.GetUnionSolid(CType(colCrossMtj(1), Autodesk.Revit.DB.Element), colCrossMtj)
            If mtjSolid IsNot Nothing Then
                '获取相交的门头线Solid
                currentSolid = Intersect.GetIntersectSolid(solid0, mtjSolid)
                If currentSolid IsNot Nothing Then rstVm.interMtjVol = currentSolid.Volume * 0.3048 * 0.3048 * 0.3048

                Dim dijclSolid As Autodesk.Revit.DB.Solid = Intersect.GetDifferenceSolid(solid0, mtjSolid)
                If dijclSolid IsNot Nothing Then solid0 = dijclSolid
            End If
        End If

        Return rstVm
    End Function

    ''' <summary>
    ''' 计算组合电梯门洞中门头线及基础圈梁的体积与模数
    ''' </summary>
    ''' <param name="mtjHjd">组合中的门头线</param>
    ''' <param name="colJclHjd">组合中的基础圈梁</param>
    ''' <param name="colCrossMtj">已按层计算的门头线</param>
    ''' <param name="colCrossJcl">已按层计算的基础圈梁</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHjdVolumeAndModuleInGroup(mtjHjd As Autodesk.Revit.DB.Element, colJclHjd As Collection,
                                                  colCrossMtj As Collection, colCrossJcl As Collection) As VolumeModuleInfo
        ' Gathers the group's figures in two parts. The member hosted on CensusStr.门头线 gives
        ' interMtjVol and interMtjModule, and the members hosted on CensusStr.基础圈梁 give
        ' interJCLVol and interJCLModule after the mtj overlap is removed.
        Dim rstVm As New VolumeModuleInfo
        Dim calcHjdSolid As Autodesk.Revit.DB.Solid = Nothing '记录计算模数的Solid洞口

        Dim mtjSolid As Autodesk.Revit.DB.Solid = Nothing
        Dim mtjHjdModule As New MTJClass '用于计算公式的实例
        ' With no member hosted on CensusStr.门头线, both mtj figures stay 0 and only the JCL part
        ' runs.
        If mtjHjd IsNot Nothing Then
            Dim mtjModuleSolid As Autodesk.Revit.DB.Solid = Nothing

            '获取组合门洞中的门头线
            Dim mtjHjdSolid As Autodesk.Revit.DB.Solid = ExtraSolid(mtjHjd)

            If mtjHjdSolid IsNot Nothing Then
                calcHjdSolid = mtjHjdSolid

                If colCrossMtj IsNot Nothing AndAlso colCrossMtj.Count > 0 Then
                    mtjSolid = Intersect.GetUnionSolid(CType(colCrossMtj(1), Autodesk.Revit.DB.Element), colCrossMtj)
                    If mtjSolid IsNot Nothing Then
                        '获取相交的门头线Solid
                        mtjModuleSolid = Intersect.GetIntersectSolid(calcHjdSolid, mtjSolid)
                        If mtjModuleSolid IsNot Nothing Then rstVm.interMtjVol = mtjModuleSolid.Volume * 0.3048 * 0.3048 * 0.3048

                        Dim dijclSolid As Autodesk.Revit.DB.Solid = Intersect.GetDifferenceSolid(calcHjdSolid, mtjSolid)
                        If dijclSolid IsNot Nothing Then calcHjdSolid = dijclSolid
                    End If
                End If
            End If

            '获取门头线的面域，计算门头线模数
            Dim mtjModuleFace As Autodesk.Revit.DB.FaceArray = GetHJDModuleFaces(mtjHjd)
            ' Module faces come from the member itself through GetHJDModuleFaces(Element), so the
            ' horizontal-face filter depends on its location curve.
            If mtjModuleFace IsNot Nothing AndAlso mtjModuleFace.Size > 0 Then
                Dim mtjAxisX As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线X轴
                Dim mtjAxisY As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线Y轴
                Dim mtjXRef As Double = 0.0  '面域的水平参考值
                Dim mtjYRef As Double = 0.0 '面域的垂直参考值
                Dim mtjXYZRef As String = "XZ"  '面域所在平面
                Dim mtjAxisInfo As New MTJClass.AxisInformation '面域对应的Axis
                Dim mtjObjLst As Collection = Nothing

                For Each moduleFace As Autodesk.Revit.DB.Face In mtjModuleFace
                    GetRelativeCoordinate(moduleFace, mtjAxisX, mtjAxisY, mtjYRef, mtjXRef, mtjXYZRef)

                    mtjAxisInfo.axisX = mtjAxisX
                    mtjAxisInfo.axisY = mtjAxisY
                    mtjAxisInfo.yRef = mtjYRef
                    mtjAxisInfo.xRef = mtjXRef
                    mtjAxisInfo.xyzRef = mtjXYZRef

                    '转换3D到2D
                    Dim mtjModuleGraphy As CadLib.GraphicsBlock = Transform3DTo2DGraphy(moduleFace, mtjAxisX, mtjAxisY, mtjXYZRef, mtjXRef, mtjYRef)
                    If mtjModuleGraphy Is Nothing Then Continue For

                    mtjObjLst = mtjHjdModule.GetModuleFace(Nothing, mtjModuleSolid, moduleFace)
                    If mtjObjLst Is Nothing OrElse mtjObjLst.Count = 0 Then Continue For

                    Dim tpOverArr As CadLib.GraphicsBlock() = Nothing
                    rstVm.interMtjModule += mtjHjdModule.GetModuleOverArea(mtjModuleGraphy, Nothing, moduleFace, Nothing, mtjModuleSolid, mtjAxisInfo, tpOverArr)
                Next
            End If
        End If

        '提取基础圈梁的体积和模数
        If colJclHjd IsNot Nothing AndAlso colJclHjd.Count > 0 Then
            '计算连接后的Solid
            Dim jclHjdSolid As Autodesk.Revit.DB.Solid = Intersect.GetUnionSolid(CType(colJclHjd(1), Autodesk.Revit.DB.Element), colJclHjd)

            '获取合并基础圈梁的面域对象
            Dim hjdAllModuleFace As New Autodesk.Revit.DB.FaceArray
            Dim tpHjdModuleFace As Autodesk.Revit.DB.FaceArray = Nothing
            ' The module faces of every member are pooled, so the module step measures all members
            ' against the JCL overlap together.
            For Each jclHjdElem As Autodesk.Revit.DB.Element In colJclHjd
                tpHjdModuleFace = GetHJDModuleFaces(jclHjdElem)
                If tpHjdModuleFace IsNot Nothing AndAlso tpHjdModuleFace.Size > 0 Then
                    For Each f As Autodesk.Revit.DB.Face In tpHjdModuleFace
                        hjdAllModuleFace.Append(f)
                    Next
                End If
            Next

            ' calcHjdSolid restarts from the union of the members, and the result of the mtj step
            ' above does not carry over into it.
            If jclHjdSolid IsNot Nothing Then
                calcHjdSolid = jclHjdSolid

                '第一步先求与门头线碰撞部分的solid
                Dim currentSolid As Autodesk.Revit.DB.Solid = Nothing
                If colCrossMtj IsNot Nothing AndAlso colCrossMtj.Count > 0 Then
                    mtjSolid = Intersect.GetUnionSolid(CType(colCrossMtj(1), Autodesk.Revit.DB.Element), colCrossMtj)
                    If mtjSolid IsNot Nothing Then
                        '获取相交的门头线Solid
                        currentSolid = Intersect.GetIntersectSolid(calcHjdSolid, mtjSolid)

                        Dim dijclSolid As Autodesk.Revit.DB.Solid = Intersect.GetDifferenceSolid(calcHjdSolid, mtjSolid)
                        If dijclSolid IsNot Nothing Then calcHjdSolid = dijclSolid

                        ' currentSolid ends up as the whole colCrossMtj union, so the JCL overlap
                        ' passed to MTJClass is the JCL union minus that whole union.
                        currentSolid = mtjSolid
                    End If
                End If

                '计算与基础圈梁碰撞的Solid和模数
                Dim mullionSolid As Autodesk.Revit.DB.Solid = Nothing
                Dim jclHjdInterSolid As Autodesk.Revit.DB.Solid = Nothing
                Dim lstCrossSolidInfo As Collection = Nothing
                Dim mullionHjdInterSolid As Autodesk.Revit.DB.Solid = Nothing
                If colCrossJcl IsNot Nothing AndAlso colCrossJcl.Count > 0 Then
                    ' The overlap with the JCL union gives interJCLVol in m³, and per-element
                    ' overlap information is kept for the module step.
                    mullionSolid = Intersect.GetUnionSolid(CType(colCrossJcl(1), Autodesk.Revit.DB.Element), colCrossJcl)
                    If mullionSolid IsNot Nothing Then
                        jclHjdInterSolid = Intersect.GetIntersectSolid(calcHjdSolid, mullionSolid)

                        lstCrossSolidInfo = Intersect.GetSolidIntersectSolid(calcHjdSolid, colCrossJcl)

                        If jclHjdInterSolid IsNot Nothing Then rstVm.interJCLVol = jclHjdInterSolid.Volume * 0.3048 * 0.3048 * 0.3048

                        Dim dijclSolid As Autodesk.Revit.DB.Solid = Intersect.GetDifferenceSolid(calcHjdSolid, mullionSolid)
                        If dijclSolid IsNot Nothing Then calcHjdSolid = dijclSolid

                        mullionHjdInterSolid = Intersect.GetDifferenceSolid(mullionSolid, currentSolid)
                    End If
                End If

                Dim hjdAxisX As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线X轴
                Dim hjdAxisY As Autodesk.Revit.DB.Line = Nothing '面域参考平面基线Y轴
                Dim hjdXRef As Double = 0.0  '面域的水平参考值
                Dim hjdYRef As Double = 0.0 '面域的垂直参考值
                Dim hjdXYZRef As String = "XZ"  '面域所在平面
                Dim hjdAxisInfo As New MTJClass.AxisInformation '面域对应的Axis

                Dim tpObjLst As Collection = Nothing '返回的扣除后的面域

                If hjdAllModuleFace IsNot Nothing AndAlso hjdAllModuleFace.Size > 0 Then

                    For Each moduleFace As Autodesk.Revit.DB.Face In hjdAllModuleFace
                        GetRelativeCoordinate(moduleFace, hjdAxisX, hjdAxisY, hjdYRef, hjdXRef, hjdXYZRef)

                        hjdAxisInfo.axisX = hjdAxisX
                        hjdAxisInfo.axisY = hjdAxisY
                        hjdAxisInfo.yRef = hjdYRef
                        hjdAxisInfo.xRef = hjdXRef
                        hjdAxisInfo.xyzRef = hjdXYZRef

                        '转换3D到2D
                        Dim hjdModuleGraphy As CadLib.GraphicsBlock = Transform3DTo2DGraphy(moduleFace, hjdAxisX, hjdAxisY, hjdXYZRef, hjdXRef, hjdYRef)
                        If hjdModuleGraphy Is Nothing Then Continue For

                        '计算面域扣除后的核心区面域和扣除部分的面域
                        Dim tpOverArr As CadLib.GraphicsBlock() = Nothing
                        ' The same MTJClass instance used for the mtj faces computes the JCL
                        ' overlap area for each pooled face.
                        tpObjLst = mtjHjdModule.GetModuleFace(mullionHjdInterSolid, lstCrossSolidInfo, moduleFace)
                        If tpObjLst Is Nothing OrElse tpObjLst.Count = 0 Then Continue For

                        Dim tpMullionHjdOverArr As CadLib.GraphicsBlock() = Nothing
                        rstVm.interJCLModule += mtjHjdModule.GetModuleOverArea(hjdModuleGraphy, tpOverArr, moduleFace, mullionHjdInterSolid, lstCrossSolidInfo, hjdAxisInfo, tpMullionHjdOverArr)
                        If tpMullionHjdOverArr IsNot Nothing Then mtjHjdModule.AddTwoAreaGraphys(tpOverArr, tpMullionHjdOverArr)

                    Next

                End If
            End If

        End If

        Return rstVm
    End Function

    ''' <summary>
    ''' 获取湿接头的长度
    ''' </summary>
    ''' <param name="doc">当前文档信息</param>
    ''' <param name="hjd">电梯门洞构件</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetWaterStopLength(doc As Autodesk.Revit.DB.Document, hjd As Autodesk.Revit.DB.Element) As Double
        ' Only an element whose host is classified CensusStr.门头线 (read with the censusStr.所属类别
        ' key) returns a length. Any other element returns 0.
        Dim host As Autodesk.Revit.DB.Element = GetComponentHost(hjd)
        If host IsNot Nothing Then
            If ElevationLib.MemoryProperDataClass.GetComponentClassName(host, doc, censusStr.所属类别) = censusStr.门头线 Then
                Dim jcllen As CadLib.GraphicsBlock = Nothing
                ' The geometry is read from curEle and CurGraphy, not from hjd, so hjd decides
                ' only whether a length is returned.
                If TypeOf Me.curEle Is Autodesk.Revit.DB.DirectShape Then
                    '得到门头线的多个图元
                    Dim jclLine0 As CadLib.GraphicsBlock = Nothing
                    Dim jclLine1 As CadLib.GraphicsBlock = Nothing

                    For Each lineObj As CadLib.GraphicsBlock In CType(CurGraphy, CadLib.UnionBlock).data
                        If jclLine0 Is Nothing Then
                            jclLine0 = lineObj
                        ElseIf jclLine0.CalcLen > lineObj.CalcLen Then
                            jclLine1 = jclLine0
                            jclLine0 = lineObj
                        ElseIf jclLine1 Is Nothing OrElse jclLine1.CalcLen > lineObj.CalcLen Then
                            jclLine1 = lineObj
                        End If

                    Next
                    Dim pt0 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(jclLine0)
                    Dim pt1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(jclLine1)
                    jcllen = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt0, pt1)
                Else
                    jcllen = GetComponentLineGraphy(m_doc, m_app, curEle)
                End If
                ' The graphic length is divided by 1000 to give metres.
                Return jcllen.CalcLen / 1000
            End If
        End If

        Return 0
    End Function

    ''' <summary>
    ''' 判断洞门是否为门头线洞门（干挂式），不是则为基础圈梁
    ''' </summary>
    ''' <param name="doc">项目</param>
    ''' <param name="hjd">电梯门洞组件（可为详图）</param>
    ''' <returns>True门头线（干挂式）、False基础圈梁</returns>
    ''' <remarks></remarks>
    Private Function IsMtjHjd(doc As Autodesk.Revit.DB.Document, hjd As Autodesk.Revit.DB.Element) As Boolean
        ' Anything that is not a family instance returns False, including Nothing, FilledRegion,
        ' DirectShape and Group.
        If TypeOf hjd Is Autodesk.Revit.DB.FamilyInstance = False Then Return False

        Dim host As Autodesk.Revit.DB.Element = GetComponentHost(hjd)
        If host Is Nothing Then Return False

        ' The category is read from the host with the censusStr.所属类别 key. Any value other than
        ' CensusStr.门头线 counts as False.
        If ElevationLib.MemoryProperDataClass.GetComponentClassName(host, doc, censusStr.所属类别) = censusStr.门头线 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 获得与门洞相交的图元，按类别分别放置，便于判断
    ''' </summary>
    ''' <param name="doc">当前文档信息</param>
    ''' <param name="dbhjd">电梯门洞图元</param>
    ''' <remarks></remarks>
    Private Sub GetAllDBHJDInterElems(doc As Autodesk.Revit.DB.Document, dbhjd As Autodesk.Revit.DB.Element)
        ' Elements come from a bounding-box search around the opening. A Nothing list leaves the
        ' collections as InitIntersectComponent created them.
        Dim elems As List(Of Autodesk.Revit.DB.Element) = Intersect.GetAllIntersectElemInBox(doc, dbhjd, False, False, False)
        If elems Is Nothing Then Exit Sub

        For Each elem As Autodesk.Revit.DB.Element In elems
            ' The opening itself is excluded by comparing integer ids.
            If elem.Id.IntegerValue = dbhjd.Id.IntegerValue Then Continue For

            ' A SlabEdge is kept only when its category property is one of the two listed values.
            ' Any other SlabEdge is skipped entirely, including the classification sort below.
            If TypeOf elem Is Autodesk.Revit.DB.SlabEdge Then
                Dim tpClassfyStr As String = RevitLib.RevitDBOClass.GetProperValue(elem, doc, censusStr.所属类别)
                If tpClassfyStr Is Nothing OrElse (tpClassfyStr <> censusStr.洞边滴水线 AndAlso tpClassfyStr <> censusStr.窗边滴水线) Then Continue For
                colSlabEdge.Add(elem)
            End If

            ' Elements are sorted by classification into four collections. Elements of any other
            ' classification are not kept.
            Select Case ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, censusStr.所属类别)
                Case censusStr.门头线
                    colMtj.Add(elem)
                Case censusStr.端头柱
                    colDLJC.Add(elem)
                Case censusStr.填心角柱
                    colTXJC.Add(elem)
                Case censusStr.基础圈梁
                    colJCL.Add(elem)
            End Select
        Next
    End Sub


    ''' <summary>
    ''' 计算连接线上被门头线覆盖部分的扣减长度
    ''' </summary>
    ''' <param name="curEle">门洞图元</param>
    ''' <param name="lineGraphy">连接线</param>
    ''' <param name="MtjSubLen">碰撞门头线的扣减长度</param>
    ''' <remarks></remarks>
    Private Sub GetSubLen(curEle As Autodesk.Revit.DB.Element, lineGraphy As CadLib.GraphicsBlock, xs As Double, colCrossMTJ As Collection, ByRef MtjSubLen As Double)
        ' The deduction is added onto the caller's MtjSubLen, which is not reset here. With no
        ' elements to check, nothing changes.
        If colCrossMTJ Is Nothing OrElse colCrossMTJ.Count = 0 Then Exit Sub
        ' Holds the id of the connected element as text, so that element is excluded from the
        ' deduction by comparing string ids.
        Dim hjdDBFlag As String = RevitLib.RevitDBOClass.GetProperValue(curEle, PubModule.m_doc, DTMPropStr.sinkingHJDConnEle)
        Dim line公式 As New Collection
        line公式.Add(censusStr.门头线, censusStr.门头线, Nothing, Nothing)
        ' For model elements OwnerViewId is invalid, so GetElement returns Nothing and the model
        ' bounding box is used. View-specific elements use their owner view. Multiplying by 304.8
        ' gives heights in millimetres.
        Dim curBox As Autodesk.Revit.DB.BoundingBoxXYZ = curEle.get_BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
        Dim maxAbsHeight As Double = curBox.Max.Z * 304.8
        Dim minAbsHeight As Double = curBox.Min.Z * 304.8

        Dim interArea As New Collection
        If colCrossMTJ Is Nothing OrElse colCrossMTJ.Count = 0 Then Exit Sub
        For Each hostMtj As Autodesk.Revit.DB.Element In colCrossMTJ
            Dim tpId As Integer = hostMtj.Id.IntegerValue
            If tpId.ToString = hjdDBFlag Then Continue For '排除洞门本身关联的构件

            ' Family instances keep a factor of 1 and count as the same kind. Other elements take
            ' their factor from BoardClass.GetBoardXS.
            Dim maxHouDu As Double = 1
            '获取碰撞构件的系数
            If TypeOf hostMtj Is Autodesk.Revit.DB.FamilyInstance = False Then
                maxHouDu = BoardClass.GetBoardXS(hostMtj.Document, PubModule.m_app, hostMtj, False)
            End If
            ' With xs = 1, as both calls in this class pass, the first test is False and no
            ' element is skipped here.
            If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(maxHouDu - 1) < 0.0001 Then Continue For

            Dim udHeight As Integer = 0 : Dim absHeight As Integer = 0

            ' Same-kind elements use their stored heights. Others derive a top and bottom from the
            ' bounding box and the thickness for their type.
            If Math.Abs(maxHouDu - 1) < 0.0001 Then
                '表示是同类构件
                GetBoardAbsoluteUDHeight(m_doc, hostMtj, udHeight, absHeight)
            Else
                '不是同类构件
                Dim plyType As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, hostMtj)
                Dim hostBox As Autodesk.Revit.DB.BoundingBoxXYZ = hostMtj.get_BoundingBox(m_doc.GetElement(hostMtj.OwnerViewId))
                Dim maxAbsHeight1 As Double = hostBox.Max.Z * 304.8
                Dim minAbsHeight1 As Double = hostBox.Min.Z * 304.8

                ' With no thickness, the full box range is used. Otherwise the range is centred on
                ' the box. For a top of 3000, a bottom of 2800 and a thickness of 100, the range
                ' is 2950 to 2850.
                If plyType = 0 Then
                    udHeight = maxAbsHeight1
                    absHeight = minAbsHeight1
                Else
                    udHeight = (maxAbsHeight1 + minAbsHeight1 + plyType) / 2
                    absHeight = (maxAbsHeight1 + minAbsHeight1 - plyType) / 2
                End If

            End If
            Dim cof As Double = 0
            ' Only elements whose height range crosses the opening's box range are measured
            ' against the line.
            If BaseGraphy.IsCross(udHeight, absHeight, maxAbsHeight, minAbsHeight, cof) Then
                '符合条件获取碰撞构件最底面的区域面积
                Dim hostBottomAreaObj As CadLib.GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(hostMtj)

                If hostBottomAreaObj Is Nothing Then Continue For

                Dim overObjArr As CadLib.GraphicsBlock() = Nothing
                ' The pieces of the line that lie over the element's bottom area are the candidate
                ' deductions.
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, hostBottomAreaObj, overObjArr)

                '得到连接线与门头线相交部分
                If overObjArr IsNot Nothing Then
                    ' Each piece is stored as four consecutive entries (piece, top, bottom,
                    ' element id), the layout GetOrderObjParamWithoutRepeat expects.
                    For Each tpArea As CadLib.GraphicsBlock In overObjArr
                        interArea.Add(tpArea)
                        interArea.Add(udHeight)
                        interArea.Add(absHeight)
                        interArea.Add(hostMtj.Id.IntegerValue)
                    Next
                End If
            End If
        Next
        If interArea.Count = 0 Then Exit Sub

        '去除重叠部分
        Dim colRstArea As Collection = Nothing
        ' Overlapping pieces from different elements are resolved so each stretch of the line is
        ' counted at most once.
        GetOrderObjParamWithoutRepeat(lineGraphy, line公式, Nothing, Nothing, interArea, colRstArea)

        If colRstArea IsNot Nothing AndAlso colRstArea.Count > 0 Then
            ' The output keeps the four-entry layout with the id at i+3. Only pieces with a
            ' non-zero id whose element is classified CensusStr.门头线 add their length.
            For i As Integer = 1 To colRstArea.Count Step 4
                If colRstArea(i + 3) <> 0 AndAlso ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(colRstArea(i + 3)))), PubModule.m_doc, "Classification") = censusStr.门头线 Then
                    MtjSubLen = MtjSubLen + CType(colRstArea(i), CadLib.GraphicsBlock).CalcLen
                End If
            Next

        End If
    End Sub
End Class
