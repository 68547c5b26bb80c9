' Computes a per-wall height total for the current element and finds which slabs, ring beams and
' parapets belong to a selected fill element. Calc drives the run: it resets the shared component
' collections, gathers the elements intersecting curEle, sets positions and then calls CalcHJD1.
' CalcTWallLen turns each wall into one formula term and adds its value to a running total on
' calcResult. It also hands a local collection to GetWallLenParam and then to
' GetDedectionsCheckContent. The filled-region branch of GetHjdElem reads the shared collections
' that InitIntersectComponent resets, so its result depends on what has been added to them since
' the last reset.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports System.Math
Imports CptLib
Imports LockClass
Imports RevitLib.RevitDBOClass
Imports System.Windows.Forms

Imports CadLib
Imports GraphicsMathLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 计算女儿墙高度及长度
    ''' </summary>
    Private Sub CalcTWallLen(ByVal arrTWallHJD As Collection, ByVal walls() As Element, ByVal wallObjs() As GraphicsBlock, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Each rule collection stays Nothing unless its component name appears in arrRule, and
        ' GetWallLenParam receives Nothing for any rule left out.
        Dim arrRuleKPole As Collection = Nothing
        Dim arrRuleQZPole As Collection = Nothing
        Dim arrRuleKQPole As Collection = Nothing
        Dim arrRuleGPole As Collection = Nothing
        Dim arrRuleZP As Collection = Nothing
        Dim arrRuleTWall As Collection = Nothing
        Dim arrRuleDW As Collection = Nothing
        Dim arrRuleCol As Collection = Nothing
        Dim arrRuleGirder As Collection = Nothing
        Dim arrRuleFloor As Collection = Nothing
        Dim arrGJC As New Collection
        ''柱
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("框架柱") Then
                arrRuleKPole = colKPole
            End If
            If arrRule.Contains("构造柱") Then
                arrRuleQZPole = colQPole
            End If
            If arrRule.Contains("钢柱") Then
                arrRuleGPole = colGPole
            End If
            '汇总柱
            AddTwoCollection(arrRuleKPole, arrRuleQZPole, arrRuleKQPole)
            AddTwoCollection(arrRuleKQPole, arrRuleGPole, arrRuleZP)

            If arrRule.Contains("圈梁") Then
                arrRuleGirder = colGirder
            End If
            If arrRule.Contains("板") Then
                arrRuleFloor = colFloor
            End If
            If arrRule.Contains("女儿墙") Then
                arrRuleTWall = colTwall
            End If
            If arrRule.Contains("地梁") Then
            End If
            AddTwoCollection(arrRuleTWall, arrRuleCol, arrRuleDW)
        End If
        If Not arrTWallHJD Is Nothing AndAlso arrTWallHJD.Count > 0 Then
            If Not wallObjs Is Nothing Then
                ' walls is indexed with the same i as wallObjs, so it must have at least as many
                ' entries, with matching elements in the same positions.
                For i As Integer = 0 To wallObjs.Length - 1
                    Dim lenParam As TWallLenParam = Nothing
                    ' GetWallLenParam fills lenParam and also receives arrGJC, the collection
                    ' later passed to GetDedectionsCheckContent.
                    GetWallLenParam(arrRuleGirder, arrRuleFloor, arrRuleZP, arrRuleTWall, wallObjs(i), walls(i), lenParam, arrGJC)
                    '保存计算公式
                    calcResult.formula &= "+" & lenParam.name & "的高度" & CTDbl(lenParam.height / 1000) & "-圈梁的长度" & CTDbl(lenParam.girderLen / 1000) & "-女儿墙的长度" & CTDbl(lenParam.twallLen / 1000) & "-柱的长度" & CTDbl(lenParam.poleLen / 1000) & "-板的长度" & CTDbl(lenParam.boardLen / 1000) & ""
                    ' Each length is divided by 1000 before subtracting. For example, height 3000,
                    ' ring beam 300, parapet 0, column 200 and slab 120 give 3 - 0.3 - 0 - 0.2 -
                    ' 0.12 = 2.38 added to the total.
                    calcResult.result += lenParam.height / 1000 - lenParam.girderLen / 1000 - lenParam.twallLen / 1000 - lenParam.poleLen / 1000 - lenParam.boardLen / 1000
                Next
            End If
            ' Only one leading "+" is removed, so "+A...+B..." becomes "A...+B...". If formula
            ' already held text not starting with "+", nothing is stripped.
            If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = "+" Then
                calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
            End If
        End If
        ' This call runs even when arrTWallHJD is empty or wallObjs is Nothing, and in that case
        ' arrGJC is still empty.
        GetDedectionsCheckContent(curEle, arrGJC, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算
    ''' </summary>
    Public Overrides Sub Calc()
        ' Order matters here: the collections are recreated before intersecting elements are
        ' gathered, so results of a previous run do not leak into this one.
        Call InitIntersectComponent()
        Call GetLBQHJDInterElems(curEle.Document, curEle)
        Call SetPosValue(True)
        Call CalcHJD1()
    End Sub
    ''' <summary>
    ''' 初始化所有的组件集合 
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        ' Assigning a new instance drops everything collected before, while any other reference to
        ' an old collection keeps its old contents.
        colFloor = New Collection
        colGirder = New Collection
        colPole = New Collection
        colKQPole = New Collection
        colKPole = New Collection
        colGPole = New Collection
        colQPole = New Collection
        colTwall = New Collection
        colWall = New Collection
    End Sub
    ''' <summary>
    ''' 根据所选的闭合回填，分别获取该回填下的板，圈梁，女儿墙
    ''' </summary>
    ''' <param name="doc">文件</param>
    ''' <param name="elem">闭合回填</param>
    ''' <param name="arrGirderHJD">圈梁集合</param>
    ''' <param name="arrBoardHJD">板集合</param>
    ''' <param name="arrTWallHJD">女儿墙集合</param>
    Public Sub GetHjdElem(ByVal doc As Document, ByVal elem As Element, ByRef arrGirderHJD As Collection, ByRef arrBoardHJD As Collection, ByRef arrTWallHJD As Collection)
        ' The three outputs are always new collections, so callers get empty collections, not
        ' Nothing, when nothing matches or the method exits early.
        arrGirderHJD = New Collection
        arrBoardHJD = New Collection
        arrTWallHJD = New Collection

        '如果是组
        Dim judge As New Judgement
        ' For a group, only member family instances are considered. Each is resolved through doc,
        ' while its source element is looked up in PubModule.m_doc.
        If TypeOf elem Is Group Then
            Dim ids As New List(Of ElementId)
            Dim memIds As List(Of ElementId)
            If TypeOf elem Is Group Then
                memIds = CType(elem, Group).GetMemberIds()
                For Each id As ElementId In memIds
                    Dim member As Element = doc.GetElement(id)
                    If TypeOf member Is FamilyInstance Then
                        ids.Add(id)
                    End If
                Next
            End If
            If ids Is Nothing OrElse ids.Count = 0 Then Exit Sub
            For Each id As ElementId In ids
                Dim eleHjd As Element = doc.GetElement(id)
                If eleHjd Is Nothing Then Continue For
                ' The property "被组合ID" must hold the integer id of the source element, and CInt
                ' throws if the text is not numeric.
                Dim sSrcEleId As String = GetProperValue(eleHjd, PubModule.m_doc, "被组合" + "ID")
                If sSrcEleId Is Nothing OrElse sSrcEleId.Length = 0 Then Continue For
                Dim secElem As Element = PubModule.m_doc.GetElement(New ElementId(CInt(sSrcEleId)))
                If secElem Is Nothing Then Continue For
                Dim sName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(secElem, PubModule.m_doc, "构件类别")
                ' The checks run in the order slab, main girder, parapet, so an element passing
                ' several tests lands only in the first matching collection. Each match adds two
                ' entries, the fill element and then its source element, so every output
                ' collection holds pairs in that order.
                If judge.IsXJB(PubModule.m_doc, secElem) Then
                    arrBoardHJD.Add(eleHjd)
                    arrBoardHJD.Add(secElem)
                ElseIf judge.IsMainGirder(PubModule.m_doc, secElem) Then
                    arrGirderHJD.Add(eleHjd)
                    arrGirderHJD.Add(secElem)
                ElseIf IsTWall(secElem) Then
                    arrTWallHJD.Add(eleHjd)
                    arrTWallHJD.Add(secElem)
                End If
            Next
        ElseIf TypeOf elem Is FilledRegion Then
            ' A filled region has no source element. Instead its level is compared with the level
            ' of each shared parapet, slab and ring beam, and a missing level gives no results.
            Dim hjdLevel As Level = GetFilledRegionHJDLevel(elem)
            If hjdLevel Is Nothing Then Exit Sub
            For Each ele As Element In colTwall
                Dim eleLevel As Element = Elevation.GetGirderElementElevation(PubModule.m_doc, ele, PubModule.listProjectLevel)
                ' Parapets are compared on their own level. Slabs and ring beams below are first
                ' mapped through GetFormerLevel, so they match when that derived level equals the
                ' region's level.
                If eleLevel Is Nothing OrElse eleLevel.Id.IntegerValue <> hjdLevel.Id.IntegerValue Then Continue For
                ' The region itself is added once per matching element, so the same region can
                ' appear in many pairs.
                arrTWallHJD.Add(elem)
                arrTWallHJD.Add(ele)
            Next
            For Each ele As Element In colFloor
                Dim eleLevel As Element = Elevation.GetGirderElementElevation(PubModule.m_doc, ele, PubModule.listProjectLevel)
                eleLevel = Elevation.GetFormerLevel(doc, eleLevel, PubModule.listProjectLevel)
                If eleLevel Is Nothing OrElse eleLevel.Id.IntegerValue <> hjdLevel.Id.IntegerValue Then Continue For
                arrBoardHJD.Add(elem)
                arrBoardHJD.Add(ele)
            Next
            For Each ele As Element In colGirder
                Dim eleLevel As Element = Elevation.GetGirderElementElevation(PubModule.m_doc, ele, PubModule.listProjectLevel)
                eleLevel = Elevation.GetFormerLevel(doc, eleLevel, PubModule.listProjectLevel)
                If eleLevel Is Nothing OrElse eleLevel.Id.IntegerValue <> hjdLevel.Id.IntegerValue Then Continue For
                arrGirderHJD.Add(elem)
                arrGirderHJD.Add(ele)
            Next
        Else
            ' A single element follows the same lookup and classification as each group member. It
            ' exits rather than skipping when the property or the source element is missing.
            Dim sSrcEleId As String = GetProperValue(elem, PubModule.m_doc, "被组合" + "ID")
            If sSrcEleId Is Nothing OrElse sSrcEleId.Length = 0 Then Exit Sub
            Dim secElem As Element = PubModule.m_doc.GetElement(New ElementId(CInt(sSrcEleId)))
            If secElem Is Nothing Then Exit Sub
            If judge.IsXJB(PubModule.m_doc, secElem) Then
                arrBoardHJD.Add(elem)
                arrBoardHJD.Add(secElem)
            ElseIf judge.IsMainGirder(PubModule.m_doc, secElem) Then
                arrGirderHJD.Add(elem)
                arrGirderHJD.Add(secElem)
            ElseIf IsTWall(secElem) Then
                arrTWallHJD.Add(elem)
                arrTWallHJD.Add(secElem)
            End If
        End If
    End Sub
End Class
