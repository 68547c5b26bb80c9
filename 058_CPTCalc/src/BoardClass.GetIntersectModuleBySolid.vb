' Works out, for one board solid, how much of each given face is covered by neighbouring elements
' in a set of categories and by openings, and adds that covered area to a per-category total. Each
' category's elements are first split against the board solid into diff and cache lists. Planar
' faces are then turned into 2D graphics in a face-relative coordinate system. Each category's
' regions on a graphic are tagged with a priority code from 1 to 18, and GetModuleOverObj resolves
' them against the face graphic before the areas are summed by code. Non-planar faces instead use
' intersection solids built once and measured by GetNeedSubArea. All solid operations add to one
' local col3DCache, which goes to AddErrorInfo after the face loop, and the class members m_doc,
' curEle, XYZRef and PRECISION are read along the way.
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports System.Math
Imports CptLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports ElevationLib


Partial Public Class BoardClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Sums, per component category, how much of each given face of the board solid is covered by
    ''' intersecting elements, and returns the totals in BoardModuleInfo. col3DCheckId is shared
    ''' with the caller and gains the id of every element whose covered area was counted on a planar
    ''' face. With an empty colFace nothing is added and moduleInfo comes back as created.
    ''' </summary>
    Private Function GetIntersectModule(curSolid As Solid, colFace As List(Of Face), boardInterElem As BoardInterElem, ByRef col3DCheckId As Collection, CalcItem As String) As BoardModuleInfo
        ' Every total below is only ever increased with +=, so each one starts from the value the
        ' BoardModuleInfo constructor gives, and a face that contributes nothing leaves it
        ' unchanged.
        Dim moduleInfo As New BoardModuleInfo
        ' Local to this call: every split and intersection call below adds into it, so the entries
        ' of all categories end up in one collection, and that collection is handed to
        ' AddErrorInfo once, at the end.
        Dim col3DCache As New Collection

        ' mSolid is the same Solid reference as curSolid, so every split, intersection and area
        ' call below works against this one board solid.
        Dim mSolid = curSolid
        ' The inter lists stay Nothing unless a non-planar face is met, because planar faces read
        ' only the diff and cache lists. A face set that is all planar never builds them.
        Dim interZDSolidInfo As List(Of SolidInfo) = Nothing
        ' The diff and cache lists are passed in empty and are read later by GetAreaGraphyParam
        ' for every planar face, so the split call must fill them in place. If it adds nothing,
        ' that category gives no regions.
        Dim diffZDSolidInfo As New List(Of SolidInfo)
        Dim cacheZDSolidInfo As New List(Of SolidInfo)
        ' Every category is split against the whole board solid once, before the face loop. The
        ' diff and cache lists are then shared by every planar face, and all calls add to the same
        ' col3DCache.
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterZD, diffZDSolidInfo, cacheZDSolidInfo, col3DCache)
        ' Each category repeats the same three steps: an inter list left Nothing, two empty lists,
        ' and a split of its element collection from boardInterElem against mSolid.
        Dim interMTJSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffMTJSolidInfo As New List(Of SolidInfo)
        Dim cacheMTJSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterMTJ, diffMTJSolidInfo, cacheMTJSolidInfo, col3DCache)
        Dim interJCLSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffJCLSolidInfo As New List(Of SolidInfo)
        Dim cacheJCLSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterJCL, diffJCLSolidInfo, cacheJCLSolidInfo, col3DCache)
        Dim interDLJCSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffDLJCSolidInfo As New List(Of SolidInfo)
        Dim cacheDLJCSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterDLJC, diffDLJCSolidInfo, cacheDLJCSolidInfo, col3DCache)

        Dim interTXJCSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffTXJCSolidInfo As New List(Of SolidInfo)
        Dim cacheTXJCSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterTXJC, diffTXJCSolidInfo, cacheTXJCSolidInfo, col3DCache)
        Dim interSBJCSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffSBJCSolidInfo As New List(Of SolidInfo)
        Dim cacheSBJCSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterSBJC, diffSBJCSolidInfo, cacheSBJCSolidInfo, col3DCache)
        Dim interYZZSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffYZZSolidInfo As New List(Of SolidInfo)
        Dim cacheYZZSolidInfo As New List(Of SolidInfo)
        ' The YZ column categories, HJD and DG each use their own split function, and the rest
        ' share the generic one. Each must still fill the same diff and cache lists that the face
        ' loop reads.
        GetInterAndDiffSolidYZZ(mSolid, boardInterElem.colInterYZZ, diffYZZSolidInfo, cacheYZZSolidInfo, col3DCache)
        Dim interYZLSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffYZLSolidInfo As New List(Of SolidInfo)
        Dim cacheYZLSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolidYZL(mSolid, boardInterElem.colInterYZL, diffYZLSolidInfo, cacheYZLSolidInfo, col3DCache)
        Dim interYZQSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffYZQSolidInfo As New List(Of SolidInfo)
        Dim cacheYZQSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolidYZQ(mSolid, boardInterElem.colInterYZQ, diffYZQSolidInfo, cacheYZQSolidInfo, col3DCache)
        Dim interYZBSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffYZBSolidInfo As New List(Of SolidInfo)
        Dim cacheYZBSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolidYZB(mSolid, boardInterElem.colInterYZB, diffYZBSolidInfo, cacheYZBSolidInfo, col3DCache)
        Dim interYZYTBSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffYZYTBSolidInfo As New List(Of SolidInfo)
        Dim cacheYZYTBSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolidYZYTB(mSolid, boardInterElem.colInterYZYTB, diffYZYTBSolidInfo, cacheYZYTBSolidInfo, col3DCache)

        Dim interYZKTBSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffYZKTBSolidInfo As New List(Of SolidInfo)
        Dim cacheYZKTBSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolidYZKTB(mSolid, boardInterElem.colInterYZKTB, diffYZKTBSolidInfo, cacheYZKTBSolidInfo, col3DCache)

        Dim interYZLTSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffYZLTSolidInfo As New List(Of SolidInfo)
        Dim cacheYZLTSolidInfo As New List(Of SolidInfo)
        ' YZLT regions are later tagged with code 2, like the YZ column groups split above, but
        ' this group's split uses the generic GetInterAndDiffSolid.
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterYZLT, diffYZLTSolidInfo, cacheYZLTSolidInfo, col3DCache)

        Dim interZMSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffZMSolidInfo As New List(Of SolidInfo)
        Dim cacheZMSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterZM, diffZMSolidInfo, cacheZMSolidInfo, col3DCache)

        Dim interPoleSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffPoleSolidInfo As New List(Of SolidInfo)
        Dim cachePoleSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterPole, diffPoleSolidInfo, cachePoleSolidInfo, col3DCache)
        Dim interHJDSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffHJDSolidInfo As New List(Of SolidInfo)
        Dim cacheHJDSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolidHJD(mSolid, boardInterElem.colInterHJD, diffHJDSolidInfo, cacheHJDSolidInfo, col3DCache)
        Dim interTWallSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffTWallSolidInfo As New List(Of SolidInfo)
        Dim cacheTWallSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterTWall, diffTWallSolidInfo, cacheTWallSolidInfo, col3DCache)
        Dim interGirderSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffGirderSolidInfo As New List(Of SolidInfo)
        Dim cacheGirderSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterGirder, diffGirderSolidInfo, cacheGirderSolidInfo, col3DCache)
        Dim interJsjSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffJsjSolidInfo As New List(Of SolidInfo)
        Dim cacheJsjSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterJsj, diffJsjSolidInfo, cacheJsjSolidInfo, col3DCache)
        Dim interDGSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffDGSolidInfo As New List(Of SolidInfo)
        Dim cacheDGSolidInfo As New List(Of SolidInfo)
        GetDGInterAndDiffSolid(mSolid, boardInterElem.colInterDG, diffDGSolidInfo, cacheDGSolidInfo, col3DCache)

        Dim interLJYSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffLJYSolidInfo As New List(Of SolidInfo)
        Dim cacheLJYSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterLJY, diffLJYSolidInfo, cacheLJYSolidInfo, col3DCache)

        Dim interSlabEdgeSolidInfo As List(Of SolidInfo) = Nothing
        Dim diffSlabEdgeSolidInfo As New List(Of SolidInfo)
        Dim cacheSlabEdgeSolidInfo As New List(Of SolidInfo)
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterSlabEdge, diffSlabEdgeSolidInfo, cacheSlabEdgeSolidInfo, col3DCache)

        ' The board category has no intersection list, so only planar faces count board overlaps.
        Dim diffBoardSolidInfo As New List(Of SolidInfo)
        Dim cacheBoardSolidInfo As New List(Of SolidInfo)
        ' colInterBoard is split like the component categories; its regions are gathered with code
        ' 18 and summed into interBoardModule.
        GetInterAndDiffSolid(mSolid, boardInterElem.colInterBoard, diffBoardSolidInfo, cacheBoardSolidInfo, col3DCache)

        '用孔洞减去门窗洞以及砌体嵌入口合并的实体
        Dim diffHoleSolidInfo As New List(Of SolidInfo)
        ' interHoleSolidInfo takes the argument slot that the other categories use for their cache
        ' list. It is later passed with code 1, the only code that is summed into interHoleModule.
        Dim interHoleSolidInfo As New List(Of SolidInfo)
        '门窗洞只减模数，不需要加缓存
        GetInterAndDiffSolid(mSolid, boardInterElem.holeSolid, diffHoleSolidInfo, interHoleSolidInfo, col3DCache)

        '用剪切体面和实体柱子相交，得到相交部分剪切体的剪切面（假剪切面)
        '用假剪切面和门窗洞及异形墙洞和嵌入口相交进行区域相减，得到柱子对应剪切面的区域
        '面积乘以柱子对应体积，得到柱子扣减的门窗洞模数、门窗洞加柱子模数

        '记录图元是不是只需要计算一次，已经计算过的将不再计算
        Dim bCalcOnce As Boolean = True
        '定义剪切面相对坐标系
        Dim axisX As Autodesk.Revit.DB.Line = Nothing
        ' These are declared once, outside the loop, and are filled by GetRelativeCoordinate;
        ' axisInfo copies them only when that call returns True.
        Dim axisY As Autodesk.Revit.DB.Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        ' xRef and yRef are passed to no call here, so axisInfo.xRef and axisInfo.yRef are set to
        ' 0 for every face.
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        ' Local copy of the member XYZRef; it is handed to GetRelativeCoordinate for each planar
        ' face and then stored in axisInfo.xyzRef.
        Dim xyzRef As String = XYZRef
        ' One axisInfo is reused for every face. Its fields are overwritten for each planar face
        ' before it is used.
        Dim axisInfo As New MTJClass.AxisInformation

        '遍历剪切面,增加其对 z 轴垂直平行的墙面的处理
        For Each intersectFace In colFace

            '将剪切面处理成不等边三角形、矩形或平行四边形，得到剪切面的相对坐标系、边线基点、边线终点。
            If TypeOf intersectFace Is PlanarFace Then

                'z 是否竖直
                Dim vertical As Boolean = False
                ' A planar face has a single normal, so sampling it at UV(0.5, 0.5) is enough. The
                ' flag is set when the normal points along +Z or -Z, that is when the face lies
                ' horizontal. Such faces are converted without the relative axes.
                If Abs(intersectFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse _
                    Abs(intersectFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    ' Worked case, for a small PRECISION: a face with normal (0, 0, -1) gives Z +
                    ' 1 = 0, so the flag becomes True. A side face with normal (1, 0, 0) gives
                    ' differences of magnitude 1 in both tests, so the flag stays False.
                    vertical = True
                End If

                ' When no relative coordinate system can be set up, this planar face is skipped
                ' and contributes nothing. It does not fall through to the non-planar branch.
                If CalcGeometry3D.GetRelativeCoordinate(intersectFace, axisX, axisY, originPt, vectorX, vectorY, xyzRef) = True Then
                    ' axisInfo is written only inside this branch, so the GetAreaGraphyParam calls
                    ' for this face always see this face's axes, not those of an earlier face.
                    axisInfo.axisX = axisX
                    axisInfo.axisY = axisY
                    axisInfo.originPt = originPt
                    axisInfo.vectorX = vectorX
                    axisInfo.vectorY = vectorY
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef
                    '根据剪切面的相对坐标系变换为几何图形组合
                    Dim colgeometries As GraphicsWithHole() = Nothing
                    ' Both conversion overloads fill colgeometries. Horizontal faces use the one
                    ' without axisInfo, yet axisInfo is still passed to every GetAreaGraphyParam
                    ' call below.
                    If vertical Then
                        CalcTransform.TransformFaceToAreaGraphy(intersectFace, colgeometries)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(intersectFace, axisInfo, colgeometries)
                    End If
                    ' When the face cannot be converted to graphics it adds no area and records no
                    ' id.
                    If colgeometries IsNot Nothing Then
                        ' One face can convert into several GraphicsWithHole items. Each is
                        ' resolved on its own, and all of their areas and ids go into the same
                        ' totals and the same id collection.
                        For Each colgeom In colgeometries
                            ' A fresh list per geometry keeps the regions of one graphic out of
                            ' the next graphic's area.
                            Dim colOverObjs As List(Of BasicOverObjClass1) = Nothing
                            ' holeObjs is cleared before the overlap regions are gathered for this
                            ' graphic.
                            colgeom.holeObjs = Nothing
                            '获取相交的门洞、窗洞及各构件区域
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, interHoleSolidInfo, diffHoleSolidInfo, axisInfo, 1, colOverObjs)
                            ' Seven column groups, from YZZ to YZLT, all share code 2, so their
                            ' regions fall into one bucket, and the summing step has to recover
                            ' the group from each element's class name. Every call receives the
                            ' cache list before the diff list.
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheYZZSolidInfo, diffYZZSolidInfo, axisInfo, 2, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheYZLSolidInfo, diffYZLSolidInfo, axisInfo, 2, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheYZQSolidInfo, diffYZQSolidInfo, axisInfo, 2, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheYZBSolidInfo, diffYZBSolidInfo, axisInfo, 2, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheYZYTBSolidInfo, diffYZYTBSolidInfo, axisInfo, 2, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheYZKTBSolidInfo, diffYZKTBSolidInfo, axisInfo, 2, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheYZLTSolidInfo, diffYZLTSolidInfo, axisInfo, 2, colOverObjs)
                            ' From here on, each code from 3 to 18 belongs to exactly one category
                            ' and matches exactly one Case in the summing step below.
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheMTJSolidInfo, diffMTJSolidInfo, axisInfo, 3, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheDLJCSolidInfo, diffDLJCSolidInfo, axisInfo, 4, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheZDSolidInfo, diffZDSolidInfo, axisInfo, 5, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheJCLSolidInfo, diffJCLSolidInfo, axisInfo, 6, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheTXJCSolidInfo, diffTXJCSolidInfo, axisInfo, 7, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheSBJCSolidInfo, diffSBJCSolidInfo, axisInfo, 8, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheZMSolidInfo, diffZMSolidInfo, axisInfo, 9, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cachePoleSolidInfo, diffPoleSolidInfo, axisInfo, 10, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheHJDSolidInfo, diffHJDSolidInfo, axisInfo, 11, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheTWallSolidInfo, diffTWallSolidInfo, axisInfo, 12, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheGirderSolidInfo, diffGirderSolidInfo, axisInfo, 13, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheJsjSolidInfo, diffJsjSolidInfo, axisInfo, 14, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheDGSolidInfo, diffDGSolidInfo, axisInfo, 15, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheLJYSolidInfo, diffLJYSolidInfo, axisInfo, 16, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheSlabEdgeSolidInfo, diffSlabEdgeSolidInfo, axisInfo, 17, colOverObjs)
                            GetAreaGraphyParam(colgeom, intersectFace, vertical, cacheBoardSolidInfo, diffBoardSolidInfo, axisInfo, 18, colOverObjs)

                            '计算上面所有的区域的面积
                            If Not (colOverObjs Is Nothing OrElse colOverObjs.Count = 0) Then
                                ' The face graphic itself goes in with priority 0, alongside the
                                ' overlap regions. GetModuleOverObj works out the covered pieces
                                ' from both.
                                Dim boardOver As New BasicOverObjClass1
                                boardOver.priority = 0
                                boardOver.obj = colgeom
                                Dim boardOverObjs As List(Of BasicOverObjClass) = Nothing
                                ' boardOverObjs holds BasicOverObjClass items, not
                                ' BasicOverObjClass1. Each returned piece carries a priority, an
                                ' element id and a graphic whose CalcArea is summed, so the totals
                                ' follow GetModuleOverObj's resolution rather than the raw region
                                ' areas.
                                GetModuleOverObj(boardOver, colOverObjs, boardOverObjs)
                                If Not (boardOverObjs Is Nothing OrElse boardOverObjs.Count = 0) Then
                                    For Each overObj In boardOverObjs
                                        ' The area is divided by 1,000,000, as for square
                                        ' millimetres to square metres: a piece with CalcArea
                                        ' 2,500,000 adds 2.5 to its category.
                                        Dim area = overObj.obj.CalcArea / 1000 / 1000
                                        ' Only priorities 1 to 18 are summed. A returned piece
                                        ' with priority 0 (the face itself) or any other value
                                        ' matches no Case and adds nothing, although its id is
                                        ' still recorded below.
                                        Select Case overObj.priority
                                            ' Each code maps back to the GetAreaGraphyParam call
                                            ' that produced it. For example, a piece returned with
                                            ' priority 5 came from the ZD lists and adds to
                                            ' interZDModule.
                                            Case 1 '洞口模数
                                                moduleInfo.interHoleModule += area
                                            ' The element is fetched from m_doc by overObj.id, so
                                            ' its class name, not the list the region came from,
                                            ' decides which total is increased. A name that
                                            ' matches none of the listed constants drops the area,
                                            ' although the id is still recorded.
                                            Case 2 '异形柱
                                                '需要判断这个异形柱的类型
                                                Dim colType = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, CnInHole)
                                                ' Both Cn14S112_1 and Cn14S112_2 feed the YZQ total.
                                                If colType = Cn14S109 Then
                                                    'YZZ
                                                    moduleInfo.interYZZModule += area
                                                ElseIf colType = Cn14S111 Then
                                                    'YZL
                                                    moduleInfo.interYZLModule += area
                                                ElseIf colType = Cn14S112_1 OrElse colType = Cn14S112_2 Then
                                                    'YZQ
                                                    moduleInfo.interYZQModule += area
                                                ElseIf colType = Cn14S113 Then
                                                    'YZB
                                                    moduleInfo.interYZBModule += area
                                                ElseIf colType = Cn14S115 Then
                                                    'YZYTB
                                                    moduleInfo.interYZYTBModule += area
                                                ElseIf colType = Cn14S116 Then
                                                    'YZKTB
                                                    moduleInfo.interYZKTBModule += area
                                                ElseIf colType = Cn15s108 Then
                                                    'YZLT
                                                    moduleInfo.interYZLTModule += area
                                                End If
                                            Case 3 'MTJ
                                                moduleInfo.interMTJModule += area
                                            Case 4 'DLJC
                                                moduleInfo.interDLJCModule += area
                                            Case 5 'ZD
                                                moduleInfo.interZDModule += area
                                            Case 6 'JCL
                                                moduleInfo.interJCLModule += area
                                            Case 7 'TXJC
                                                moduleInfo.interTXJCModule += area
                                            Case 8 'SBJC
                                                moduleInfo.interSBJCModule += area
                                            Case 9 'zm
                                                moduleInfo.interZMModule += area
                                            Case 10 'Pole
                                                moduleInfo.interPoleModule += area
                                            Case 11 'HJD
                                                moduleInfo.interHJDModule += area
                                            Case 12 'TWall
                                                moduleInfo.interTWallModule += area
                                            Case 13 'Girder
                                                moduleInfo.interGirderModule += area
                                            Case 14 'Jsj
                                                moduleInfo.interJSJModule += area
                                            Case 15 'DG
                                                moduleInfo.interDGModule += area
                                            Case 16 'LJY
                                                moduleInfo.interLJYModule += area
                                            Case 17 'SlabEdge
                                                moduleInfo.interSlabEdgeModule += area
                                            Case 18 'board
                                                moduleInfo.interBoardModule += area
                                        End Select
                                        ' Collection.Add throws when the key already exists, so
                                        ' the id string is checked first. Each element id is
                                        ' recorded once, however many faces or pieces it overlaps,
                                        ' and entries already in the caller's collection are kept.
                                        If Not col3DCheckId.Contains(overObj.id.ToString) Then
                                            ' The item stored is the id itself and the key is its
                                            ' string form, so the Contains check above, made with
                                            ' the same string, finds any id added earlier in this
                                            ' call or by the caller.
                                            col3DCheckId.Add(overObj.id, overObj.id.ToString)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                '获取相交的柱子实体与多面实体
                If bCalcOnce Then
                    ' The bCalcOnce flag means these lists are built only on the first non-planar
                    ' face, and later non-planar faces reuse them. The column groups again use
                    ' their own functions, as in their split step.
                    interYZZSolidInfo = GetInterSolidYZZ(boardInterElem.colInterYZZ, mSolid, col3DCache)
                    interYZLSolidInfo = GetInterSolidYZL(boardInterElem.colInterYZL, mSolid, col3DCache)
                    interYZQSolidInfo = GetInterSolidYZQ(boardInterElem.colInterYZQ, mSolid, col3DCache)
                    interYZBSolidInfo = GetInterSolidYZB(boardInterElem.colInterYZB, mSolid, col3DCache)
                    interYZYTBSolidInfo = GetInterSolidYZYTB(boardInterElem.colInterYZYTB, mSolid, col3DCache)
                    interYZKTBSolidInfo = GetInterSolidYZKTB(boardInterElem.colInterYZKTB, mSolid, col3DCache)
                    interYZLTSolidInfo = GetInterSolid(boardInterElem.colInterYZLT, mSolid, col3DCache)
                    interMTJSolidInfo = GetInterSolid(boardInterElem.colInterMTJ, mSolid, col3DCache)
                    interDLJCSolidInfo = GetInterSolid(boardInterElem.colInterDLJC, mSolid, col3DCache)
                    interZDSolidInfo = GetInterSolid(boardInterElem.colInterZD, mSolid, col3DCache)
                    interJCLSolidInfo = GetInterSolid(boardInterElem.colInterJCL, mSolid, col3DCache)
                    interTXJCSolidInfo = GetInterSolid(boardInterElem.colInterTXJC, mSolid, col3DCache)
                    interSBJCSolidInfo = GetInterSolid(boardInterElem.colInterSBJC, mSolid, col3DCache)
                    interZMSolidInfo = GetInterSolid(boardInterElem.colInterZM, mSolid, col3DCache)
                    interPoleSolidInfo = GetInterSolid(boardInterElem.colInterPole, mSolid, col3DCache)
                    interHJDSolidInfo = GetInterSolidHJD(boardInterElem.colInterHJD, mSolid, col3DCache)
                    interTWallSolidInfo = GetInterSolid(boardInterElem.colInterTWall, mSolid, col3DCache)
                    interGirderSolidInfo = GetInterSolid(boardInterElem.colInterGirder, mSolid, col3DCache)
                    interJsjSolidInfo = GetInterSolid(boardInterElem.colInterJsj, mSolid, col3DCache)
                    ' DG intersection solids come from the generic GetInterSolid, while its split
                    ' step above uses GetDGInterAndDiffSolid.
                    interDGSolidInfo = GetInterSolid(boardInterElem.colInterDG, mSolid, col3DCache)
                    interLJYSolidInfo = GetInterSolid(boardInterElem.colInterLJY, mSolid, col3DCache)
                    interSlabEdgeSolidInfo = GetInterSolid(boardInterElem.colInterSlabEdge, mSolid, col3DCache)
                    ' Cleared only after every inter list is assigned, so no later face in this
                    ' loop rebuilds them.
                    bCalcOnce = False
                End If
                ' Non-planar faces add only the component categories. Hole and board overlaps are
                ' summed on planar faces alone, and no element ids are recorded in this branch.
                moduleInfo.interYZZModule += GetNeedSubArea(intersectFace, interYZZSolidInfo, True)
                ' Each result is added as it is returned, without the division by 1,000,000
                ' applied to planar pieces, and True is passed as the third argument on every
                ' call.
                moduleInfo.interYZLModule += GetNeedSubArea(intersectFace, interYZLSolidInfo, True)
                moduleInfo.interYZQModule += GetNeedSubArea(intersectFace, interYZQSolidInfo, True)
                moduleInfo.interYZBModule += GetNeedSubArea(intersectFace, interYZBSolidInfo, True)
                moduleInfo.interYZYTBModule += GetNeedSubArea(intersectFace, interYZYTBSolidInfo, True)
                moduleInfo.interYZKTBModule += GetNeedSubArea(intersectFace, interYZKTBSolidInfo, True)
                moduleInfo.interYZLTModule += GetNeedSubArea(intersectFace, interYZLTSolidInfo, True)
                moduleInfo.interMTJModule += GetNeedSubArea(intersectFace, interMTJSolidInfo, True)
                moduleInfo.interDLJCModule += GetNeedSubArea(intersectFace, interDLJCSolidInfo, True)
                moduleInfo.interZDModule += GetNeedSubArea(intersectFace, interZDSolidInfo, True)
                moduleInfo.interJCLModule += GetNeedSubArea(intersectFace, interJCLSolidInfo, True)
                moduleInfo.interTXJCModule += GetNeedSubArea(intersectFace, interTXJCSolidInfo, True)
                moduleInfo.interSBJCModule += GetNeedSubArea(intersectFace, interSBJCSolidInfo, True)
                moduleInfo.interZMModule += GetNeedSubArea(intersectFace, interZMSolidInfo, True)
                moduleInfo.interPoleModule += GetNeedSubArea(intersectFace, interPoleSolidInfo, True)
                moduleInfo.interHJDModule += GetNeedSubArea(intersectFace, interHJDSolidInfo, True)
                moduleInfo.interTWallModule += GetNeedSubArea(intersectFace, interTWallSolidInfo, True)
                moduleInfo.interJSJModule += GetNeedSubArea(intersectFace, interJsjSolidInfo, True)
                moduleInfo.interGirderModule += GetNeedSubArea(intersectFace, interGirderSolidInfo, True)
                moduleInfo.interLJYModule += GetNeedSubArea(intersectFace, interLJYSolidInfo, True)
                moduleInfo.interSlabEdgeModule += GetNeedSubArea(intersectFace, interSlabEdgeSolidInfo, True)
                ' The order of these additions has no effect on the result, because each line adds
                ' to a different field of moduleInfo.
                moduleInfo.interDGModule += GetNeedSubArea(intersectFace, interDGSolidInfo, True)
            End If
        Next
        ' col3DCache has been filled by every solid call above, so it is passed to AddErrorInfo
        ' once, after the last face, together with CalcItem and curEle.
        AddErrorInfo(curEle, col3DCache, CalcItem)
        ' moduleInfo is returned even when every face was skipped or added nothing, so the caller
        ' always gets an object and never Nothing.
        Return moduleInfo
    End Function

End Class
