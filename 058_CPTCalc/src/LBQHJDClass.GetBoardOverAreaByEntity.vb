' Computes slab-related quantities for walls and boards by clipping plan graphics against
' neighbouring components and summing their CalcArea results by elevation.
' GetBoardOverAreaByEntity wraps the board and the level area graphics from GetLevelAreaGraphy as
' OverObjClass records. It resolves their overlaps with GetOverObjWithoutRepeat, adds floor-type
' pieces from the main set and subtracts floor-type pieces from the exclusion set. GetWallParam
' fills a TWallVolParam in a fixed order: GetTWallSubPole runs first because the column graphics,
' candidate list and id list it produces feed CalcSubLen and GetWallAverGirderBoardPlyByEntity.
' Element ids picked up along the way are written once into the shared col3DCheckId collection,
' keyed by their id string.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

#Region "--计算墙洞部门体积--"
    ''' <summary>
    ''' 根据面图元获取开洞部分的体积属性
    ''' </summary>
    Private Function GetBoardOverAreaByEntity(board As Element, boardAreaGraphy As GraphicsBlock,
                                                 colCrossFloor As Collection, twallParam As Collection,
                                              ByRef col3DCheckId As Collection) As Object
        ' With no crossing floors nothing can overlap the board, so the result is zero without
        ' calling GetLevelAreaGraphy, and col3DCheckId is left untouched.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return 0
        Dim resVal As Double = 0
        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        ' The board's absolute top and bottom elevations come back through ByRef arguments; they
        ' bound every height test below.
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, upHeight, downHeight)
       
        ' Each key equals its value, and Collection.Add throws on a repeated key, so the constants
        ' listed here must be distinct.
        Dim overFloorParam As New Collection    '与楼板重叠
        
        overFloorParam.Add(RevitFloB1, RevitFloB1, , )
        overFloorParam.Add(RevitFloB2, RevitFloB2, , )
        overFloorParam.Add(RevitFloB3, RevitFloB3, , )
        overFloorParam.Add(RevitFloB4, RevitFloB4, , )
        overFloorParam.Add(RevitFloB5, RevitFloB5, , )
        overFloorParam.Add(RevitFloB6, RevitFloB6, , )
        overFloorParam.Add(RevitFloB7, RevitFloB7, , )
        overFloorParam.Add(RevitFloB8, RevitFloB8, , )
        overFloorParam.Add(RevitFloB11, RevitFloB11, , )
        overFloorParam.Add(RevitFloB12, RevitFloB12, , )
       
        Dim overPolyWallParam As New Collection
        overPolyWallParam.Add("UNREADABLE_1", "UNREADABLE_1", , )
        overPolyWallParam.Add("UNREADABLE_2", "UNREADABLE_2", , )

        Dim overPolyBeamParam As New Collection '梁
        overPolyBeamParam.Add(RevitFloL4, RevitFloL4, , )
        overPolyBeamParam.Add(RevitFloL6, RevitFloL6, , )
        overPolyBeamParam.Add(RevitFloL7, RevitFloL7, , )
        overPolyBeamParam.Add(RevitFloL8, RevitFloL8, , )
        overPolyBeamParam.Add(RevitFloL9, RevitFloL9, , )
        '砌体墙 ，构造柱 圈梁
        Dim overPolyColumnParam As Collection = Nothing
        '构造柱
        Dim overPolyStrucColumnParam As Collection = Nothing

        '父OverObjClass
        Dim boardOverObjClass As New CptLib.OverObjClass
        ' The board is the parent record that GetOverObjWithoutRepeat clips every candidate
        ' against.
        boardOverObjClass.obj = boardAreaGraphy
        boardOverObjClass.upHeight = upHeight
        boardOverObjClass.downHeight = downHeight
        boardOverObjClass.id = board.Id.IntegerValue

        '与楼板相交楼层图元
        Dim mColLevelAreaGraphy As Collection = Nothing
        ' Mode 1 returns the level area graphics that overlap the board, and fills
        ' mColLevelAreaGraphy ByRef with a second set that is later subtracted rather than added.
        Dim overFloorLevelAreaGraphy As Collection = GetLevelAreaGraphy(board, 1,
                                                                           boardAreaGraphy,
                                                                           twallParam,
                                                                           colCrossFloor,
                                                                           mColLevelAreaGraphy)
        '开始计算墙洞部门体积
        If Not overFloorLevelAreaGraphy Is Nothing AndAlso overFloorLevelAreaGraphy.Count > 0 Then
            Dim overFloorOverObjClass As New Collection
            ' Entries without an element get id 0, which keeps them in the overlap calculation as
            ' clipping shapes while the loop after GetOverObjWithoutRepeat skips them for both the
            ' sum and col3DCheckId.
            For Each entity As Object In overFloorLevelAreaGraphy
                Dim curLevelAreaGraphy As LevelAreaGraphy = entity
                Dim overFloor As New CptLib.OverObjClass
                overFloor.obj = curLevelAreaGraphy.areaGraphy
                overFloor.upHeight = curLevelAreaGraphy.upheight
                overFloor.downHeight = curLevelAreaGraphy.downheight
                If curLevelAreaGraphy.elem Is Nothing Then
                    overFloor.id = 0
                Else
                    overFloor.id = curLevelAreaGraphy.elem.Id.IntegerValue
                End If
                overFloorOverObjClass.Add(overFloor)
            Next
            '开始获取与板重叠的模型
            Dim realOverModel As Collection = Nothing
            ' Column and structural column parameters are passed as Nothing, so only the floor,
            ' wall and beam parameter sets apply in this call.
            GetOverObjWithoutRepeat(boardOverObjClass, overFloorParam, overPolyWallParam,
                                    overPolyBeamParam, overPolyColumnParam, overPolyStrucColumnParam,
                                    overFloorOverObjClass, realOverModel)
            '得到理论上与板重叠的体积之后开始计算开洞部分
            If Not realOverModel Is Nothing AndAlso realOverModel.Count > 0 Then
                For index As Integer = 1 To realOverModel.Count
                    Dim overObjClass As CptLib.OverObjClass = realOverModel.Item(index)
                    '添加到3D检查表中
                    If IsDBNull(overObjClass.id) OrElse overObjClass.id = 0 Then Continue For
                    Dim flag As Integer = 0
                    ' A piece counts when its height range crosses the board's or when its top
                    ' touches the board bottom within 0.00001; for example, a board from 3000 to
                    ' 3120 and a piece from 2880 to 3000 are accepted through the touching test.
                    If IsCross(upHeight, downHeight, overObjClass.upHeight, overObjClass.downHeight, flag) OrElse Math.Abs(downHeight - overObjClass.upHeight) < 0.00001 Then
                        Dim sElem As Element = m_doc.GetElement(New ElementId(overObjClass.id))
                        ' Only pieces whose component class resolves to floorType add to the
                        ' result, but every piece accepted by the height test, whatever its class,
                        ' is still registered in col3DCheckId below.
                        If MemoryProperDataClass.GetComponentClassName(sElem, m_doc, BasicTableFloor) = floorType Then
                            ' In the touching example the piece bottom 2880 is below the board
                            ' bottom 3000, so its CalcArea is added.
                            If overObjClass.downHeight <= downHeight Then '开槽内的墙、梁、楼板，只计算综合楼面最大板底标高以下的体积
                                resVal = resVal + overObjClass.obj.CalcArea()
                            End If
                        End If
                        '1.添加到3D检查中的Collection中
                        If Not col3DCheckId.Contains(overObjClass.id.ToString()) Then
                            col3DCheckId.Add(overObjClass.id, overObjClass.id.ToString())
                        End If
                    End If
                Next
            End If
        End If
        '需要排出的部门
        If Not mColLevelAreaGraphy Is Nothing AndAlso mColLevelAreaGraphy.Count > 0 Then
            ' The exclusion set is wrapped the same way, but its pieces are subtracted from the
            ' result and are not added to col3DCheckId.
            Dim overFloorOverObjClass1 As New Collection
            For Each entity As Object In mColLevelAreaGraphy
                Dim curLevelAreaGraphy As LevelAreaGraphy = entity

                Dim overFloor As New CptLib.OverObjClass
                overFloor.obj = curLevelAreaGraphy.areaGraphy
                overFloor.upHeight = curLevelAreaGraphy.upheight
                overFloor.downHeight = curLevelAreaGraphy.downheight
                If curLevelAreaGraphy.elem Is Nothing Then
                    overFloor.id = 0
                Else
                    overFloor.id = curLevelAreaGraphy.elem.Id.IntegerValue
                End If
                overFloorOverObjClass1.Add(overFloor)
            Next
            '开始获取与板重叠的模型
            Dim realOverModel1 As Collection = Nothing
            ' This overload takes only the floor and wall parameter sets, so beams do not take
            ' part in the exclusion overlap.
            GetOverObjWithoutRepeat(boardOverObjClass, overFloorParam, overPolyWallParam,
                                    overFloorOverObjClass1, realOverModel1)
            '得到理论上与板重叠的体积之后开始计算开洞部分
            If Not realOverModel1 Is Nothing AndAlso realOverModel1.Count > 0 Then
                For index As Integer = 1 To realOverModel1.Count
                    Dim overObjClass As CptLib.OverObjClass = realOverModel1.Item(index)
                    If IsDBNull(overObjClass.id) OrElse overObjClass.id = 0 Then Continue For

                    ' Non-floor pieces are skipped before the height test, and unlike the first
                    ' loop there is no touching tolerance: a piece must cross the board's height
                    ' range to be subtracted.
                    If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObjClass.id)), m_doc, BasicTableFloor) <> floorType Then Continue For
                    Dim flag As Integer = 0
                    If IsCross(upHeight, downHeight, overObjClass.upHeight, overObjClass.downHeight, flag) Then
                        If overObjClass.downHeight <= downHeight Then
                            resVal = resVal - overObjClass.obj.CalcArea() '开槽内的墙、梁、楼板，只计算综合楼面板标高以下的体积
                        End If
                    End If
                Next
            End If
        End If

        ' The value is a Double here, while the early exit returns the Integer 0; both reach the
        ' caller boxed as Object.
        Return resVal
    End Function
#End Region

#Region "--获取墙参数："
    ''' <summary>
    ''' 获取墙工程量参数
    ''' 长度，体积
    ''' </summary>
    Private Sub GetWallParam(colCrossKQPole As Collection,
                             colCrossGirder As Collection,
                             colCrossFloor As Collection,
                             colCrossWall As Collection,
                             WallObj As GraphicsBlock,
                             WallObj1 As GraphicsBlock,
                             WallObj2 As GraphicsBlock,
                             wall As Element, ByRef TWallVolParam As TWallVolParam,
                           ByRef col3DCheckId As Collection)

        ' A fresh TWallVolParam replaces whatever the caller passed in, so no earlier values
        ' survive.
        TWallVolParam = New TWallVolParam
        TWallVolParam.name = wall.Name
        TWallVolParam.len = WallObj.CalcLen
        ' Elevations here are Integer, so the height stored below is a whole-number difference;
        ' for example, top 3000 and bottom 0 give 3000.
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        '获取墙的上下标高
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, upHeight, downHeight)
        TWallVolParam.height = upHeight - downHeight
        '获取墙厚
        Dim ply As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
        ' Half the thickness is used to offset the wall's length graphic into its plan area,
        ' giving an outline of full wall thickness.
        TWallVolParam.ply = ply
        '对墙进行偏移，以便后续计算
        Dim wallAreaGraphy As GraphicsBlock = BaseGraphy.GetAreaObj(WallObj, ply / 2)
        '墙内部分柱子
        '开槽中的柱子
        Dim girderPoleList As Collection = New Collection
        ' Stays Nothing if no column survives the overlap checks; the later calls receive it in
        ' that state.
        Dim poleObjs As GraphicsBlock() = Nothing
        '本身砼柱子
        '以下为柱子内的数据
        Dim poleSubObjParam As Collection = New Collection
        ' By parameter position, girderPoleList receives every column candidate that overlaps the
        ' wall in plan and height, while poleSubObjParam receives the ids of the columns that
        ' survive overlap resolution. Both lists, together with poleObjs, are then passed to
        ' CalcSubLen and GetWallAverGirderBoardPlyByEntity, so this call must come first.
        GetTWallSubPole(wall, wallAreaGraphy, colCrossKQPole,
                        poleObjs, TWallVolParam.poleVol,
                        girderPoleList, poleSubObjParam, col3DCheckId)
        '获取砌体墙计算，计算墙体积
        TWallVolParam.twallLen = CalcSubLen(wall, WallObj, WallObj1,
                                            WallObj2, wallAreaGraphy,
                                            colCrossWall, poleObjs,
                                            girderPoleList, poleSubObjParam,
                                            TWallVolParam.twallVol, col3DCheckId)
        '获取综合楼面
        TWallVolParam.girderHeight = GetWallAverGirderBoardPlyByEntity(wall, wallAreaGraphy,
                                                                       1, colCrossGirder,
                                                                       colCrossFloor,
                                                                       poleSubObjParam,
                                                                       girderPoleList,
                                                                       TWallVolParam.girderFormula,
                                                                       col3DCheckId)
    End Sub
#End Region


#Region "--墙内部分柱子--"
    ''' <summary>
    ''' 获取与墙相交柱子参数,实体图元计算
    ''' </summary>
    ''' <param name="wall">墙构件</param>
    ''' <param name="wallAreaGraphy">墙平面图形</param>
    ''' <param name="colCrossPole">与墙相交图元</param>
    ''' <param name="poleObjs">砼柱子集合</param>
    ''' <param name="poleVol">砼柱子体积</param>
    Private Sub GetTWallSubPole(wall As Element, wallAreaGraphy As GraphicsBlock, colCrossPole As Collection,
                                ByRef poleObjs As GraphicsBlock(), ByRef poleVol As Double, ByRef objParam As Collection,
                                ByRef colSubVolPole As Collection, ByRef col3dCheckId As Collection)
        ' Creating the list here lets callers pass Nothing; the caller still receives the new
        ' instance through ByRef.
        If objParam Is Nothing Then objParam = New Collection
        ' With no crossing columns, poleObjs and poleVol keep the values the caller passed.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Return
        Dim upHeight1 As Double = 0
        Dim downHeight1 As Double = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, upHeight1, downHeight1)
        '获取柱子,暂时只考虑柱子
        For Each locPole As Element In colCrossPole
            Dim pub As New Judgement
            Dim upHeight As Integer = 0
            Dim downHeight As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, locPole, upHeight, downHeight)
            Dim flag As Integer = 0
            If Not IsCross(upHeight1, downHeight1, upHeight, downHeight, flag) Then Continue For
            Dim locPoleAreaGraphy As GraphicsBlock = Nothing
            If Not MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, locPole, locPoleAreaGraphy) Then Continue For
            If locPoleAreaGraphy Is Nothing OrElse locPoleAreaGraphy.CalcArea() <= 0 Then Continue For
            If Not GraphicsMathLib.OverlayClass.IsOverGraphy1(locPoleAreaGraphy, wallAreaGraphy) Then Continue For
            Dim overObjClass As New CptLib.OverObjClass
            overObjClass.obj = locPoleAreaGraphy
            overObjClass.id = locPole.Id.IntegerValue
            overObjClass.upHeight = upHeight
            overObjClass.downHeight = downHeight
            ' Priority 1 marks a record as a column; only pieces carrying it add to poleVol later.
            overObjClass.priority = 1
            objParam.Add(overObjClass)
        Next
        ' Candidates are regrouped by elevation into sub-collections, and each group is clipped
        ' against the wall separately.
        Dim objParamCollection As Collection = OrderAreaGraphysByElevation1(objParam)
        Dim curWallOverObjClass As New CptLib.OverObjClass
        curWallOverObjClass.obj = wallAreaGraphy
        curWallOverObjClass.upHeight = upHeight1
        curWallOverObjClass.downHeight = downHeight1
        curWallOverObjClass.id = curEle.Id.IntegerValue
        If Not objParamCollection Is Nothing AndAlso objParamCollection.Count > 0 Then
            '遍历计算
            For Each objParamByFloor As Collection In objParamCollection
                ' GetOverObjWithoutRepeat clips this group's columns against the wall record and
                ' returns the resulting pieces.
                Dim polyResultParam As Collection = Nothing
                '减掉上层柱子
                GetOverObjWithoutRepeat(curWallOverObjClass, objParamByFloor, polyResultParam)
                If Not polyResultParam Is Nothing AndAlso polyResultParam.Count > 0 Then
                    For Each overObjClass As CptLib.OverObjClass In polyResultParam
                        ' Pieces with id 0 or DBNull have no element and are ignored.
                        If Not IsDBNull(overObjClass.id) AndAlso overObjClass.id <> 0 Then
                            '2.添加到汇总表中
                            Dim flag As Integer = 0
                            If IsCross(upHeight1, downHeight1, overObjClass.upHeight, overObjClass.downHeight, flag) Then
                                '开槽内需要包含的柱子，只计算综合楼面板顶标高以下的体积
                                If overObjClass.priority = 1 Then
                                    ' The piece's CalcArea is multiplied by the flag value that
                                    ' IsCross set for this piece's height range before being
                                    ' added.
                                    poleVol = poleVol + overObjClass.obj.CalcArea() * flag
                                End If
                                '3.add to col figid
                                If Not colSubVolPole.Contains(CStr(overObjClass.id)) Then
                                    ' Keyed by id string, so a column split into several pieces or
                                    ' appearing in several groups is listed only once here and
                                    ' once in col3dCheckId.
                                    colSubVolPole.Add(overObjClass.id, CStr(overObjClass.id))
                                End If
                                '2.添加到3D中的集合Collection之中
                                If Not col3dCheckId.Contains(CStr(overObjClass.id)) Then
                                    col3dCheckId.Add(overObjClass.id, CStr(overObjClass.id))
                                End If
                                ' The array grows by one per accepted piece. ReDim(0) gives length
                                ' 1, then ReDim Preserve to the old length adds one more slot, so
                                ' after three pieces the length is 3 and index 2 holds the last
                                ' graphic.
                                If poleObjs Is Nothing Then
                                    ReDim poleObjs(0)
                                Else
                                    ReDim Preserve poleObjs(poleObjs.Length)
                                End If
                                poleObjs(poleObjs.Length - 1) = overObjClass.obj
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub
#End Region

End Class
