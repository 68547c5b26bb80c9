' Computes, for a Revit slab element, how much of the elements below it overlaps the slab in plan
' and in height. GetBoardParam is the entry point: it fills a BoardAreaParam with the pole, girder
' and wall overlap areas, the deducted area, the thickness and an over value. GetLevelAreaGraphy
' gathers overlapping lower elements as LevelAreaGraphy records and returns their overlapping
' holes through a ByRef collection. GetBoardOverVolByEntity turns those records into OverObjClass
' items and removes repeats through GetOverObjWithoutRepeatNew. It then sums area times thickness
' for elements classed "铲坡", subtracting the hole parts. col3DCheckId is passed ByRef through the
' chain and collects, keyed by id string, every element found crossing or touching the slab.
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit
Imports CptLib.ProjectAccessor
Imports CptLib

Imports CptLib.CptCommon
Imports CadLib
Imports CadLib.AutoCADRelated
Imports GraphicsMathLib
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports Func
Imports ElevationLib
Imports Autodesk.Revit.Creation
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.SS.Util


Partial Public Class LBQHJDClass
    Inherits BaseGraphy


    ''' <summary>
    ''' Returns 0 at once when colCrossFloor is empty; otherwise returns a running total of plan
    ''' area times thickness. No return type is declared, so callers receive an Object.
    ''' </summary>
    Private Function GetBoardOverVolByEntity(board As Element, boardAreaGraphy As GraphicsBlock, colCrossFloor As Collection, twallParam As Collection, ByRef col3DCheckId As Collection)
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            Return 0
        Else
            Dim sunArea As Double = 0
            Dim uheight As Double = 0
            Dim dheight As Double = 0
            '获取板绝对高度
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, uheight, dheight)
            ' twallPlus, girderR and girder are keyed sets of type codes handed to
            ' GetOverObjWithoutRepeatNew; each key equals its value.
            Dim twallPlus As New Collection
            twallPlus.Add("U3D+U2D", "U3D+U2D")
            twallPlus.Add("U3D+U2C", "U3D+U2C")
            twallPlus.Add("U3D+U2R", "U3D+U2R")
            twallPlus.Add("U3D+U3R", "U3D+U3R")
            twallPlus.Add("U3D+P1", "U3D+P1")
            twallPlus.Add("U3D+P1R", "U3D+P1R")
            twallPlus.Add("U3D+P2", "U3D+P2")
            twallPlus.Add("U3D+P3", "U3D+P3")
            twallPlus.Add("U3D+P1+P2", "U3D+P1+P2")
            twallPlus.Add("U3D+P1+P3", "U3D+P1+P3")
            Dim girderR As New Collection
            girderR.Add("P4", "P4")
            girderR.Add("P4R", "P4R")
            Dim girder As New Collection
            girder.Add("P10", "P10")
            girder.Add("P11", "P11")
            girder.Add("P12", "P12")
            girder.Add("P13", "P13")
            girder.Add("P14", "P14")
            ' CInt rounds to the nearest integer with ties to even, so a height of 2849.6 becomes
            ' 2850 on this object.
            Dim bFromBeamDeduction As New OverObjClass
            bFromBeamDeduction.obj = boardAreaGraphy
            bFromBeamDeduction.upHeight = CInt(uheight)
            bFromBeamDeduction.downHeight = CInt(dheight)
            bFromBeamDeduction.id = board.Id.IntegerValue
            Dim levelNonCommonFloor As Collection = Nothing  '不同名异物图元
            '获取与当前层相差一层的交叠图元，用于判断剪力墙下是否有铲坡
            Dim levelNextFloor = GetLevelAreaGraphy(board, 1, boardAreaGraphy, twallParam, colCrossFloor, levelNonCommonFloor)
            If levelNextFloor IsNot Nothing AndAlso levelNextFloor.Count > 0 Then
                Dim levelNextFloorOverObj As Collection = New Collection
                For Each levelGraphy As LevelAreaGraphy In levelNextFloor
                    Dim overobj = New OverObjClass
                    overobj.obj = levelGraphy.areaGraphy
                    overobj.upHeight = levelGraphy.upheight
                    overobj.downHeight = levelGraphy.downheight
                    ' Records appended from twallParam can carry an element that did not resolve;
                    ' such records get id Nothing, and the result loop below skips ids that are
                    ' DBNull or 0.
                    If IsNothing(levelGraphy.elem) Then
                        overobj.id = Nothing
                    Else
                        overobj.id = levelGraphy.elem.Id.IntegerValue
                    End If
                    levelNextFloorOverObj.Add(overobj)
                Next
                Dim overObjColResult As Collection = Nothing
                ' overObjColResult is filled ByRef with the overlap objects left after repeats are
                ' removed.
                GetOverObjWithoutRepeatNew(bFromBeamDeduction, twallPlus, girderR, girder, Nothing, Nothing, levelNextFloorOverObj, overObjColResult)
                If Not overObjColResult Is Nothing AndAlso overObjColResult.Count > 0 Then
                    For i = 1 To overObjColResult.Count
                        Dim newOverObj As OverObjClass = CType(overObjColResult.Item(i), OverObjClass)
                        If Information.IsDBNull(newOverObj.id) OrElse newOverObj.id = 0 Then
                            Continue For
                        End If
                        Dim plyTemp = 0
                        Dim ISCross1 = IsCross(uheight, dheight, newOverObj.upHeight, newOverObj.downHeight, plyTemp)
                        ' An element counts when its height range crosses the slab or when its top
                        ' meets the slab bottom within 0.00001, e.g. dheight 2850 and upHeight
                        ' 2850.
                        If ISCross1 OrElse Math.Abs(dheight - newOverObj.upHeight) < 0.00001 Then
                            If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(newOverObj.id)), m_doc, "类型到构件映射") = "铲坡" Then
                                ' plyTemp starts at 0 and is passed to IsCross. When the element
                                ' spans more than 1000 vertically, the type thickness from
                                ' GetBoardPlyByType replaces it before it multiplies the area.
                                If Math.Abs(newOverObj.upHeight - newOverObj.downHeight) > 1000 Then
                                    plyTemp = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(newOverObj.id)))
                                End If
                                sunArea += newOverObj.obj.CalcArea * plyTemp
                            End If
                            ' The id is recorded whatever its class. The string key keeps each
                            ' element once, since Collection.Add throws on a repeated key.
                            If Not col3DCheckId.Contains(newOverObj.id.ToString) Then '不存在时才添加图元
                                col3DCheckId.Add(newOverObj.id, newOverObj.id.ToString)
                            End If
                        End If
                    Next
                End If
            End If
            '获取下一层中楼板多出部分
            If Not levelNonCommonFloor Is Nothing AndAlso levelNonCommonFloor.Count > 0 Then
                Dim nonCommonFloorObj As Collection = New Collection
                For Each item As LevelAreaGraphy In levelNonCommonFloor
                    Dim overobj As New OverObjClass
                    overobj.obj = item.areaGraphy
                    overobj.upHeight = item.upheight
                    overobj.downHeight = item.downheight
                    ' item.elem is always set here, because GetLevelAreaGraphy fills hole records
                    ' only with the floor element it is processing.
                    overobj.id = item.elem.Id.IntegerValue
                    nonCommonFloorObj.Add(overobj)
                Next
                Dim overObjcolresult As Collection = Nothing
                ' This call passes fewer collections than the one above: no girder set and none of
                ' the Nothing arguments.
                GetOverObjWithoutRepeatNew(bFromBeamDeduction, twallPlus, girderR, nonCommonFloorObj, overObjcolresult)
                If Not overObjcolresult Is Nothing AndAlso overObjcolresult.Count > 0 Then

                    For i = 1 To overObjcolresult.Count
                        Dim newOverObj As OverObjClass = overObjcolresult(i)
                        '只有铲坡
                        If Not Information.IsDBNull(newOverObj.id) AndAlso newOverObj.id <> 0 Then
                            If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(newOverObj.id)), m_doc, "类型到构件映射") = "铲坡" Then
                                Dim ply = 0
                                Dim ISCross1 = IsCross(uheight, dheight, newOverObj.upHeight, newOverObj.downHeight, ply)
                                ' Unlike the first loop, only a real crossing counts here; an
                                ' element that merely touches the slab bottom subtracts nothing.
                                If ISCross1 Then
                                    If Math.Abs(newOverObj.upHeight - newOverObj.downHeight) > 1000 Then
                                        ply = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(newOverObj.id)))
                                    End If
                                    ' Subtracts area times ply, with ply left by IsCross or taken
                                    ' from the type thickness when the span exceeds 1000.
                                    sunArea -= newOverObj.obj.CalcArea * ply
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            Return sunArea
        End If
    End Function
    ''' <summary>
    ''' Returns lower elements overlapping host as LevelAreaGraphy records and puts their
    ''' overlapping holes in colFloorHoleLevelGraphy. Items of poleWallGirderAreaParam are appended
    ''' unfiltered at the end.
    ''' </summary>
    Public Function GetLevelAreaGraphy(host As Element, xs As Double, areaGraphy As GraphicsBlock, poleWallGirderAreaParam As Collection, colCrossFloor As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection
        Dim colLevelAreaGraphy As New Collection
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            Return colLevelAreaGraphy
        End If
        ' This is assigned only when there are crossing elements; with empty input the ByRef
        ' argument keeps the caller's value.
        colFloorHoleLevelGraphy = New Collection
        Dim uheight As Double = 0
        Dim dheight As Double = 0
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, host, uheight, dheight)
        Dim girderClass As New GriderClass
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each floor As Element In colCrossFloor
                If floor.Id.IntegerValue = host.Id.IntegerValue Then
                    Continue For
                End If
                Dim boardxs = 1.0
                ' A FamilyInstance keeps factor 1.0 and must intersect curEle as a solid. Other
                ' elements get their factor from BoardClass.GetBoardXS.
                If Not TypeOf floor Is FamilyInstance Then
                    boardxs = BoardClass.GetBoardXS(floor.Document, m_app, floor, False)
                Else
                    If Not Intersect.IsSolidIntersect(curEle, floor) Then '取消不相交的图元
                        Continue For
                    End If
                End If
                ' When xs is not 1, elements with factor 1 are skipped; e.g. xs 1.2 and boardxs
                ' 1.0 skips, while xs 1 lets every element through.
                If Not (Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(boardxs - 1.0) < 0.0001) Then
                    ' These are inferred as Integer, so the heights assigned below are stored as
                    ' whole numbers. Elements that are neither Floor nor structural framing keep 0
                    ' in the factor-1 branch.
                    Dim floorUheight = 0
                    Dim FloorDheight = 0
                    If Math.Abs(boardxs - 1) < 0.0001 Then
                        If TypeOf floor Is Floor Then
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, floor, floorUheight, FloorDheight)
                        ElseIf floor.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                            ' GetQFAbsoluteUDHeight takes the bottom before the top, the reverse
                            ' of GetBoardAbsoluteUDHeight.
                            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, floor, FloorDheight, floorUheight)
                        End If
                    Else
                        If Not Intersect.IsSolidIntersect(curEle, floor) Then '取消不相交的图元
                            Continue For
                        End If
                        Dim ply = MemoryProperDataClass.GetBoardPlyByType(m_doc, floor)
                        ' The bounding box is read in the element's owner view and converted from
                        ' feet to millimetres with 304.8. With a ply, the range is centred on the
                        ' box: max 3000, min 2800 and ply 120 give top 2960 and bottom 2840.
                        Dim boundingBox = floor.BoundingBox(m_doc.GetElement(floor.OwnerViewId))
                        Dim uPermitHeight = boundingBox.Max.Z * 304.8
                        Dim dPermitHeight = boundingBox.Min.Z * 304.8
                        If ply = 0 Then
                            floorUheight = uPermitHeight
                            FloorDheight = dPermitHeight
                        Else
                            floorUheight = (uPermitHeight + dPermitHeight + ply) / 2
                            FloorDheight = (uPermitHeight + dPermitHeight - ply) / 2
                        End If
                    End If
                    Dim unitply = MemoryProperDataClass.GetBoardPlyByType(m_doc, floor)
                    ' An element is kept only when its bottom lies below the host's rounded
                    ' bottom. When the bottoms are equal, the element with the larger id wins, so
                    ' two slabs at the same level do not both take each other.
                    If FloorDheight < CInt(dheight) OrElse (CInt(dheight) = FloorDheight AndAlso floor.Id.IntegerValue > host.Id.IntegerValue) Then
                        '获取板/洞底部界面
                        Dim plyTemp = 0
                        Dim ISCross1 = IsCross(uheight, dheight, floorUheight, FloorDheight, plyTemp)
                        ' An element qualifies when its height range crosses the host or its top
                        ' meets the host bottom within 0.00001.
                        If ISCross1 OrElse Math.Abs(dheight - floorUheight) < 0.00001 Then
                            Dim getbottomareaGraphy = GetBoardBottomAreaObj(floor)
                            If Not getbottomareaGraphy Is Nothing Then
                                ' The element's bottom outline must overlap the host outline in
                                ' plan before it or any of its holes is recorded.
                                If OverlayClass.IsOverGraphy1(areaGraphy, getbottomareaGraphy) Then
                                    Dim llevelAreaGraphy As New LevelAreaGraphy
                                    llevelAreaGraphy.areaGraphy = getbottomareaGraphy
                                    llevelAreaGraphy.upheight = floorUheight
                                    llevelAreaGraphy.downheight = FloorDheight
                                    llevelAreaGraphy.elem = floor
                                    colLevelAreaGraphy.Add(llevelAreaGraphy)

                                    ' Holes of that element that also overlap the host inherit the
                                    ' element's heights and element reference.
                                    Dim colHoleBoard = girderClass.GetHoleObj(m_doc, m_app, floor)
                                    If Not colHoleBoard Is Nothing AndAlso colHoleBoard.Count > 0 Then
                                        For Each pHole As GraphicsBlock In colHoleBoard
                                            If OverlayClass.IsOverGraphy1(areaGraphy, pHole) Then
                                                Dim llevelAreaGraphy1 As New LevelAreaGraphy
                                                llevelAreaGraphy1.areaGraphy = pHole
                                                llevelAreaGraphy1.upheight = floorUheight
                                                llevelAreaGraphy1.downheight = FloorDheight
                                                llevelAreaGraphy1.elem = floor
                                                colFloorHoleLevelGraphy.Add(llevelAreaGraphy1)
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' These items are added with no height or overlap test; elem comes from the stored id and
        ' may not resolve to an element.
        If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            For Each item As OverObjClass In poleWallGirderAreaParam
                Dim llevelAreaGraphy As New LevelAreaGraphy
                llevelAreaGraphy.areaGraphy = item.obj
                llevelAreaGraphy.upheight = item.upHeight
                llevelAreaGraphy.downheight = item.downHeight
                llevelAreaGraphy.elem = m_doc.GetElement(New ElementId(item.id))
                colLevelAreaGraphy.Add(llevelAreaGraphy)
            Next
        End If
        Return colLevelAreaGraphy
    End Function

    ''' <summary>
    ''' BoardVolParam is always replaced with a new BoardAreaParam, and col3DCheckId gathers ids
    ''' from both the overlap step and the over-area step.
    ''' </summary>
    Private Sub GetBoardParam(colCrossPole As Collection, colCrossTwall As Collection, colCrossGirder As Collection, colCrossFloor As Collection, BoardObj As GraphicsBlock, boardElem As Element, ByRef BoardVolParam As BoardAreaParam, ByRef col3DCheckId As Collection)
        BoardVolParam = New BoardAreaParam
        Dim temparea = 0.0  '板原始面积
        Dim tempvol = 0.0   '板原始体积
        temparea = BoardObj.CalcArea
        Dim colLevelAreaGraphy As New Collection
        Dim col As Collection = Nothing   '获得的实体图元新的交叠对象集合
        ' CalcGirderAndTWallArea writes the pole, girder and wall areas straight into
        ' BoardVolParam and returns the new overlap collection in col.
        CalcGirderAndTWallArea(BoardObj, colCrossPole, colCrossGirder, colCrossTwall, True, colLevelAreaGraphy, 1, Nothing, BoardVolParam.poleArea, BoardVolParam.girderArea, BoardVolParam.twallArea, col, col3DCheckId)
        ' GetBDArea uses col, so it must run after the overlap step.
        tempvol = GetBDArea(m_doc, m_app, boardElem, BoardObj, col)
        ' When the deducted area equals the original area, the method stops early. BArea, DArea,
        ' Ply and overArea keep their defaults, while the pole, girder and wall areas stay set.
        If temparea = tempvol Then
            Exit Sub
        End If
        BoardVolParam.BArea = temparea
        BoardVolParam.DArea = tempvol
        BoardVolParam.Ply = MemoryProperDataClass.GetBoardPlyByType(boardElem.Document, boardElem)
        ' The overlap collection col is passed where the over-area calculation takes its wall
        ' parameters, and the Object result is converted with CDbl.
        BoardVolParam.overArea = CDbl(GetBoardOverAreaByEntity(boardElem, BoardObj, colCrossFloor, col, col3DCheckId))
    End Sub

End Class
