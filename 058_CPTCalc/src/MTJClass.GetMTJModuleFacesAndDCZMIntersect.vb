' Works out, for one element, which faces of its merged solid need formwork and how much of its
' volume and formwork area is taken up by the elements that cross it. GetMTJModuleFaces finds the
' formwork faces. It keeps vertical planar faces of the fine-detail union solid that share at
' least one edge with the element's first boundary edge loop, and it collects other non-downward
' planar faces into a ByRef array. GetHJDVolume and GetDCZMIntersectVolume intersect the solid
' with each crossing collection in turn. They store each volume scaled down by 10^9 and report
' failing elements through AddErrorInfo against curEle. GetDCZMIntersectModule splits each
' crossing collection into intersecting and difference solids once, then walks the formwork faces:
' planar faces are clipped by priority and other faces are handled with lazily built intersection
' solids. AddTwoAreaGraphys and GetModuleFace are small helpers for appending graphics arrays and
' merging face collections.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CadLib.CADEntity
Imports CptLib
Imports CadLib.CADCoreTech
Imports CadLib.ConvertHelper
Imports Autodesk.Revit.DB.Structure
Imports CadLib.CADOperation
Imports BaseControlLib.Const_Prompt
Imports Autodesk.Revit.DB.Mechanical
Imports CptCalcMthd.UIHandler
Imports System.Windows.Forms
Imports CompStructClass
Imports CadLib.FileHelper
Imports CadLib.DirectoryHelper
Imports SqlDB
Imports SqlDB.DBHelper

Partial Public Class MTJClass
    Inherits BasicClass
#Region "2023-7-13钢筋混凝土承台模块化"
    ''' <summary>
    ''' 获取模块的所有支模面
    ''' </summary>
    Private Function GetMTJModuleFaces(ByVal mtj As Element, ByRef bottomFace As FaceArray) As FaceArray
        '最后得到mtj图元的所有支模面
        Dim mtjModuleFaces As FaceArray = New FaceArray
        '最后得到mtj图元的所有底面部分
        bottomFace = New FaceArray
        '各突起要素所在面的数组需要从合并切集中获取，用所有边数组来区分 
        Dim allEdgesArray As CurveArrArray = BoardClass.GetBoardEdgeArray(PubModule.m_doc, PubModule.m_app, mtj)
        ' A missing or empty edge array from the first source falls back to the top-edge array, so
        ' at least one source can supply the edges used for matching.
        If allEdgesArray Is Nothing OrElse allEdgesArray.Size = 0 Then
            allEdgesArray = GetBoardTopEdgeArray(PubModule.m_doc, PubModule.m_app, mtj)
        End If
        ' Only the first edge loop (index 0) is compared against face edges, so faces touching
        ' only edges in later loops are never counted as formwork faces.
        Dim allEdges As CurveArray = Nothing
        If Not allEdgesArray Is Nothing AndAlso allEdgesArray.Size > 0 Then
            allEdges = allEdgesArray(0)
        End If

        ' bottomFace has already been reset to a new empty array, so both early returns below
        ' still give the caller a non-null, empty bottomFace along with an empty result.
        Dim union As Solid = Intersect.GetUnionSolid(GetSolids(mtj, False, ViewDetailLevel.Fine))
        If union Is Nothing Then
            Return mtjModuleFaces
        End If
        If allEdges Is Nothing OrElse allEdges.Size = 0 Then
            '没有边数组时直接返回
            Return mtjModuleFaces
        End If
        ' Each face of the union is classified by its normal. Vertical planar faces are candidates
        ' for formwork, and every other planar face goes to the bottom branch.
        For Each uniFace As Face In union.Faces
            If TypeOf uniFace Is PlanarFace Then
                '法向为水平方向的面才可能是支模面
                If Math.Abs(uniFace.ComputeNormal(New UV(0.5, 0.5)).Z) <= PRECISION Then
                    '需要获取支模面的边，如果边和所有边数组中的边相同，就是支模面
                    Dim faceCurveArr As CurveArray = GetFaceEdgesToCurveArray(uniFace)
                    If faceCurveArr Is Nothing OrElse faceCurveArr.Size = 0 Then
                        ' Faces whose edges cannot be read are skipped by jumping straight to the
                        ' loop's Next.
                        GoTo NextFace
                    End If
                    Dim isInterFace As Boolean = False
                    Dim edgeSPt As XYZ = Nothing
                    Dim edgeEPt As XYZ = Nothing
                    ' A face qualifies as soon as any one of its edges matches a boundary edge, so
                    ' the nested loops stop at the first hit.
                    For Each faceCurve As Curve In faceCurveArr
                        edgeSPt = faceCurve.GetEndPoint(0)
                        edgeEPt = faceCurve.GetEndPoint(1)
                        If edgeSPt Is Nothing OrElse edgeEPt Is Nothing Then
                            Continue For
                        End If
                        Dim edgeBSPt As XYZ = Nothing
                        Dim edgeBEPt As XYZ = Nothing
                        For Each allEdge As Curve In allEdges
                            edgeBSPt = allEdge.GetEndPoint(0)
                            edgeBEPt = allEdge.GetEndPoint(1)
                            ' Edges with a missing endpoint cannot be compared and are passed over
                            ' rather than ending the search.
                            If edgeBSPt Is Nothing OrElse edgeBEPt Is Nothing Then
                                Continue For
                            End If
                            ' Direction is ignored. A face edge running A to B matches a boundary
                            ' edge running B to A, because the second clause compares the
                            ' endpoints crosswise.
                            If (edgeSPt.IsAlmostEqualTo(edgeBSPt) AndAlso edgeEPt.IsAlmostEqualTo(edgeBEPt)) _
                                OrElse (edgeSPt.IsAlmostEqualTo(edgeBEPt) AndAlso edgeEPt.IsAlmostEqualTo(edgeBSPt)) Then
                                isInterFace = True
                                Exit For
                            End If
                        Next
                        ' The inner Exit For only leaves the boundary-edge loop. This check
                        ' carries the match out of the face-edge loop as well.
                        If isInterFace Then
                            Exit For
                        End If
                    Next
                    If isInterFace Then
                        mtjModuleFaces.Append(uniFace)
                    End If
                Else '记录底面,只记录不是水平面的底面
                    ' Only faces whose normal Z differs from -1 by more than PRECISION are kept. A
                    ' face pointing straight down (Z = -1) is dropped, while sloped faces and
                    ' upward faces (Z = 1) are appended.
                    If Math.Abs(uniFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) > PRECISION Then
                        bottomFace.Append(uniFace)
                    End If
                End If
            End If
NextFace:
        Next
        Return mtjModuleFaces
    End Function
    ''' <summary>
    ''' 获取合板的体积
    ''' </summary>
    Private Sub GetHJDVolume(ByVal mtjSolid As Solid, ByVal colCrossZj As Collection, ByVal colCrossMtj As Collection, ByVal colCrossHJD As Collection,
                            ByVal colCrossDG As Collection, ByVal colCrossKJZ As Collection, ByVal colCrossQZ As Collection,
                             ByVal colCrossGirder As Collection, ByVal colCrossLL As Collection, ByVal colCrossTQ As Collection, ByVal colCrossXJB As Collection,
                            ByRef SubZjVol As Double, ByRef SubMtjVol As Double, ByRef SubHJDVol As Double,
                            ByRef SubDGVol As Double, ByRef SubKJZVol As Double, ByRef SubQZVol As Double, ByRef SubGirderVol As Double,
                             ByRef SubLLVol As Double, ByRef SubTQVol As Double, ByRef SubXJBVol As Double, ByRef col3DCheckId As Collection, ByVal CalcItem As String)
        ' Elements whose intersection fails are collected here and reported once at the end
        ' through AddErrorInfo.
        Dim colError As New Collection
        If Not mtjSolid Is Nothing Then
            ' The volumes are computed only when at least one collection in this condition is
            ' non-empty. Otherwise the ByRef outputs keep whatever values the caller passed in.
            If (Not colCrossHJD Is Nothing AndAlso colCrossHJD.Count <> 0) OrElse (Not colMtj Is Nothing AndAlso colMtj.Count <> 0) _
                OrElse (Not colCrossZj Is Nothing AndAlso colCrossZj.Count <> 0) OrElse (Not colCrossKJZ Is Nothing AndAlso colCrossKJZ.Count <> 0) _
                OrElse (Not colCrossQZ Is Nothing AndAlso colCrossQZ.Count <> 0) OrElse (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) _
                OrElse (Not colCrossLL Is Nothing AndAlso colCrossLL.Count <> 0) OrElse (Not colCrossTQ Is Nothing AndAlso colCrossTQ.Count <> 0) _
                OrElse (Not colCrossXJB Is Nothing AndAlso colCrossXJB.Count <> 0) OrElse (Not colCrossDG Is Nothing AndAlso colCrossDG.Count <> 0) Then
                Dim mtjTotalSolid As Solid = mtjSolid
                ' Each result is divided by 1000 three times, i.e. by 10^9. For example, a raw
                ' intersection of 2.5e9 is stored as 2.5.
                SubZjVol = GetIntersectVolume(colCrossZj, mtjTotalSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
                SubMtjVol = GetIntersectVolume(colCrossMtj, mtjTotalSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
                SubHJDVol = GetIntersectVolume(colCrossHJD, mtjTotalSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
                ' The DG collection goes through its own intersection routine, which takes no
                ' trailing Boolean flag.
                SubDGVol = GetIntersectVolumeDG(colCrossDG, mtjTotalSolid, colError, col3DCheckId) / 1000 / 1000 / 1000
                SubKJZVol = GetIntersectVolume(colCrossKJZ, mtjTotalSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
                SubQZVol = GetIntersectVolume(colCrossQZ, mtjTotalSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
                SubGirderVol = GetIntersectVolume(colCrossGirder, mtjTotalSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
                SubLLVol = GetIntersectVolume(colCrossLL, mtjTotalSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
                SubTQVol = GetIntersectVolume(colCrossTQ, mtjTotalSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
                SubXJBVol = GetIntersectVolume(colCrossXJB, mtjTotalSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
                '获取出错的构件
                AddErrorInfo(curEle, colError, CalcItem)
            End If
        End If
    End Sub
    '获取混凝土模块内与各构件相交的体积
    Private Function GetDCZMIntersectVolume(ByVal mtjDcSolid As Solid, ByVal mtjDcModuleFaceArr As FaceArray, ByVal isCalcModule As Boolean,
                                                 ByVal mtjInterElem As MTJClass.MTJInterElem, ByRef col3DCheckId As Collection, ByVal calcItem As String) As VolumeModuleInfo
        Dim colError As New Collection
        Dim dcZmIntVolInfo As New VolumeModuleInfo
        ' Without a solid there is nothing to intersect, so a fresh VolumeModuleInfo is returned
        ' and no errors are reported.
        If mtjDcSolid Is Nothing Then
            Return dcZmIntVolInfo
        Else
            '隔离合板和合板坑-合板边，但是体积计算时，两个交集体积可以相加，因为一定不相交
            Dim colInterMtjThickSolid As Collection = Nothing
            ' Both source collections are merged into colInterMtjThickSolid, so their overlaps end
            ' up summed in the single interMtjVol figure.
            AddTwoCollection(mtjInterElem.ColInterMtj, mtjInterElem.ColInterSlabEdge, colInterMtjThickSolid)
            ' The HJD, JSJ and DG collections use dedicated intersection routines. All other
            ' collections share GetIntersectVolume with the flag set to False.
            dcZmIntVolInfo.interHJDVol = GetIntersectVolumeHJD(mtjInterElem.ColInterDBHJD, mtjDcSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
            dcZmIntVolInfo.interMtjVol = GetIntersectVolume(colInterMtjThickSolid, mtjDcSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
            dcZmIntVolInfo.interDlctVol = GetIntersectVolume(mtjInterElem.ColInterDLJC, mtjDcSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
            dcZmIntVolInfo.interZDVol = GetIntersectVolume(mtjInterElem.ColInterZD, mtjDcSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
            dcZmIntVolInfo.interJsjVol = GetIntersectVolumeJSJ(mtjInterElem.ColInterJSJ, mtjDcSolid, colError, col3DCheckId) / 1000 / 1000 / 1000
            dcZmIntVolInfo.interJCLVol = GetIntersectVolume(mtjInterElem.ColInterJCL, mtjDcSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
            dcZmIntVolInfo.interTXJCVol = GetIntersectVolume(mtjInterElem.ColInterTXJC, mtjDcSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
            dcZmIntVolInfo.interDGVol = GetIntersectVolumeDG(mtjInterElem.ColInterDG, mtjDcSolid, colError, col3DCheckId) / 1000 / 1000 / 1000
            dcZmIntVolInfo.interDcVol = GetIntersectVolume(mtjInterElem.ColInterDC, mtjDcSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
            dcZmIntVolInfo.interZMVol = GetIntersectVolume(mtjInterElem.ColInterZM, mtjDcSolid, colError, col3DCheckId, False) / 1000 / 1000 / 1000
            '获取出错的构件
            AddErrorInfo(curEle, colError, calcItem)
            Return dcZmIntVolInfo
        End If
    End Function

    '计算混凝土模块内与各相交构件重叠的模板面积
    Private Function GetDCZMIntersectModule(ByVal mtjDcSolid As Solid, ByVal mtjDcModuleFaceArr As FaceArray,
                                                 ByVal mtjInterElem As MTJClass.MTJInterElem, ByRef col3DCheckId As Collection, ByVal calcItem As String) As VolumeModuleInfo
        Dim dcZmIntVolInfo As VolumeModuleInfo = New VolumeModuleInfo

        ' A null solid yields an empty VolumeModuleInfo, with no error reporting and no change to
        ' col3DCheckId.
        If mtjDcSolid Is Nothing Then
            Return dcZmIntVolInfo
        Else
            '隔离合板和合板坑-合板边，但是体积计算时，两个交集体积可以相加，因为一定不相交
            Dim colInterMtjThickSolid As Collection = Nothing
            AddTwoCollection(mtjInterElem.ColInterMtj, mtjInterElem.ColInterSlabEdge, colInterMtjThickSolid)
            Dim errorValue As New Collection

            '组合面积图元时，先判断部分遮挡，然后才判断完全遮挡
            '所以要先判断侧面遮挡，再判断底面遮挡

            '将所有交集体积图元分为差集实体和交集实体
            Dim hjdInterSolidInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim hjdDiffSolidInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            ' Each crossing collection is split into solids inside and outside the formwork solid,
            ' and all failures accumulate in errorValue. These lists feed the planar-face clipping
            ' below.
            GetInterAndDiffSolidHJD(mtjDcSolid, mtjInterElem.ColInterDBHJD, hjdInterSolidInfo, hjdDiffSolidInfo, errorValue, False)

            Dim mtjInterFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim mtjDiffFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            GetInterAndDiffSolid(mtjDcSolid, colInterMtjThickSolid, mtjInterFaceInfo, mtjDiffFaceInfo, errorValue, False)

            Dim dlctInterFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim dlctDiffFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            GetInterAndDiffSolid(mtjDcSolid, mtjInterElem.ColInterDLJC, dlctInterFaceInfo, dlctDiffFaceInfo, errorValue, False)

            Dim zdInterFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim zdDiffFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            GetInterAndDiffSolid(mtjDcSolid, mtjInterElem.ColInterZD, zdInterFaceInfo, zdDiffFaceInfo, errorValue, False)

            Dim jsjInterFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim jsjDiffFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            GetInterAndDiffSolid(mtjDcSolid, mtjInterElem.ColInterJSJ, jsjInterFaceInfo, jsjDiffFaceInfo, errorValue, False)

            Dim jclInterFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim jclDiffFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            GetInterAndDiffSolid(mtjDcSolid, mtjInterElem.ColInterJCL, jclInterFaceInfo, jclDiffFaceInfo, errorValue, False)

            Dim txjcInterFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim txjcDiffFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            GetInterAndDiffSolid(mtjDcSolid, mtjInterElem.ColInterTXJC, txjcInterFaceInfo, txjcDiffFaceInfo, errorValue, False)

            Dim dgInterFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim dgDiffFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            ' DG elements use their own split routine, which takes no trailing flag.
            GetDGInterAndDiffSolid(mtjDcSolid, mtjInterElem.ColInterDG, dgInterFaceInfo, dgDiffFaceInfo, errorValue)

            Dim dcInterFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim dcDiffFaceInfo As List(Of SolidInfo) = New List(Of SolidInfo)
            GetInterAndDiffSolid(mtjDcSolid, mtjInterElem.ColInterDC, dcInterFaceInfo, dcDiffFaceInfo, errorValue, False)
            Dim zmInterFaceInfo As Collection = New Collection
            Dim interHJDSolid As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim interMTJSolid As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim interDLCTSolid As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim interZDSolid As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim interJSJSolid As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim interJCLSolid As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim interTXJCSolid As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim interDGSolid As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim interDCSolid As List(Of SolidInfo) = New List(Of SolidInfo)
            Dim interZMSolid As List(Of SolidInfo) = New List(Of SolidInfo)
            ' isFirst defers building the per-collection intersection solids until the first
            ' non-planar face appears. They are then built once and reused for every later
            ' non-planar face.
            Dim isFirst As Boolean = True
            Dim zmAxisX As Line = Nothing
            Dim zmAxisY As Line = Nothing
            Dim zmAxisOriginPt As XYZ = Nothing
            Dim zmVectorX As XYZ = Nothing
            Dim zmVectorY As XYZ = Nothing
            Dim zmYRef As Double = 0
            Dim zmXRef As Double = 0
            Dim zmXyzRef As String = "1"
            Dim zmAxisInfo As New AxisInformation

            '遍历支模面，开始计算面积
            If Not mtjDcModuleFaceArr Is Nothing AndAlso mtjDcModuleFaceArr.Size > 0 Then
                For Each dcModuleFace As Face In mtjDcModuleFaceArr
                    If TypeOf dcModuleFace Is PlanarFace Then
                        '判断是否为水平面
                        Dim unInterSubFlag As Boolean = False
                        ' A normal Z of +1 or -1 within PRECISION marks a horizontal face. Such
                        ' faces are converted without the face axis system, while all others use
                        ' zmAxisInfo.
                        If Math.Abs(dcModuleFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(dcModuleFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                            unInterSubFlag = True
                        End If
                        '模板坐标系必须进行精确计算，所以单独获取面的坐标系
                        Dim getAxis As Boolean = GetRelativeCoordinate(dcModuleFace, zmAxisX, zmAxisY, zmAxisOriginPt, zmVectorX, zmVectorY, zmXyzRef)
                        If getAxis Then
                            zmAxisInfo.axisX = zmAxisX
                            zmAxisInfo.axisY = zmAxisY
                            zmAxisInfo.originPt = zmAxisOriginPt
                            zmAxisInfo.vectorX = zmVectorX
                            zmAxisInfo.vectorY = zmVectorY
                            ' zmYRef and zmXRef are never reassigned in this method, so both are
                            ' always passed as 0.
                            zmAxisInfo.yRef = zmYRef
                            zmAxisInfo.xRef = zmXRef
                            zmAxisInfo.xyzRef = zmXyzRef
                            Dim zmFaceArrValue As GraphicsWithHole() = Nothing
                            If unInterSubFlag Then
                                'mtjHjdDcModuleFaceArr中为单独的面，用下面方法避免得到的中间面
                                TransformFaceToAreaGraphy(dcModuleFace, zmFaceArrValue)
                            Else
                                TransformFaceToAreaGraphy(dcModuleFace, zmAxisInfo, zmFaceArrValue)
                            End If
                            If Not zmFaceArrValue Is Nothing Then
                                For Each zmFaceValue As GraphicsWithHole In zmFaceArrValue
                                    '到此，获取了模块的面积组合图元，下面计算各自的模数和面积图元,必须按照传递的集合顺序获取图元组合
                                    Dim overObjGra1 As List(Of BasicOverObjClass1) = Nothing
                                    ' The numbers 1 to 9 passed here are the priorities that the
                                    ' Select Case below uses to route each clipped area to its
                                    ' total. For example, an overlap tagged 3 is added to
                                    ' interDlctModule.
                                    GetAreaGraphyParam(zmFaceValue, dcModuleFace, unInterSubFlag, hjdDiffSolidInfo, hjdInterSolidInfo, zmAxisInfo, 1, overObjGra1)
                                    GetAreaGraphyParam(zmFaceValue, dcModuleFace, unInterSubFlag, mtjDiffFaceInfo, mtjInterFaceInfo, zmAxisInfo, 2, overObjGra1)
                                    GetAreaGraphyParam(zmFaceValue, dcModuleFace, unInterSubFlag, dlctDiffFaceInfo, dlctInterFaceInfo, zmAxisInfo, 3, overObjGra1)
                                    GetAreaGraphyParam(zmFaceValue, dcModuleFace, unInterSubFlag, zdDiffFaceInfo, zdInterFaceInfo, zmAxisInfo, 4, overObjGra1)
                                    '集水井检测
                                    GetAreaGraphyParam(zmFaceValue, dcModuleFace, unInterSubFlag, jsjDiffFaceInfo, jsjInterFaceInfo, zmAxisInfo, 5, overObjGra1)
                                    GetAreaGraphyParam(zmFaceValue, dcModuleFace, unInterSubFlag, jclDiffFaceInfo, jclInterFaceInfo, zmAxisInfo, 6, overObjGra1)
                                    GetAreaGraphyParam(zmFaceValue, dcModuleFace, unInterSubFlag, txjcDiffFaceInfo, txjcInterFaceInfo, zmAxisInfo, 7, overObjGra1)
                                    GetAreaGraphyParam(zmFaceValue, dcModuleFace, unInterSubFlag, dgDiffFaceInfo, dgInterFaceInfo, zmAxisInfo, 8, overObjGra1)
                                    GetAreaGraphyParam(zmFaceValue, dcModuleFace, unInterSubFlag, dcDiffFaceInfo, dcInterFaceInfo, zmAxisInfo, 9, overObjGra1)
                                    ' Clipping is attempted only when at least one crossing
                                    ' element produced an overlap graphic on this face piece.
                                    If Not overObjGra1 Is Nothing AndAlso overObjGra1.Count <> 0 Then
                                        '需要裁剪
                                        Dim overObjParam As New BasicOverObjClass1
                                        ' The face piece itself gets priority 0, which matches no
                                        ' Case below, so it never adds to any crossing total.
                                        overObjParam.priority = 0
                                        overObjParam.obj = zmFaceValue
                                        Dim overObjectInfo As List(Of BasicOverObjClass) = Nothing
                                        '获取重叠部分保存至集合
                                        GetModuleOverObj(overObjParam, overObjGra1, overObjectInfo)
                                        If Not overObjectInfo Is Nothing AndAlso overObjectInfo.Count <> 0 Then
                                            For Each overObjValue As BasicOverObjClass In overObjectInfo
                                                '计算修剪部分面积
                                                Dim overObjArea As Double = overObjValue.obj.CalcArea / 1000 / 1000
                                                '获取当前的优先级
                                                Select Case overObjValue.priority
                                                    Case 1
                                                        dcZmIntVolInfo.interHJDModule += overObjArea
                                                    Case 2
                                                        dcZmIntVolInfo.interMtjModule += overObjArea
                                                    Case 3
                                                        dcZmIntVolInfo.interDlctModule += overObjArea
                                                    Case 4
                                                        dcZmIntVolInfo.interZDModule += overObjArea
                                                    Case 5 '集水坑
                                                        dcZmIntVolInfo.interJsjModule += overObjArea
                                                    Case 6
                                                        dcZmIntVolInfo.interJCLModule += overObjArea
                                                    Case 7
                                                        dcZmIntVolInfo.interTXJCModule += overObjArea
                                                    Case 8
                                                        dcZmIntVolInfo.interDGModule += overObjArea
                                                    Case 9
                                                        dcZmIntVolInfo.interDcModule += overObjArea
                                                End Select
                                                ' The Collection is keyed by the id string. Checking
                                                ' the key first avoids the error that adding a
                                                ' duplicate key would raise, so each element id is
                                                ' recorded once.
                                                If Not col3DCheckId.Contains(overObjValue.id.ToString) Then
                                                    col3DCheckId.Add(overObjValue.id, overObjValue.id.ToString)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Else
                        ' Non-planar faces cannot be flattened into area graphics, so their
                        ' overlap comes from GetNeedSubArea against the actual intersection
                        ' solids.
                        If isFirst Then
                            interHJDSolid = GetInterSolidHJD(mtjInterElem.ColInterDBHJD, mtjDcSolid, errorValue, False)
                            interMTJSolid = GetInterSolid(colInterMtjThickSolid, mtjDcSolid, errorValue, False)
                            interDLCTSolid = GetInterSolid(mtjInterElem.ColInterDLJC, mtjDcSolid, errorValue, False)
                            interZDSolid = GetInterSolid(mtjInterElem.ColInterZD, mtjDcSolid, errorValue, False)
                            interJSJSolid = GetInterSolid(mtjInterElem.ColInterJSJ, mtjDcSolid, errorValue, False)
                            interJCLSolid = GetInterSolid(mtjInterElem.ColInterJCL, mtjDcSolid, errorValue, False)
                            interTXJCSolid = GetInterSolid(mtjInterElem.ColInterTXJC, mtjDcSolid, errorValue, False)
                            interDGSolid = GetInterSolid(mtjInterElem.ColInterDG, mtjDcSolid, errorValue, False)
                            interDCSolid = GetInterSolid(mtjInterElem.ColInterDC, mtjDcSolid, errorValue, False)
                            isFirst = False
                        End If
                        ' The GetNeedSubArea result is added as returned, without the 10^6
                        ' division used for planar faces.
                        dcZmIntVolInfo.interHJDModule += GetNeedSubArea(dcModuleFace, interHJDSolid, True)
                        dcZmIntVolInfo.interMtjModule += GetNeedSubArea(dcModuleFace, interMTJSolid, True)
                        dcZmIntVolInfo.interDlctModule += GetNeedSubArea(dcModuleFace, interDLCTSolid, True)
                        dcZmIntVolInfo.interZDModule += GetNeedSubArea(dcModuleFace, interZDSolid, True)
                        dcZmIntVolInfo.interJsjModule += GetNeedSubArea(dcModuleFace, interJSJSolid, True)
                        dcZmIntVolInfo.interJCLModule += GetNeedSubArea(dcModuleFace, interJCLSolid, True)
                        dcZmIntVolInfo.interTXJCModule += GetNeedSubArea(dcModuleFace, interTXJCSolid, True)
                        dcZmIntVolInfo.interDGModule += GetNeedSubArea(dcModuleFace, interDGSolid, True)
                        dcZmIntVolInfo.interDcModule += GetNeedSubArea(dcModuleFace, interDCSolid, True)
                        dcZmIntVolInfo.interZMModule += GetNeedSubArea(dcModuleFace, interZMSolid, True)
                    End If
                Next
            End If

            '获取出错的构件
            AddErrorInfo(curEle, errorValue, calcItem)
            '返回值
            Return dcZmIntVolInfo
        End If
    End Function

    ''' <summary>
    ''' Appends every graphic from overOtherGraphys to the end of areaGraphys, one slot at a time.
    ''' Passing Nothing for overOtherGraphys leaves areaGraphys unchanged.
    ''' </summary>
    Public Sub AddTwoAreaGraphys(ByRef areaGraphys As GraphicsBlock(), ByVal overOtherGraphys As GraphicsBlock())
        If overOtherGraphys Is Nothing Then
            Exit Sub
        End If
        For Each overOtherGraphy As GraphicsBlock In overOtherGraphys
            ' When areaGraphys is Nothing, a one-slot array is created. Otherwise ReDim Preserve
            ' grows it by one slot while keeping the existing items, so lengths 2 and 3 give a
            ' final length of 5.
            If areaGraphys Is Nothing Then
                ReDim areaGraphys(0)
            Else
                ReDim Preserve areaGraphys(areaGraphys.Length)
            End If
            ' The new item always goes into the last slot, which was just added.
            areaGraphys(areaGraphys.Length - 1) = overOtherGraphy
        Next
    End Sub
    ''' <summary>
    ''' 获取模板面内的求相交的模块
    ''' </summary>
    Public Function GetModuleFace(ByVal unionSolid As Solid, ByVal interSolid As Solid, ByVal mf As Face) As Collection
        Dim faceModuleInfo As New Collection
        Dim unionFaceInfo As Collection = Nothing
        Dim interFaceInfo As Collection = Nothing
        ' Each solid is optional. Only a non-null solid contributes its deduction faces on mf, and
        ' both results are merged into faceModuleInfo.
        If unionSolid Is Nothing = False Then
            unionFaceInfo = GetNeedDedctionFace(mf, unionSolid)
        End If
        If interSolid Is Nothing = False Then
            interFaceInfo = GetNeedDedctionFace(mf, interSolid)
        End If
        AddTwoCollection(unionFaceInfo, interFaceInfo, faceModuleInfo)
        Return faceModuleInfo
    End Function
#End Region

End Class
