' Gathers the beams linked to one element, sorts them into groups by class name and support-type
' lists, and passes each group through GetListGirderZz, which adds entries to AreObjList and
' leftRightList. GetBeamCol then cuts the element's extended location line into ordered
' NewGriderInfo records in reColObj. GetGirderBeamsType drops records that do not cross the
' element's line, and records that lie fully inside a non-parallel neighbouring member. If no
' record is left, one record for the whole element takes their place. GetZzEleList maps each
' record's element id to the ids of its left and right neighbours, and DelConterGrider trims a
' beam list by comparing rounded heights.
Imports Microsoft.VisualBasic.CompilerServices
Imports RebarFunc.ConnectCls
Imports SqlDB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports System.Math
Imports CadLib
Imports CadLib.ComponentClass
Imports GraphicsMathLib
Imports GraphicsMathLib.LayerObjectClass
Imports Graphics2DLib.Graphics2D
Imports CxGeometry
Imports RevitCXConversionLib.ConversionClass
Imports RebarEngine
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI.Selection.Selection
Imports System.Data.OleDb
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.DB.Structure.StructuralType
Imports RebarFunc.BtnSetUpInfoClass
Imports ElevationLib.ColumnClass
Imports CadLib.EntitySetClass
Imports SqlDbOperating.SqlDataBaseOperate
Imports BaseControlLib.SendNoteMessageForm
Imports CadLib.SolidGetClss
Imports GraphicsMathLib.ComponentMath
Imports Func
Imports GraphicsMathLib.ConverterM
Imports ElevationLib
Imports Graphics2DLib
Imports BaseControlLib
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Linq.Enumerable
Imports RebarEngine.SqlRebarData
Imports RevitLib

Partial Public Class RebarGriderClass

    ''' <summary>
    ''' Builds reColObj, the segment records for ele. ids must hold at least one id: its first and
    ''' last ids give the leftObj and rightObj graphics that are handed to PoleAndWall. rftemplist
    ''' gets the id of every linked element, and ids in delList are left out of the grouping.
    ''' </summary>
    Private Shared Sub GetGirderBeamsType(ByVal m_doc As Document, ByVal ele As Element, ByRef reColObj As Collection, ByRef listCol As Collection,
                                            ByVal ids As ElementId(),
                                            ByVal delList As List(Of String), ByVal IsWallAndPole As Boolean,
                                            ByVal ZzListObj As Dictionary(Of String, GraphicsBlock),
                                            ByVal FloorLevels As List(Of Level), ByVal SFYPXQWZZ As String,
                                            ByRef rftemplist As List(Of ElementId))
        ' Filled in place by each GetListGirderZz call below and read by GetBeamCol; leftRightList
        ' is filled by the same calls and used at the end to drop records.
        Dim AreObjList As New List(Of GriderZZClass) '区域连梁列表
        Dim leftRightList As New List(Of Element)
        '确定洞左右的梁，通过长度和类型判断
        Dim leftObj As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_doc.Application, m_doc.GetElement(ids(0)))
        Dim rightObj As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_doc.Application, m_doc.GetElement(ids(ids.Length - 1)))
        Dim floorNumber As Integer = 0
        ' The class name is read from the property named by rvGripStr index 24, and the enum names
        ' at other indexes are compared against it throughout.
        Dim className As String = RevitDBOClass.GetPropertyValue(ele, System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 24), m_doc)
        Dim thisHeight As Double = 0, thisHeightRft As Double = 0
        ' Fills both heights by reference: thisHeightRft goes later to DelConterGrider, and
        ' thisHeight goes to the DelGirderList overload that takes selfLingBeamObj.
        Call ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, ele, thisHeightRft, thisHeight)
        Dim elePloyline = Graphics2D.GetLocationGraphy(m_doc, m_doc.Application, ele)
        Dim elePLP1 As New PointDouble, elePLP2 As New PointDouble
        elePloyline.GetBegEndPoint(elePLP1, elePLP2)
        Dim elePLY As GraphicsBlock = Nothing
        ' For a polyline location, elePLY becomes one straight line between two points that
        ' GetExtendPt derives from the end points with a distance of 2000, so later overlap tests
        ' use a single segment; any other graphic is used unchanged.
        If TypeOf elePloyline Is PolyLineBlock Then
            Dim extendP1 As PointDouble = GetExtendPt(elePLP1, elePLP2, 2000)
            Dim extendP2 As PointDouble = GetExtendPt(elePLP2, elePLP1, 2000)
            elePLY = LayerObjectClass.ConstructGraphy(extendP1, extendP2)
        Else
            elePLY = elePloyline
        End If
        Dim leftEleList As New List(Of Element) 'ids左侧构建ID
        Dim rightEleList As New List(Of Element) 'ids右侧构建ID
        Dim sideBeamTypeName As String = ""
        ' floorNumber is the integer Id value of the level element, not a storey count, and it is
        ' used as the floor key in GetPudid and GetTypeNameBeamSub; the level returned must not be
        ' Nothing.
        Dim sidefloorlv As Element = RevitLib.RevitFloorClass.GetElemFloorLevel(m_doc, ele, FloorLevels)
        floorNumber = sidefloorlv.Id.IntegerValue
        Dim SideAllGirders As List(Of Element) = GetAllLinkElement(m_doc, ele, className, FloorClassDicEle)

        Dim linkGriderObjDict As New Dictionary(Of String, GraphicsBlock)
        ' Every linked id goes to rftemplist, even if it is excluded later; linkGriderObjDict
        ' keeps only ids that have a graphic in ZzListObj, and it skips duplicates.
        For Each ee3 As Element In SideAllGirders
            rftemplist.Add(ee3.Id)
            If ZzListObj.ContainsKey(ee3.Id.ToString) AndAlso (Not linkGriderObjDict.ContainsKey(ee3.Id.ToString)) Then linkGriderObjDict.Add(ee3.Id.ToString, ZzListObj(ee3.Id.ToString))
        Next
        Dim NewGirderBeamList As List(Of Element) = New List(Of Element)
        '清除不相关连梁-----------new function

        sideBeamTypeName = ""

        Dim ClassName1 As String = className
        ' For the class names at indexes 3 and 2, the per-floor subtype name takes the place of
        ' className as the SupportCol key; for other names sideBeamTypeName stays empty.
        If className = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 3) OrElse className = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 2) Then
            sideBeamTypeName = RebarDbClass.GetTypeNameBeamSub(className, floorNumber, ele)
            ClassName1 = sideBeamTypeName
        End If
        Dim mainingirderNameList As String = "" '主钢梁类型
        ' mainingirderNameList is a plain string, so the Contains tests below are substring
        ' matches; if ClassName1 is not a key, the string stays empty and every non-empty name
        ' fails those tests.
        If RebarEngine.RebarDbUtility.SupportCol.Contains(ClassName1) Then
            mainingirderNameList = RebarEngine.RebarDbUtility.SupportCol(ClassName1)  '梁柱不一样的，项目二支持
        End If

        ' Walks backward so that RemoveAt does not shift items still to be visited; each iteration
        ' removes at most one item, because the two branches test different class names.
        For ik As Integer = SideAllGirders.Count - 1 To 0 Step -1
            If delList.Contains(SideAllGirders(ik).Id.ToString) Then
                SideAllGirders.RemoveAt(ik)
                Continue For
            End If
            Dim gClassName As String = RevitDBOClass.GetPropertyValue(SideAllGirders(ik), System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 24), m_doc)
            ' With className at index 0, a neighbour named by index 7 moves to NewGirderBeamList
            ' only if its name appears in mainingirderNameList; otherwise it stays in
            ' SideAllGirders.
            If className = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 0) AndAlso gClassName = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 7) Then
                If mainingirderNameList.Contains(gClassName) = False Then Continue For
                NewGirderBeamList.Add(SideAllGirders(ik))
                SideAllGirders.RemoveAt(ik)
            End If
            ' For neighbours named by index 5, the type name is looked up first through the
            ' pudModelId built from the type id and floor, and GetTypeNameBeamSub is the fallback
            ' when that gives an empty string.
            If gClassName = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 5) Then
                Dim pudModelId As Integer = GetPudid(SideAllGirders(ik).GetTypeId.IntegerValue, floorNumber)
                Dim sideBeamTypeName1 As String = ""  '主钢梁类型
                RebarDbClass.GetValueByName(pudModelId, SideAllGirders(ik), System.Enum.GetName(GetType(RebarToSapSqlDb.rvTypeIdStr), 0), sideBeamTypeName1)
                If sideBeamTypeName1 = "" Then sideBeamTypeName1 = RebarDbClass.GetTypeNameBeamSub(gClassName, floorNumber, SideAllGirders(ik))

                If mainingirderNameList.Contains(sideBeamTypeName1) = False Then Continue For

                If (className = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 0) OrElse sideBeamTypeName1 = "") OrElse sideBeamTypeName1 = "" Then
                    NewGirderBeamList.Add(SideAllGirders(ik))
                    SideAllGirders.RemoveAt(ik)
                End If
            End If
        Next
        '--------------------
        rightEleList = New List(Of Element)
        ' rightEleList is simply the output of GetNoOverGraghyPole for the index-9 name over the
        ' remaining SideAllGirders, tested against elePLY.
        Call GetNoOverGraghyPole(m_doc, m_doc.Application, ele, System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 9), SideAllGirders, rightEleList, listCol, elePLY, linkGriderObjDict)

        Dim NewGirderBeamList1 As New List(Of Element)
        Dim name4 As String = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 4)
        ' NewGirderBeamList is replaced by the subset that GetNoOverGraghyPole keeps under the
        ' index-4 name.
        Call GetNoOverGraghyPole(m_doc, m_doc.Application, ele, name4, NewGirderBeamList, NewGirderBeamList1, listCol, elePLY, linkGriderObjDict)
        NewGirderBeamList = NewGirderBeamList1

        NewGirderBeamList1 = New List(Of Element)
        ' The same index-4 filter is run over SideAllGirders into a new list; SideAllGirders
        ' itself is left intact for the DelGirderList passes below.
        Call GetNoOverGraghyPole(m_doc, m_doc.Application, ele, name4, SideAllGirders, NewGirderBeamList1, listCol, elePLY, linkGriderObjDict)
        '连梁
        If className = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 3) Then
            ClassName1 = sideBeamTypeName
            If sideBeamTypeName = System.Enum.GetName(GetType(RebarToSapSqlDb.rvTypeIdStr), 7) Then
                GetListGirderZz(m_doc, m_doc.Application, ele, CType(rightEleList, IList(Of Element)), listCol, elePloyline, elePLY, AreObjList, leftRightList, True, ClassName1, className, floorNumber, delList, linkGriderObjDict)
                GetListGirderZz(m_doc, m_doc.Application, ele, CType(NewGirderBeamList1, IList(Of Element)), listCol, elePloyline, elePLY, AreObjList, leftRightList, True, ClassName1, className, floorNumber, delList, linkGriderObjDict)
            Else
                GetListGirderZz(m_doc, m_doc.Application, ele, CType(NewGirderBeamList1, IList(Of Element)), listCol, elePloyline, elePLY, AreObjList, leftRightList, True, ClassName1, className, floorNumber, delList, linkGriderObjDict)
                GetListGirderZz(m_doc, m_doc.Application, ele, CType(rightEleList, IList(Of Element)), listCol, elePloyline, elePLY, AreObjList, leftRightList, True, ClassName1, className, floorNumber, delList, linkGriderObjDict)
            End If
        Else
            GetListGirderZz(m_doc, m_doc.Application, ele, CType(NewGirderBeamList1, IList(Of Element)), listCol, elePloyline, elePLY, AreObjList, leftRightList, True, ClassName1, className, floorNumber, delList, linkGriderObjDict)
            GetListGirderZz(m_doc, m_doc.Application, ele, CType(rightEleList, IList(Of Element)), listCol, elePloyline, elePLY, AreObjList, leftRightList, True, ClassName1, className, floorNumber, delList, linkGriderObjDict)
        End If
        '生成连梁本身，主要是取高度=================
        Dim selfLingBeamObj As GraphicsBlock = BeamClass.ConstructGirder(m_doc, m_doc.Application, ele, 0.0)
        Dim newGirderList As New List(Of Element)

        ' The first overload picks from SideAllGirders into newGirderList using the index-11 name,
        ' SupportCol and SFYPXQWZZ; the next overload trims newGirderList against selfLingBeamObj
        ' and thisHeight before it is passed with False rather than True.
        DelGirderList(SideAllGirders, newGirderList, m_doc, m_doc.Application, listCol, ids, ele, ClassName1, System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 11), RebarEngine.RebarDbUtility.SupportCol, elePloyline, SFYPXQWZZ)

        Call DelGirderList(newGirderList, selfLingBeamObj, m_doc, m_doc.Application, listCol, ids, elePloyline, thisHeight, linkGriderObjDict)
        GetListGirderZz(m_doc, m_doc.Application, ele, CType(newGirderList, IList(Of Element)), listCol, elePloyline, elePLY, AreObjList, leftRightList, False, ClassName1, className, floorNumber, delList, linkGriderObjDict)

        ' Receives both lists together with the first and last id graphics, so NewGirderBeamList
        ' is processed only after PoleAndWall has had it.
        PoleAndWall(m_doc, m_doc.Application, NewGirderBeamList, newGirderList, listCol, leftObj, rightObj, delList, IsWallAndPole, floorNumber, className)

        GetListGirderZz(m_doc, m_doc.Application, ele, CType(NewGirderBeamList, IList(Of Element)), listCol, elePloyline, elePLY, AreObjList, leftRightList, True, ClassName1, className, floorNumber, delList, linkGriderObjDict)


        Dim newGirderList1 As New List(Of Element)
        '删除拐角梁
        DelGirderList(SideAllGirders, newGirderList1, m_doc, m_doc.Application, listCol, ids, ele, ClassName1, System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 10), RebarEngine.RebarDbUtility.SupportCol, elePloyline, "")

        ' The height filter runs before the selfLingBeamObj trim and uses thisHeightRft rather
        ' than thisHeight.
        DelConterGrider(m_doc, m_doc.Application, newGirderList1, thisHeightRft, listCol, ClassName1, floorNumber)
        Call DelGirderList(newGirderList1, selfLingBeamObj, m_doc, m_doc.Application, listCol, ids, elePloyline, thisHeight, linkGriderObjDict)
        GetListGirderZz(m_doc, m_doc.Application, ele, CType(newGirderList1, IList(Of Element)), listCol, elePloyline, elePLY, AreObjList, leftRightList, False, ClassName1, className, floorNumber, delList, linkGriderObjDict)

        If className = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 3) Then
            '获取没有上图层的梁--项目一为连梁
            Dim NewGirderBeamList2 As New List(Of Element)
            ' Extra pass used only for the index-3 class name: it filters by the Prj2 name and
            ' passes sideBeamTypeName as the class argument.
            Call GetNoOverGraghyPole(m_doc, m_doc.Application, ele, System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), Prj2), SideAllGirders, NewGirderBeamList2, listCol, elePLY, linkGriderObjDict)
            GetListGirderZz(m_doc, m_doc.Application, ele, CType(NewGirderBeamList2, IList(Of Element)), listCol, elePloyline, elePLY, AreObjList, leftRightList, True, sideBeamTypeName, className, floorNumber, delList, linkGriderObjDict)

        End If
        '柱子

        GetBeamCol(m_doc, m_doc.Application, AreObjList, elePloyline, ele, reColObj)

        '删除不与连梁相碰的柱子
        Dim objCount As Integer = reColObj.Count
        ' Collection is 1-based, and walking from Count down to 1 keeps Remove(ig) from shifting
        ' records not yet checked; a record stays only if GetCrossPartObj finds an overlap with
        ' elePloyline.
        For ig As Integer = objCount To 1 Step -1
            Dim newInof As NewGriderInfo = reColObj.Item(ig)
            Dim crossObj As GraphicsBlock = LayerObjectClass.GetCrossPartObj(elePloyline, newInof.Obj.lineObj)
            If crossObj Is Nothing Then
                reColObj.Remove(ig)
            End If
        Next

        '删除与梁交叉的柱子
        '钢构柱---------
        Dim columnCol As New Collection
        ' A record is removed when its line lies fully inside the graphic of some leftRightList
        ' member without being parallel to it; Exit For stops at the first such member so the
        ' record is removed only once.
        For ig As Integer = reColObj.Count To 1 Step -1
            Dim newInfo As NewGriderInfo = reColObj.Item(ig)
            For iiki As Integer = 0 To leftRightList.Count - 1
                Dim columnObj As GraphicsBlock = Nothing
                ' className is overwritten here, and no earlier use of it follows.
                className = RevitDBOClass.GetPropertyValue(leftRightList.Item(iiki), System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 24), m_doc)
                ' Members whose name contains the index-10 or index-11 name, other than the
                ' index-5 name, get a beam graphic; the rest use GetGraphy, with the skew-column
                ' top face as the fallback when GetGraphy returns Nothing.
                If (className.Contains(System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 10)) OrElse
                    className.Contains(System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 11))) AndAlso
                    className <> System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 5) Then
                    columnObj = BeamClass.ConstructGirder(m_doc, m_doc.Application, leftRightList.Item(iiki), 0.0)
                Else
                    Call Graphics2D.GetGraphy(m_doc, m_doc.Application, leftRightList.Item(iiki), columnObj)
                    If columnObj Is Nothing Then
                        columnObj = Graphics2D.GetSkewColumnTopFace(doc, m_doc.Application, leftRightList.Item(iiki))
                    End If
                End If
                If IsFullContain(columnObj, newInfo.Obj.lineObj) Then
                    If Not IsParallelObj(columnObj, newInfo.Obj.lineObj) Then
                        reColObj.Remove(ig)
                        Exit For
                    End If
                End If
            Next
        Next

        ' If every record was dropped, one record covering ele's whole location line with no
        ' neighbours replaces the empty collection, so callers always get at least one record.
        If reColObj.Count = 0 Then
            Dim newGriderObj As New NewGriderInfo
            Dim areObj1 As GraphicsBlock = BeamClass.ConstructGirder(m_doc, m_doc.Application, ele, elePloyline)
            newGriderObj.ObjeleIdSet(ele.Id.IntegerValue).ObjelementSet(ele).ObjlineObjSet(elePloyline).ObjareObjSet(areObj1).leftObjSet(Nothing).rightObjSet(Nothing)
            reColObj = New Collection
            reColObj.Add(newGriderObj)
        End If
    End Sub

    ''' <summary>
    ''' Extends lineObj by 50, cuts it by the AreObjList areas through BeamFragment, and orders the
    ''' pieces with OrderObjParam. It turns each BeamDataClass into a NewGriderInfo whose Obj, left
    ''' and right parts are KSGriderData rebuilt from element ids, or Nothing when the source part
    ''' is Nothing. reColObj is always replaced, never appended to.
    ''' </summary>
    Private Shared Sub GetBeamCol(ByVal m_doc As Document, ByVal m_app As Application, ByVal AreObjList As List(Of GriderZZClass), ByVal lineObj As GraphicsBlock, ByVal ele As Element, ByRef reColObj As Collection)
        Dim AreObjList10 As List(Of BeamDataClass)
        Dim tempCol As New Collection
        Dim extndLineObj As GraphicsBlock = RebarGeometry.ExtendLine(lineObj, 50)
        Call BeamClass.BeamFragment(AreObjList, extndLineObj, tempCol)
        AreObjList10 = New List(Of BeamDataClass)
        Call BeamClass.OrderObjParam(m_doc, m_app, extndLineObj, tempCol, AreObjList10, ele)
        reColObj = New Collection
        If AreObjList10.Count > 0 Then
            For Each col In AreObjList10
                Dim NewLeftInfo As KSGriderData = Nothing
                Dim NewRightInfo As KSGriderData = Nothing
                Dim NewObjInfo As KSGriderData = Nothing
                If col.Obj IsNot Nothing Then
                    NewObjInfo = New KSGriderData
                    NewObjInfo.elementSet(doc.GetElement(New ElementId(col.Obj.eleId))).eleIdSet(col.Obj.eleId).lineObjSet(col.Obj.lineObj).areObjSet(col.Obj.areObj)
                End If

                If col.leftObj IsNot Nothing Then
                    NewLeftInfo = New KSGriderData
                    NewLeftInfo.typeIndeSet(col.leftObj.typeInde).elementSet(doc.GetElement(New ElementId(col.leftObj.eleId))).eleIdSet(col.leftObj.eleId).lineObjSet(col.leftObj.lineObj).areObjSet(col.leftObj.areObj)
                End If

                If col.rightObj IsNot Nothing Then
                    NewRightInfo = New KSGriderData
                    NewRightInfo.typeIndeSet(col.rightObj.typeInde).elementSet(doc.GetElement(New ElementId(col.rightObj.eleId))).eleIdSet(col.rightObj.eleId).lineObjSet(col.rightObj.lineObj).areObjSet(col.rightObj.areObj)
                End If
                Dim griderInfo As New NewGriderInfo
                griderInfo.ObjSet(NewObjInfo).leftObjSet(NewLeftInfo).rightObjSet(NewRightInfo)
                ' The Union strings hold the neighbour element ids, as strings, for records that
                ' have that neighbour.
                If NewLeftInfo IsNot Nothing Then griderInfo.leftObjUnion = NewLeftInfo.element.Id.ToString
                If NewRightInfo IsNot Nothing Then griderInfo.rightObjUnion = NewRightInfo.element.Id.ToString
                reColObj.Add(griderInfo, Nothing, Nothing, Nothing)
            Next
        Else
            ' With no fragments, one record spans ele with the extended line and has no
            ' neighbours.
            Dim newGriderObj As New NewGriderInfo
            Dim areObj1 As GraphicsBlock = BeamClass.ConstructGirder(m_doc, m_app, ele, extndLineObj)
            newGriderObj.ObjeleIdSet(ele.Id.IntegerValue).ObjelementSet(ele).ObjlineObjSet(extndLineObj).ObjareObjSet(areObj1).leftObjSet(Nothing).rightObjSet(Nothing)
            reColObj = New Collection
            reColObj.Add(newGriderObj)
        End If
    End Sub
    ''' <summary>
    ''' Adds to rfIdList, keyed by each record's Obj element id, the ids of its neighbours without
    ''' duplicates. Example: Obj 10, left 5, right 7 and empty ObjCol gives "10" → {5, 7}. If ObjCol
    ''' has items, 7 is not recorded at that level and the child records are walked recursively. Obj
    ''' must be set whenever a neighbour is, and ObjCol must not be Nothing.
    ''' </summary>
    Private Shared Sub GetZzEleList(ByVal col As Collection, ByRef rfIdList As Dictionary(Of String, List(Of ElementId)))
        For ip As Integer = 1 To col.Count
            Dim newColInfo As NewGriderInfo = col.Item(ip)
            If newColInfo.leftObj IsNot Nothing Then
                If rfIdList.ContainsKey(newColInfo.Obj.element.Id.ToString) Then
                    If rfIdList(newColInfo.Obj.element.Id.ToString).Contains(newColInfo.leftObj.element.Id) = False Then
                        rfIdList(newColInfo.Obj.element.Id.ToString).Add(newColInfo.leftObj.element.Id)
                    End If
                Else
                    Dim eleId As New List(Of ElementId)
                    eleId.Add(newColInfo.leftObj.element.Id)
                    rfIdList.Add(newColInfo.Obj.element.Id.ToString, eleId)
                End If
            End If
            If newColInfo.ObjCol.Count > 0 Then
                GetZzEleList(newColInfo.ObjCol, rfIdList)
            Else
                If newColInfo.rightObj IsNot Nothing Then
                    If rfIdList.ContainsKey(newColInfo.Obj.element.Id.ToString) Then
                        If rfIdList(newColInfo.Obj.element.Id.ToString).Contains(newColInfo.rightObj.element.Id) = False Then
                            rfIdList(newColInfo.Obj.element.Id.ToString).Add(newColInfo.rightObj.element.Id)
                        End If
                    Else
                        Dim eleId As New List(Of ElementId)
                        eleId.Add(newColInfo.rightObj.element.Id)
                        rfIdList.Add(newColInfo.Obj.element.Id.ToString, eleId)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes from eleList, in place, the beams whose rounded height breaks the rule chosen by
    ''' which of className plus the rvStructTypeStr suffixes 2, 3 and 4 appear in the GetGriderKey
    ''' list. Beams already keyed in listCol are skipped. A beam with no location graphic is removed
    ''' whenever a rule applies.
    ''' </summary>
    Private Shared Sub DelConterGrider(ByVal m_doc As Document, ByVal m_app As Application, ByRef eleList As List(Of Element), ByVal thisHeight As Double, ByVal listCol As Collection, ByVal className As String, ByVal floorNumber As Integer)
        Dim GriderKey As String = ""
        Call GetGriderKey(className, GriderKey)
        ' GetGriderKey is given the caller's class name before the loop overwrites className; the
        ' ByVal copy keeps the caller's value unchanged.
        Dim gridList As List(Of String) = GriderKey.Split(",").ToList
        Dim delEle As New List(Of Element)
        For i As Integer = 0 To eleList.Count - 1
            Dim oEle As Element = eleList.Item(i)
            If listCol.Contains(oEle.Id.ToString) Then Continue For
            Dim locationInde As Integer = -1
            className = RevitDBOClass.GetPropertyValue(oEle, System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 24), m_doc)
            If className = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 3) OrElse className = System.Enum.GetName(GetType(RebarToSapSqlDb.rvGripStr), 2) Then
                className = RebarDbClass.GetTypeNameBeamSub(className, floorNumber, oEle)
            End If
            ' All three suffixes, or none, give -1 and the beam is kept untouched. Suffixes 2 and
            ' 3 give rule 1, 4 and 3 give rule 2, 2 and 4 give rule 3, and single suffixes 3, 2
            ' and 4 give rules 4, 5 and 6.
            If gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 2)) AndAlso
                    gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 3)) AndAlso
                    gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 4)) Then
                locationInde = -1
            ElseIf gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 2)) AndAlso
                    gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 3)) Then
                locationInde = 1
            ElseIf gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 4)) AndAlso
                    gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 3)) Then
                locationInde = 2
            ElseIf gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 2)) AndAlso
                    gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 4)) Then
                locationInde = 3
            ElseIf gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 3)) Then
                locationInde = 4
            ElseIf gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 2)) Then
                locationInde = 5
            ElseIf gridList.Contains(className + System.Enum.GetName(GetType(RebarToSapSqlDb.rvStructTypeStr), 4)) Then
                locationInde = 6
            End If
            If locationInde = -1 Then Continue For
            Dim lineObj As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, oEle)
            If lineObj Is Nothing Then
                delEle.Add(oEle)
                Continue For
            End If
            Dim lBeamP1 As New PointDouble, lBeamP2 As New PointDouble
            Call lineObj.GetBegEndPoint(lBeamP1, lBeamP2)
            Dim height1 As Double = 0, height As Double = 0
            Call ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, oEle, height, height1)
            ' Rounding both heights to 3 decimals makes near-equal values compare as equal: 3.0004
            ' and 3.0001 both become 3.000, so rule 4 keeps such a beam.
            height = Round(height, 3, MidpointRounding.AwayFromZero)
            thisHeight = Round(thisHeight, 3, MidpointRounding.AwayFromZero)
            ' Rule 1 removes lower beams, rule 2 higher ones, rule 4 any unequal height, rule 5
            ' lower or equal, and rule 6 higher or equal; rule 3 has no height test, so it keeps
            ' every beam that has a graphic.
            If locationInde = 1 Then '搜索的梁-左
                If height < thisHeight Then
                    delEle.Add(oEle)
                    Continue For
                End If
            ElseIf locationInde = 2 Then '搜索的梁-右
                If height > thisHeight Then
                    delEle.Add(oEle)
                    Continue For
                End If
            ElseIf locationInde = 4 Then
                If height <> thisHeight Then
                    delEle.Add(oEle)
                    Continue For
                End If
            ElseIf locationInde = 5 Then
                If height <= thisHeight Then
                    delEle.Add(oEle)
                    Continue For
                End If
            ElseIf locationInde = 6 Then
                If height >= thisHeight Then
                    delEle.Add(oEle)
                    Continue For
                End If
            End If
        Next
        ' Removal waits until after the loop so that the index-based loop over eleList stays
        ' valid.
        For ip As Integer = 0 To delEle.Count - 1
            eleList.Remove(delEle.Item(ip))
        Next
    End Sub
End Class
