' Computes, for one wall, an area-weighted average thickness of the girders and other pieces that
' meet it, in two variants. The variants differ in how the wall outline is built and in one
' exclusion rule. Each variant gets the wall outline and its vertical extent, then takes the area
' graphics collected by GetLevelAreaGraphy. It orders them with OrderAreaGraphysByElevation1 and
' removes repeats in each group with GetOverObjWithoutRepeat. Crossing pieces either add area
' times thickness to a sum, go to the caller's rfqGirderVol, or shrink the wall's effective area,
' and a second pass subtracts main floors. The sum divided by the effective area is returned, with
' the main-girder share in onlyGirderPly and counted ids recorded in keyed collections.
Imports System.Data.OleDb

Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure

Imports Autodesk.Revit.ApplicationServices
Imports System
Imports System.Windows.Forms
Imports System.Math
Imports CptLib.Module1
Imports CptLib

Imports CadLib
Imports CadLib.FormulaAreaLib

Imports CADLib.FormulaBaseLib
Imports Func.Group.RectPlate
Imports Func.Room
Imports ComponentProper
Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "一次封装的"
    '开始-------封装（可选择）

#Region "一次封装的辅助函数"

    '更新时间2017-03-28
    Public Function GetWallAverGirderBoardPlyByEntity(ByVal wall As Element,
                                                     ByVal isContainVerticalGirder As Boolean,
                                                     ByVal xs As Double,
                                                     ByRef isHaveGirder As Boolean,
                                                     ByVal colCrossGirder As Collection,
                                                     ByVal colCrossRFQGirder As List(Of GirderInfo),
                                                     ByRef rfqGirderVol As Double,
                                                     ByVal colCrossFloor As Collection,
                                                     ByVal poleWallGirderAreaParam As Collection,
        ByRef col3DCheckId As Collection,
            Optional ByRef onlyGirderPly As Double = 0,
            Optional ByRef col3DGirderCheckId As Collection = Nothing) As Double
        ' The wall outline serves as the wall's area. Without it no average can be formed, so the
        ' method returns 0 and leaves every ByRef argument, including col3DGirderCheckId, as the
        ' caller passed it.
        Dim wallG As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)


        If wallG Is Nothing Then
            Return 0
        End If

        ' This collection is replaced on each call, after the early return, so the caller receives
        ' only the girder ids found for this wall. col3DCheckId, by contrast, is only added to and
        ' must already be a non-Nothing collection.
        col3DGirderCheckId = New Collection

        ' girderArea sums area times thickness for every counted piece and later loses the floor
        ' contributions. girderArea1 holds the main-girder part alone and feeds onlyGirderPly.
        Dim girderArea As Double = 0
        Dim girderArea1 As Double = 0
        Dim floorPolyArea As Double = 0 '可拓展下面包含的楼板便面积
        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0

        '这个函数返回墙的最高点和最低点
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)

        ' This is left Nothing here and passed as the last argument of GetLevelAreaGraphy. The
        ' second pass runs on whatever ordering OrderAreaGraphysByElevation1 makes of it
        ' afterwards.
        Dim colAreaGear As Collection = Nothing
        '主要是在计算墙面积的过程中，把相交的梁面、柱面、墙面处理过了的面积单独收集
        Dim colLevelRFQGirderAreaGear As Collection = GetLevelAreaGraphy(wall, isContainVerticalGirder, xs, wallG, poleWallGirderAreaParam, colCrossGirder, colCrossRFQGirder, colCrossFloor, colAreaGear)

        ' Groups are walked in the order returned here, and each group is itself a Collection of
        ' area graphics.
        Dim colOrdLevelAreaGear As Collection = OrderAreaGraphysByElevation1(colLevelRFQGirderAreaGear)

        floorPolyArea = 0
        ' Tracks the graphics already deducted from the wall area, so that IsExistAreaGraphy stops
        ' the same piece from lowering floorPolyArea twice.
        Dim colOverGirderArea As New Collection '排除梁的面积


        If Not colOrdLevelAreaGear Is Nothing AndAlso colOrdLevelAreaGear.Count > 0 Then
            '算梁面积 或 包括面积
            Dim wallOverObjCls As New OverObjClass
            ' The wall itself, wrapped with its extent and id, is the reference object that
            ' GetOverObjWithoutRepeat compares each group against.
            wallOverObjCls.obj = wallG
            wallOverObjCls.upHeight = wallUpHeight
            wallOverObjCls.downHeight = wallDownHeight
            wallOverObjCls.id = wall.Id.IntegerValue

            Dim oJudgement As New Judgement
            For Each col As Collection In colOrdLevelAreaGear

                If col.Count = 0 Then
                    Continue For
                End If
                Dim colComponentBySortArea As Collection = Nothing

                ' Produces colComponentBySortArea from the group without repeated pieces. When it
                ' stays Nothing or empty, the group is skipped.
                GetOverObjWithoutRepeat(wallOverObjCls, col, colComponentBySortArea) '去除重复的

                If Not colComponentBySortArea Is Nothing AndAlso colComponentBySortArea.Count > 0 Then '有包括构件
                    Dim iCout As Integer
                    iCout = colComponentBySortArea.Count

                    ' VB Collection indexes start at 1, hence the loop runs 1 To Count.
                    For k As Integer = 1 To iCout
                        Dim wallOverObjCls1 As OverObjClass
                        wallOverObjCls1 = colComponentBySortArea.Item(k)

                        ' Pieces without a usable element id cannot be looked up or used as keys,
                        ' so they are ignored.
                        If IsDBNull(wallOverObjCls1.id) OrElse wallOverObjCls1.id = 0 Then
                            Continue For
                        End If
                        Dim component As Element = PubModule.m_doc.GetElement(New ElementId(wallOverObjCls1.id))
                        ' An empty class name fails the test below, so unclassified pieces are
                        ' skipped along with those that do not cross the wall.
                        Dim componentClsName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(component, PubModule.m_doc)

                        Dim iPly As Integer = 0
                        ' IsCross compares the wall's vertical range with the piece's range and
                        ' writes the value used as iPly through its last argument. When the ranges
                        ' do not cross, the piece contributes nothing.
                        Dim isCross As Boolean = BaseGraphy.IsCross(wallUpHeight, wallDownHeight, wallOverObjCls1.upHeight, wallOverObjCls1.downHeight, iPly)
                        Dim dArea As Double '还要求在小块范围内，如果超出另外一个范围，不处理??
                        If isCross AndAlso componentClsName <> "" Then

                            If oJudgement.IsXJB(componentClsName) Then
                                ' For a piece accepted by IsXJB whose own height span exceeds
                                ' 1000, the value from IsCross is replaced by the thickness read
                                ' from the element's type. Otherwise the IsCross value is kept.
                                If (Abs(wallOverObjCls1.upHeight - wallOverObjCls1.downHeight) > 1000) Then
                                    iPly = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(wallOverObjCls1.id)))
                                End If
                                ' The contribution is area times thickness; for example, a piece
                                ' of area 0.5 with iPly 120 adds 60 to girderArea.
                                dArea = wallOverObjCls1.obj.CalcArea * iPly
                                girderArea = girderArea + dArea
                                ' Collection.Add raises an error on a duplicate key, so each id is
                                ' added once, keyed by its string form and storing the integer id.
                                If Not col3DCheckId.Contains(wallOverObjCls1.id.ToString()) Then
                                    col3DCheckId.Add(wallOverObjCls1.id, wallOverObjCls1.id.ToString())
                                End If
                            ElseIf oJudgement.IsMainGirder(componentClsName) Then
                                ' This flag is only ever set to True and never reset, so the
                                ' caller must start it at False to learn whether this wall meets a
                                ' main girder.
                                isHaveGirder = True
                                dArea = wallOverObjCls1.obj.CalcArea * iPly
                                girderArea = girderArea + dArea
                                ' Main girders count in both sums, so onlyGirderPly reports their
                                ' share alone while the return value also includes the other
                                ' pieces.
                                girderArea1 = girderArea1 + dArea
                                If Not col3DGirderCheckId.Contains(wallOverObjCls1.id.ToString()) Then
                                    col3DGirderCheckId.Add(wallOverObjCls1.id, wallOverObjCls1.id.ToString())
                                End If
                                If Not col3DCheckId.Contains(wallOverObjCls1.id.ToString()) Then
                                    col3DCheckId.Add(wallOverObjCls1.id, wallOverObjCls1.id.ToString())
                                End If
                            Else

                                ' Pieces of priority 3 do not enter the average. Their area times
                                ' thickness goes to rfqGirderVol, which is added to rather than
                                ' reset, so the caller owns its starting value.
                                If wallOverObjCls1.priority = 3 Then
                                    '半分户梁 (不有外界递过来的梁)
                                    Dim iArea As Double

                                    iArea = wallOverObjCls1.obj.CalcArea * iPly
                                    rfqGirderVol = rfqGirderVol + iArea
                                    If Not col3DGirderCheckId.Contains(wallOverObjCls1.id.ToString()) Then
                                        col3DGirderCheckId.Add(wallOverObjCls1.id, wallOverObjCls1.id.ToString())
                                    End If
                                    If Not col3DCheckId.Contains(wallOverObjCls1.id.ToString()) Then
                                        col3DCheckId.Add(wallOverObjCls1.id, wallOverObjCls1.id.ToString())
                                    End If
                                Else
                                    ' Any other crossing piece is treated as area to remove from
                                    ' the wall rather than thickness to average, and each distinct
                                    ' graphic is counted once.
                                    If Not IsExistAreaGraphy(wallOverObjCls1.obj, colOverGirderArea) Then
                                        ' When colSubVolPole is set and holds this id as a key,
                                        ' the piece is left out of the deduction. The
                                        ' null-conditional makes a Nothing colSubVolPole count as
                                        ' not containing it.
                                        If colSubVolPole?.Contains(CStr(wallOverObjCls1.id)) Then
                                            Continue For
                                        End If
                                        ' This adds plain area, not multiplied by thickness,
                                        ' because it shrinks the divisor used at the end.
                                        floorPolyArea = floorPolyArea + wallOverObjCls1.obj.CalcArea
                                        colOverGirderArea.Add(wallOverObjCls1.obj)
                                    End If
                                End If
                            End If

                        Else
                            Continue For
                        End If
                    Next

                End If
            Next

        End If

        ' Second pass, over the areas gathered in colAreaGear, using a fresh reference object for
        ' the wall.
        Dim orderColAreaGear As Collection = OrderAreaGraphysByElevation1(colAreaGear)


        If Not orderColAreaGear Is Nothing AndAlso orderColAreaGear.Count > 0 Then
            Dim wallOverFloorObj As New OverObjClass
            wallOverFloorObj.obj = wallG
            wallOverFloorObj.upHeight = wallUpHeight
            wallOverFloorObj.downHeight = wallDownHeight
            wallOverFloorObj.id = wall.Id.IntegerValue

            For Each col As Collection In orderColAreaGear

                If col.Count = 0 Then
                    Continue For
                End If
                Dim colComponentBySortArea As Collection = Nothing


                GetOverObjWithoutRepeat(wallOverFloorObj, col, colComponentBySortArea) '去除重复的

                If Not colComponentBySortArea Is Nothing AndAlso colComponentBySortArea.Count > 0 Then '有包括构件
                    Dim iCout As Integer
                    iCout = colComponentBySortArea.Count

                    For k As Integer = 1 To iCout
                        Dim wallOverObjCls1 As OverObjClass
                        wallOverObjCls1 = colComponentBySortArea.Item(k)

                        If IsDBNull(wallOverObjCls1.id) OrElse wallOverObjCls1.id = 0 Then
                            Continue For
                        End If
                        Dim component As Element = PubModule.m_doc.GetElement(New ElementId(wallOverObjCls1.id))
                        Dim componentClsName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(component, PubModule.m_doc)

                        ' Only main floors are considered in this pass; every other class is
                        ' ignored.
                        If componentClsName <> CComponentName.MainFloor Then
                            Continue For
                        End If

                        Dim iPly As Integer = 0
                        Dim isCross As Boolean = BaseGraphy.IsCross(wallUpHeight, wallDownHeight, wallOverObjCls1.upHeight, wallOverObjCls1.downHeight, iPly)
                        Dim dArea As Double '还要求在小块范围内，如果超出另外一个范围，不处理??
                        If isCross Then
                            ' Same rule as for IsXJB pieces: a floor spanning more than 1000
                            ' vertically takes its thickness from its type.
                            If (Abs(wallOverObjCls1.upHeight - wallOverObjCls1.downHeight) > 1000) Then
                                iPly = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(wallOverObjCls1.id)))
                            End If
                            dArea = wallOverObjCls1.obj.CalcArea * iPly
                            ' Floor contributions are subtracted, so girderArea can fall below
                            ' zero; the result is clamped later.
                            girderArea = girderArea - dArea
                        End If
                    Next

                End If
            Next

        End If


        Dim wallAverGirderPly As Double = 0 '墙的梁面积
        ' Example: a wall area of 10 with floorPolyArea 2 leaves 8. A girder gives 1.5 × 200 = 300
        ' and an IsXJB piece 0.5 × 120 = 60, and a floor of 1 × 100 is subtracted, so girderArea
        ' is 260. The result is 260 / 8 = 32.5 and onlyGirderPly is 300 / 8 = 37.5.
        Dim cct As Double = wallG.CalcArea
        ' When the deductions use up the whole wall area, the division is skipped. The method then
        ' returns 0 and onlyGirderPly keeps the caller's value.
        If cct - floorPolyArea > 0 Then
            wallAverGirderPly = girderArea / (cct - floorPolyArea)
            ' Only the combined average is clamped at zero; onlyGirderPly is not clamped.
            If wallAverGirderPly < 0 Then
                wallAverGirderPly = 0
            End If
            onlyGirderPly = girderArea1 / (cct - floorPolyArea)
        End If


        Return wallAverGirderPly
    End Function


#End Region

#Region "跟据计算情况不同的封装"

    '偶能计算情况不同而需变形的函数封装
    '正常 突然发现 在表面计算 -->  在一面上可以找到或查找到数量  然后在另外的面上 查找面积总合
    '主要是数量查找 与 面积统计的呃。
    ' 数量 可以先找模型里面的公式构件在 在这里可以选择不同的计算方式 只是得到的不同而已
    ' 但在此时，不能再分别计算不同的部分 来相加 
    ' 只要见过面的。都来扣除与累加。
    '更新时间2017-03-28
    Public Function GetWallJsjAverGirderBoardPlyByEntity(ByVal wall As Element, ByVal IsQdOrDe As Boolean, ByVal isContainVerticalGirder As Boolean,
                                                         ByVal xs As Double,
                                                     ByRef isHaveGirder As Boolean,
                                                     ByVal colCrossGirder As Collection,
                                                     ByVal colCrossRFQGirder As List(Of GirderInfo),
                                                     ByRef rfqGirderVol As Double,
                                                     ByVal colCrossFloor As Collection,
                                                     ByVal poleWallGirderAreaParam As Collection,
        ByRef col3DCheckId As Collection,
            Optional ByRef onlyGirderPly As Double = 0, Optional ByRef col3DGirderCheckId As Collection = Nothing) As Double
        ' Same calculation as GetWallAverGirderBoardPlyByEntity, except that the wall outline is
        ' built with the thickness GetWallPly returns for IsQdOrDe. Also, pieces listed in
        ' colSubVolPole are not exempted from the area deduction. The ByRef rules are the same:
        ' col3DCheckId must exist, isHaveGirder and rfqGirderVol are only raised or added to, and
        ' col3DGirderCheckId is replaced after the null check.
        Dim wallG As GraphicsBlock = BaseGraphy.GetWallGraphy(wall, GetWallPly(wall, IsQdOrDe))


        If wallG Is Nothing Then
            Return 0
        End If

        ' A fresh collection is made per call, so ids from earlier walls are not kept.
        col3DGirderCheckId = New Collection

        Dim girderArea As Double = 0
        Dim girderArea1 As Double = 0
        Dim floorPolyArea As Double = 0 '可拓展下面包含的楼板便面积
        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0


        '这个函数返回墙的最高点和最低点
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)

        Dim colAreaGear As Collection = Nothing
        '主要是在计算墙面积的过程中，把相交的梁面、柱面、墙面处理过了的面积单独收集
        Dim colLevelRFQGirderAreaGear As Collection = GetLevelAreaGraphy(wall, isContainVerticalGirder, xs, wallG, poleWallGirderAreaParam, colCrossGirder, colCrossRFQGirder, colCrossFloor, colAreaGear)

        ' Groups of crossing areas are visited in the order this sort returns.
        Dim colOrdLevelAreaGear As Collection = OrderAreaGraphysByElevation1(colLevelRFQGirderAreaGear)

        floorPolyArea = 0
        ' Holds graphics already deducted, checked with IsExistAreaGraphy so that each counts once
        ' in floorPolyArea.
        Dim colOverGirderArea As New Collection '排除梁的面积


        If Not colOrdLevelAreaGear Is Nothing AndAlso colOrdLevelAreaGear.Count > 0 Then
            '算梁面积 或 包括面积
            Dim wallOverObjCls As New OverObjClass
            wallOverObjCls.obj = wallG
            wallOverObjCls.upHeight = wallUpHeight
            wallOverObjCls.downHeight = wallDownHeight
            wallOverObjCls.id = wall.Id.IntegerValue

            Dim oJudgement As New Judgement
            For Each col As Collection In colOrdLevelAreaGear

                If col.Count = 0 Then
                    Continue For
                End If
                Dim colComponentBySortArea As Collection = Nothing

                ' Removes repeats against the wall reference object; an empty result skips the
                ' group.
                GetOverObjWithoutRepeat(wallOverObjCls, col, colComponentBySortArea) '去除重复的

                If Not colComponentBySortArea Is Nothing AndAlso colComponentBySortArea.Count > 0 Then '有包括构件
                    Dim iCout As Integer
                    iCout = colComponentBySortArea.Count

                    For k As Integer = 1 To iCout
                        Dim wallOverObjCls1 As OverObjClass
                        wallOverObjCls1 = colComponentBySortArea.Item(k)

                        ' Entries with id 0 or DBNull have no element to classify and are passed
                        ' over.
                        If IsDBNull(wallOverObjCls1.id) OrElse wallOverObjCls1.id = 0 Then
                            Continue For
                        End If
                        Dim component As Element = PubModule.m_doc.GetElement(New ElementId(wallOverObjCls1.id))
                        Dim componentClsName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(component, PubModule.m_doc)

                        Dim iPly As Integer = 0
                        ' Pieces outside the wall's vertical range are skipped; for crossing ones,
                        ' iPly comes back from IsCross.
                        Dim isCross As Boolean = BaseGraphy.IsCross(wallUpHeight, wallDownHeight, wallOverObjCls1.upHeight, wallOverObjCls1.downHeight, iPly)
                        Dim dArea As Double '还要求在小块范围内，如果超出另外一个范围，不处理??
                        If isCross AndAlso componentClsName <> "" Then

                            If oJudgement.IsXJB(componentClsName) Then
                                ' Thickness from the element type replaces the IsCross value only
                                ' when the piece spans more than 1000 in height.
                                If (Abs(wallOverObjCls1.upHeight - wallOverObjCls1.downHeight) > 1000) Then
                                    iPly = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(wallOverObjCls1.id)))
                                End If
                                dArea = wallOverObjCls1.obj.CalcArea * iPly
                                girderArea = girderArea + dArea
                                ' Keyed by the id string so a repeated id is not added twice,
                                ' which Collection.Add would reject.
                                If Not col3DCheckId.Contains(wallOverObjCls1.id.ToString()) Then
                                    col3DCheckId.Add(wallOverObjCls1.id, wallOverObjCls1.id.ToString())
                                End If
                            ElseIf oJudgement.IsMainGirder(componentClsName) Then
                                ' Main girders set the flag and feed both girderArea and
                                ' girderArea1.
                                isHaveGirder = True
                                dArea = wallOverObjCls1.obj.CalcArea * iPly
                                girderArea = girderArea + dArea
                                girderArea1 = girderArea1 + dArea
                                If Not col3DGirderCheckId.Contains(wallOverObjCls1.id.ToString()) Then
                                    col3DGirderCheckId.Add(wallOverObjCls1.id, wallOverObjCls1.id.ToString())
                                End If
                                If Not col3DCheckId.Contains(wallOverObjCls1.id.ToString()) Then
                                    col3DCheckId.Add(wallOverObjCls1.id, wallOverObjCls1.id.ToString())
                                End If
                            Else

                                ' Priority-3 pieces accumulate into rfqGirderVol instead of the
                                ' average.
                                If wallOverObjCls1.priority = 3 Then
                                    '半分户梁 (不有外界递过来的梁)
                                    Dim iArea As Double

                                    iArea = wallOverObjCls1.obj.CalcArea * iPly
                                    rfqGirderVol = rfqGirderVol + iArea
                                    If Not col3DGirderCheckId.Contains(wallOverObjCls1.id.ToString()) Then
                                        col3DGirderCheckId.Add(wallOverObjCls1.id, wallOverObjCls1.id.ToString())
                                    End If
                                    If Not col3DCheckId.Contains(wallOverObjCls1.id.ToString()) Then
                                        col3DCheckId.Add(wallOverObjCls1.id, wallOverObjCls1.id.ToString())
                                    End If
                                Else
                                    ' Unlike the first variant, no colSubVolPole check applies
                                    ' here, so every new graphic of another class reduces the wall
                                    ' area.
                                    If Not IsExistAreaGraphy(wallOverObjCls1.obj, colOverGirderArea) Then
                                        floorPolyArea = floorPolyArea + wallOverObjCls1.obj.CalcArea
                                        colOverGirderArea.Add(wallOverObjCls1.obj)
                                    End If
                                End If
                            End If

                        Else
                            Continue For
                        End If
                    Next

                End If
            Next

        End If

        ' Floor pass: only main floors that cross the wall reduce girderArea.
        Dim orderColAreaGear As Collection = OrderAreaGraphysByElevation1(colAreaGear)


        If Not orderColAreaGear Is Nothing AndAlso orderColAreaGear.Count > 0 Then
            Dim wallOverFloorObj As New OverObjClass
            wallOverFloorObj.obj = wallG
            wallOverFloorObj.upHeight = wallUpHeight
            wallOverFloorObj.downHeight = wallDownHeight
            wallOverFloorObj.id = wall.Id.IntegerValue

            For Each col As Collection In orderColAreaGear

                If col.Count = 0 Then
                    Continue For
                End If
                Dim colComponentBySortArea As Collection = Nothing


                GetOverObjWithoutRepeat(wallOverFloorObj, col, colComponentBySortArea) '去除重复的

                If Not colComponentBySortArea Is Nothing AndAlso colComponentBySortArea.Count > 0 Then '有包括构件
                    Dim iCout As Integer
                    iCout = colComponentBySortArea.Count

                    For k As Integer = 1 To iCout
                        Dim wallOverObjCls1 As OverObjClass
                        wallOverObjCls1 = colComponentBySortArea.Item(k)

                        If IsDBNull(wallOverObjCls1.id) OrElse wallOverObjCls1.id = 0 Then
                            Continue For
                        End If
                        Dim component As Element = PubModule.m_doc.GetElement(New ElementId(wallOverObjCls1.id))
                        Dim componentClsName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(component, PubModule.m_doc)

                        If componentClsName <> CComponentName.MainFloor Then
                            Continue For
                        End If

                        Dim iPly As Integer = 0
                        Dim isCross As Boolean = BaseGraphy.IsCross(wallUpHeight, wallDownHeight, wallOverObjCls1.upHeight, wallOverObjCls1.downHeight, iPly)
                        Dim dArea As Double '还要求在小块范围内，如果超出另外一个范围，不处理??
                        If isCross Then
                            If (Abs(wallOverObjCls1.upHeight - wallOverObjCls1.downHeight) > 1000) Then
                                iPly = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(wallOverObjCls1.id)))
                            End If
                            dArea = wallOverObjCls1.obj.CalcArea * iPly
                            ' Subtraction may make girderArea negative; the final average is
                            ' clamped at zero.
                            girderArea = girderArea - dArea
                        End If
                    Next

                End If
            Next

        End If


        Dim wallAverGirderPly As Double = 0 '墙的梁面积
        Dim cct As Double = wallG.CalcArea
        ' A divisor of zero or less leaves the result at 0 and onlyGirderPly untouched.
        If cct - floorPolyArea > 0 Then
            wallAverGirderPly = girderArea / (cct - floorPolyArea)
            If wallAverGirderPly < 0 Then
                wallAverGirderPly = 0
            End If
            ' Main-girder share over the same net area; this value is not clamped.
            onlyGirderPly = girderArea1 / (cct - floorPolyArea)
        End If


        ' Returns the combined average after floor subtraction and clamping.
        Return wallAverGirderPly
    End Function


#End Region
    '结束--------封装
#End Region


End Class
