' Measures how a JCL element overlaps other model elements for quantity calculation.
' GetAllJCLInterElems scans the elements whose boxes meet the JCL and sorts them into class-level
' collections by component class. The per-category collections of a JCLInterElem are then read by
' three routines. GetInterLen and GetFsInterLen walk the JCL's location curve or a set of curves
' and total the overlapped length per category, in metres, into a JCLLenInfo.
' GetJCLZMIntersectVolume totals solid intersection volumes into a VolumeModuleInfo. The length
' routines record the ids of the elements they hit in the caller's col3DCheckId, and the volume
' routine passes that same collection on to GetIntersectVolume.
Imports Autodesk.Revit.DB
Imports BaseGraphy
Imports BaseGraphy.BaseGraph
Imports CommonLib.ComFunction
Imports CommonLib.ComFunction.DrawLineFunction
Imports CommonLib.ComFunction.DrawShapeFunction
Imports CommonLib.ComFunction.DrawTextFunction
Imports CommonLib.HistorySectionInfo
Imports CommonLib.SectionDraw
Imports CommonLib.SectionRebar
Imports CalculationLib.Calculation
Imports CalculationLib.Calculation.JCL
Imports CptLib.ComFunction
Imports CptLib.ComFunction.GetComponent
Imports CptLib.RevitElemGraph.GraphFunction
Imports ElevationLib.BaseFunction
Imports ElevationLib.ComFunction
Imports ElevationLib.ComFunction.EleAnalysisFunction
Imports ElevationLib.ComFunction.GetElevation
Imports ElevationLib.ComFunction.ops
Imports RevitLib.RevitParamMemClass
Imports System.Runtime.InteropServices
Imports LockClass.Config
Imports Autodesk.Revit.UI
Imports ComponentProper
Imports CommonLib.Geometry
Imports LockClass.ComFunction.DBFunction
Imports RevitLib

Partial Public Class JCLClass
    Inherits BasicClass

    ''' <summary>
    ''' Groups the elements found overlapping one JCL by category, one Collection each, so that each
    ''' category can be totalled separately. The routines read different subsets: the collections
    ''' marked for the cost module are read only by GetFsInterLen, and colInterSlabEdge only by the
    ''' volume routine.
    ''' </summary>
    Private Class JCLInterElem
        '开槽
        Public colInterDBHJD As Collection
        '脉冲槽
        Public colInterMtj As Collection
        '楼板洞口
        Public colInterSlabEdge As Collection
        '电缆管沟
        Public colInterDLJC As Collection
        '支墩
        Public colInterZD As Collection
        '接水井
        Public colInterJSJ As Collection
        '电线杆
        Public colInterPole As Collection
        '夹层梁
        Public colInterJCL As Collection
        Public colInterJCL1 As Collection
        Public colInterJCL2 As Collection
        Public colBottomCrossJcl As Collection
        '通道井
        Public colInterTXJC As Collection
        '地沟
        Public colInterDC As Collection
        '坐凳
        Public colInterZM As Collection
        '电杆
        Public colInterDG As Collection
        '造价模块只需要计算的
        '构造柱
        Public colInterZJ As Collection
        '框架柱
        Public colInterKJZ As Collection
        Public colInterQZ As Collection
        '梁
        Public colInterGirder As Collection
        Public colInterLL As Collection
        '天券
        Public colInterTQ As Collection
        '悬挑板
        Public colInterXJB As Collection

    End Class
    ''' <summary>
    ''' Per-category overlap lengths in metres, each a running total that GetInterLen and
    ''' GetFsInterLen add to; fields for categories a routine does not scan stay 0.
    ''' </summary>
    Private Class JCLLenInfo
        Public interDBHJDLen As Double

        Public interMtjLen As Double
        Public interDLJCLen As Double

        Public interZDLen As Double
        '接水井
        Public interJSJLen As Double
        '电线杆
        Public interPoleLen As Double
        '夹层梁
        Public interJCLLen As Double
        '通道井
        Public interTXJCLen As Double

        Public interZjLen As Double

        Public interKJZLen As Double
        Public interQZLen As Double
        Public interGirderLen As Double
        Public interLLLen As Double
        Public interTQLen As Double
        Public interXJBLen As Double
    End Class
    ''' <summary>
    ''' Totals the volume shared between the ZM solid and each overlapping category, with one
    ''' GetIntersectVolume call per category, and returns the results in a VolumeModuleInfo; errors
    ''' from all ten calls go into one shared collection.
    ''' </summary>
    Private Function GetJCLZMIntersectVolume(zmSolid As Solid, jclInterElem As JCLInterElem, zmPly As Double, ByRef col3DCheckId As Collection,
                                             CalcItem As String) As VolumeModuleInfo
        Dim rslt As New VolumeModuleInfo
        ' A zero zmPly or a missing solid returns a result with default fields, without any
        ' intersection work or error reporting.
        If zmPly = 0 Then Return rslt
        If zmSolid Is Nothing Then Return rslt
        Dim colIntersectAllJCL As Collection = Nothing
        ' colInterMtj and colInterSlabEdge are merged into one collection, so both count toward
        ' the single interMtjVol field.
        AddTwoCollection(jclInterElem.colInterMtj, jclInterElem.colInterSlabEdge, colIntersectAllJCL)
        Dim tmpZmSolid As Solid = zmSolid
        Dim colErrInfo As New Collection
        ' Each raw volume is divided by 1000 three times (10^9), so a raw 2.5e9 becomes 2.5.
        rslt.interMtjVol = GetIntersectVolume(colIntersectAllJCL, tmpZmSolid, colErrInfo, col3DCheckId, False) / 1000 / 1000 / 1000
        rslt.interZJVol = GetIntersectVolume(jclInterElem.colInterZJ, tmpZmSolid, colErrInfo, col3DCheckId, False) / 1000 / 1000 / 1000
        rslt.interDlctVol = GetIntersectVolume(jclInterElem.colInterDLJC, tmpZmSolid, colErrInfo, col3DCheckId, False) / 1000 / 1000 / 1000
        rslt.interZDVol = GetIntersectVolume(jclInterElem.colInterZD, tmpZmSolid, colErrInfo, col3DCheckId, False) / 1000 / 1000 / 1000
        rslt.interJsjVol = GetIntersectVolume(jclInterElem.colInterJSJ, tmpZmSolid, colErrInfo, col3DCheckId, False) / 1000 / 1000 / 1000
        rslt.interPoleVol = GetIntersectVolume(jclInterElem.colInterPole, tmpZmSolid, colErrInfo, col3DCheckId, False) / 1000 / 1000 / 1000
        rslt.interJCLVol = GetIntersectVolume(jclInterElem.colInterJCL, tmpZmSolid, colErrInfo, col3DCheckId, False) / 1000 / 1000 / 1000
        rslt.interTXJCVol = GetIntersectVolume(jclInterElem.colInterTXJC, tmpZmSolid, colErrInfo, col3DCheckId, False) / 1000 / 1000 / 1000
        rslt.interDcVol = GetIntersectVolume(jclInterElem.colInterDC, tmpZmSolid, colErrInfo, col3DCheckId, False) / 1000 / 1000 / 1000
        rslt.interZMVol = GetIntersectVolume(jclInterElem.colInterZM, tmpZmSolid, colErrInfo, col3DCheckId, False) / 1000 / 1000 / 1000
        ' Errors gathered from every category are attached to curEle under CalcItem in a single
        ' step after all the calls.
        AddErrorInfo(curEle, colErrInfo, CalcItem)

        Return rslt
    End Function
    ''' <summary>
    ''' Cuts diffOtherSolid with the union of the crossing elements and returns the planar faces of
    ''' the cut that point downward. Nothing means an input, the union or the cut was missing; an
    ''' empty array means the cut had no such faces.
    ''' </summary>
    Private Function GetJCLFSDownExtendFaceArr(diffOtherSolid As Solid, colCrossDBFS As Collection) As FaceArray
        If diffOtherSolid Is Nothing OrElse colCrossDBFS Is Nothing OrElse colCrossDBFS.Count = 0 Then Return Nothing
        ' The first crossing element is passed as the reference element for the union; VB
        ' Collections are 1-based.
        Dim unionSolid = GetUnionSolid(CType(colCrossDBFS(1), Element), colCrossDBFS)
        If unionSolid Is Nothing Then Return Nothing
        Dim cutDBFSSolid As Solid = GetIntersectSolid(diffOtherSolid, unionSolid)
        If cutDBFSSolid Is Nothing Then Return Nothing
        Dim rslt As New FaceArray
        For Each objFace As Face In cutDBFSSolid.Faces
            If TypeOf objFace Is PlanarFace Then
                ' A planar face has one normal, so sampling it at UV(0.5, 0.5) is enough. A Z
                ' below -0.1 keeps faces whose normal lies within about 84 degrees of straight
                ' down, such as a horizontal bottom face (Z = -1), and rejects vertical and upward
                ' faces.
                If objFace.ComputeNormal(New UV(0.5, 0.5)).Z < -0.1 Then rslt.Append(objFace)
            End If
        Next
        Return rslt
    End Function
    ''' <summary>
    ''' Returns the first planar face of the type's solid whose normal is +X or -X within PRECISION.
    ''' It returns Nothing if the element is not a FamilyInstance, its type yields no solid faces,
    ''' or no face matches.
    ''' </summary>
    Private Function GetFamilySymoblSideFace(doc As Document, jcl As Element) As Face
        If Not TypeOf jcl Is FamilyInstance Then Return Nothing
        ' Geometry is taken from the element's type via GetTypeId rather than from the placed
        ' instance, at Fine detail, with all solids unioned into one.
        Dim fsJCLSolid = GetUnionSolid(GetSolids(doc.GetElement(jcl.GetTypeId), False, Autodesk.Revit.DB.ViewDetailLevel.Fine))
        If fsJCLSolid Is Nothing OrElse fsJCLSolid.Faces.Size = 0 Then Return Nothing
        For Each jclFace As Autodesk.Revit.DB.Face In fsJCLSolid.Faces
            If TypeOf jclFace Is PlanarFace Then
                ' Only the X component is compared, so normals such as (1, 0, 0) and (-1, 0, 0)
                ' match. Faces are scanned in the solid's own order, and the first match wins.
                If Math.Abs(jclFace.ComputeNormal(New UV(0.5, 0.5)).X - 1) < PRECISION OrElse
                        Math.Abs(jclFace.ComputeNormal(New UV(0.5, 0.5)).X + 1) < PRECISION Then
                    Return jclFace
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Walks the element's location curve and totals, per category, the length of the curve covered
    ''' by overlapping elements, in metres, recording each hit element's id in col3DCheckId.
    ''' </summary>
    Private Function GetInterLen(elem As Element, jclInterElem As JCLInterElem, ByRef col3DCheckId As Collection) As JCLLenInfo
        Dim rslt As New JCLLenInfo
        ' An element without a LocationCurve gets an all-zero result.
        If elem.Location Is Nothing OrElse Not TypeOf elem.Location Is LocationCurve Then Return rslt
        Dim crossLine As Curve = CType(elem.Location, LocationCurve).Curve
        Dim allInterObjInfoList As New List(Of LineOverLineInfo3D)
        ' Each call tags its findings with a code from 1 to 9 naming the category, and the Select
        ' Case below maps the same code back to a field, so the two lists must stay in step. Codes
        ' 2 and 6 use dedicated helpers for their categories.
        GetLineParam(crossLine, 1, jclInterElem.colInterZJ, allInterObjInfoList)
        GetLineParamHJD(crossLine, 2, jclInterElem.colInterDBHJD, allInterObjInfoList)
        GetLineParam(crossLine, 3, jclInterElem.colInterMtj, allInterObjInfoList)
        GetLineParam(crossLine, 4, jclInterElem.colInterDLJC, allInterObjInfoList)
        GetLineParam(crossLine, 5, jclInterElem.colInterZD, allInterObjInfoList)
        GetLineParamJSJ(crossLine, 6, jclInterElem.colInterJSJ, allInterObjInfoList)
        GetLineParam(crossLine, 7, jclInterElem.colInterPole, allInterObjInfoList)
        GetLineParam(crossLine, 8, jclInterElem.colInterJCL, allInterObjInfoList)
        GetLineParam(crossLine, 9, jclInterElem.colInterTXJC, allInterObjInfoList)
        Dim OrderAllInterObjInfo As List(Of LineOverLineInfo3D) = Nothing
        ' The collected pieces are passed through GetOrderObjParamWithoutRepeat, and only its
        ' output is summed; if it yields no pieces, the zero result is returned.
        GetOrderObjParamWithoutRepeat(crossLine, allInterObjInfoList, OrderAllInterObjInfo)
        If OrderAllInterObjInfo Is Nothing OrElse OrderAllInterObjInfo.Count <= 0 Then Return rslt
        For Each tmpinter In OrderAllInterObjInfo
            Select Case tmpinter.priority
                Case 1
                    ' Revit lengths are in feet; multiplying by 0.3048 gives metres, so a 2.5 ft
                    ' piece adds 0.762.
                    rslt.interZjLen += tmpinter.curve.Length * 0.3048
                Case 2
                    rslt.interDBHJDLen += tmpinter.curve.Length * 0.3048
                Case 3
                    rslt.interMtjLen += tmpinter.curve.Length * 0.3048
                Case 4
                    rslt.interDLJCLen += tmpinter.curve.Length * 0.3048
                Case 5
                    rslt.interZDLen += tmpinter.curve.Length * 0.3048
                Case 6
                    rslt.interJSJLen += tmpinter.curve.Length * 0.3048
                Case 7
                    rslt.interPoleLen += tmpinter.curve.Length * 0.3048
                Case 8
                    rslt.interJCLLen += tmpinter.curve.Length * 0.3048
                Case 9
                    rslt.interTXJCLen += tmpinter.curve.Length * 0.3048
            End Select
            ' col3DCheckId must already exist and is keyed by the id's string. The Contains check
            ' avoids a duplicate-key error when one element yields several pieces or is met again
            ' in a later call.
            If Not col3DCheckId.Contains(tmpinter.elem.Id.IntegerValue.ToString) Then
                col3DCheckId.Add(tmpinter.elem.Id.IntegerValue, tmpinter.elem.Id.IntegerValue.ToString)
            End If
        Next
        Return rslt
    End Function
    ''' <summary>
    ''' Does the same summation as GetInterLen, but over every curve of curveArr, each handled on
    ''' its own with a fresh list. It also reads six more categories (codes 10 to 15) from the
    ''' collections marked for the cost module, and totals from all curves add into one result.
    ''' </summary>
    Private Function GetFsInterLen(elem As Element, curveArr As CurveArray, jclInterElem As JCLInterElem, ByRef col3DcheckId As Collection) As JCLLenInfo
        Dim rslt As New JCLLenInfo
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Return rslt
        For Each tmpLine As Curve In curveArr
            Dim allInterObjInfoList As New List(Of LineOverLineInfo3D)
            GetLineParam(tmpLine, 1, jclInterElem.colInterZJ, allInterObjInfoList)
            GetLineParamHJD(tmpLine, 2, jclInterElem.colInterDBHJD, allInterObjInfoList)
            GetLineParam(tmpLine, 3, jclInterElem.colInterMtj, allInterObjInfoList)
            GetLineParam(tmpLine, 4, jclInterElem.colInterDLJC, allInterObjInfoList)
            GetLineParam(tmpLine, 5, jclInterElem.colInterZD, allInterObjInfoList)
            GetLineParamJSJ(tmpLine, 6, jclInterElem.colInterJSJ, allInterObjInfoList)
            GetLineParam(tmpLine, 7, jclInterElem.colInterPole, allInterObjInfoList)
            GetLineParam(tmpLine, 8, jclInterElem.colInterJCL, allInterObjInfoList)
            GetLineParam(tmpLine, 9, jclInterElem.colInterTXJC, allInterObjInfoList)
            '造价模块只需要计算的
            GetLineParam(tmpLine, 10, jclInterElem.colInterKJZ, allInterObjInfoList)
            GetLineParam(tmpLine, 11, jclInterElem.colInterQZ, allInterObjInfoList)
            GetLineParam(tmpLine, 12, jclInterElem.colInterGirder, allInterObjInfoList)
            GetLineParam(tmpLine, 13, jclInterElem.colInterLL, allInterObjInfoList)
            GetLineParam(tmpLine, 14, jclInterElem.colInterTQ, allInterObjInfoList)
            GetLineParam(tmpLine, 15, jclInterElem.colInterXJB, allInterObjInfoList)
            Dim OrderAllInterObjInfo As List(Of LineOverLineInfo3D) = Nothing
            GetOrderObjParamWithoutRepeat(tmpLine, allInterObjInfoList, OrderAllInterObjInfo)
            ' A curve with no overlap pieces is skipped, and the remaining curves are still
            ' processed.
            If OrderAllInterObjInfo Is Nothing OrElse OrderAllInterObjInfo.Count <= 0 Then Continue For
            For Each tmpinter In OrderAllInterObjInfo
                Select Case tmpinter.priority
                    Case 1
                        rslt.interZjLen += tmpinter.curve.Length * 0.3048
                    Case 2
                        rslt.interDBHJDLen += tmpinter.curve.Length * 0.3048
                    Case 3
                        rslt.interMtjLen += tmpinter.curve.Length * 0.3048
                    Case 4
                        rslt.interDLJCLen += tmpinter.curve.Length * 0.3048
                    Case 5
                        rslt.interZDLen += tmpinter.curve.Length * 0.3048
                    Case 6
                        rslt.interJSJLen += tmpinter.curve.Length * 0.3048
                    Case 7
                        rslt.interPoleLen += tmpinter.curve.Length * 0.3048
                    Case 8
                        rslt.interJCLLen += tmpinter.curve.Length * 0.3048
                    Case 9
                        rslt.interTXJCLen += tmpinter.curve.Length * 0.3048
                        '造价模块只需要计算的
                    Case 10
                        ' Codes 10 to 15 fill fields that GetInterLen always leaves at 0.
                        rslt.interKJZLen += tmpinter.curve.Length * 0.3048
                    Case 11
                        rslt.interQZLen += tmpinter.curve.Length * 0.3048
                    Case 12
                        rslt.interGirderLen += tmpinter.curve.Length * 0.3048
                    Case 13
                        rslt.interLLLen += tmpinter.curve.Length * 0.3048
                    Case 14
                        rslt.interTQLen += tmpinter.curve.Length * 0.3048
                    Case 15
                        rslt.interXJBLen += tmpinter.curve.Length * 0.3048
                End Select
                If Not col3DcheckId.Contains(tmpinter.elem.Id.IntegerValue.ToString) Then col3DcheckId.Add(tmpinter.elem.Id.IntegerValue, tmpinter.elem.Id.IntegerValue.ToString)
            Next
        Next
        Return rslt
    End Function
    ''' <summary>
    ''' Scans the elements found in the JCL's box and appends them to this class's shared
    ''' collections by component class. Items are added without keys, so running it twice for the
    ''' same JCL adds each element again.
    ''' </summary>
    Private Sub GetAllJCLInterElems(doc As Document, Jcl As Element)
        Dim allElems = GetAllIntersectElemInBox(doc, Jcl, False, False, False)
        If allElems Is Nothing Then Return
        For Each elem In allElems
            ' The JCL lies inside its own box, so it is skipped by id.
            If elem.Id.IntegerValue = Jcl.Id.IntegerValue Then Continue For
            ' A SlabEdge is kept only if its PARAM_AST4326 value is one of the two opening texts.
            ' Any other SlabEdge, or one with no value, is dropped before classification, while a
            ' kept one still goes through the Select Case below.
            If TypeOf elem Is SlabEdge Then
                Dim symbTextValue As String = RevitLib.RevitDBOClass.GetProperValue(elem, doc, PARAM_AST4326)
                If symbTextValue Is Nothing OrElse (symbTextValue <> "洞口(方)" AndAlso symbTextValue <> "洞口(圆)") Then Continue For
                colSlabEdge.Add(elem)
            End If
            ' Classification uses the component class name read through the element's own
            ' document; a name not listed leaves the element in no collection.
            Dim eleFullType As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, PARAM_AST4326)
            Select Case eleFullType
                Case MODEL_FAMILY_KZWT
                    colXJB.Add(elem)
                Case MODEL_FAMILY_PPOLE
                    colPole.Add(elem)
                Case MODEL_FAMILY_KZCG
                    ' Some classes feed two collections: MODEL_FAMILY_KZCG and MODEL_FAMILY_KZZJ
                    ' elements are also added to colPole, so they count in both.
                    colKJZ.Add(elem)
                    colPole.Add(elem)
                Case MODEL_FAMILY_KZZJ
                    colQZ.Add(elem)
                    colPole.Add(elem)
                Case MODEL_FAMILY_KGIRDER, MODEL_FAMILY_BMBOX
                    colTQ.Add(elem)
                Case MODEL_FAMILY_WALL, MODEL_FAMILY_KXWALL, MODEL_FAMILY_KDMW
                    colGirder.Add(elem)
                Case MODEL_FAMILY_DTFXB
                    colLL.Add(elem)
            End Select
        Next
    End Sub
End Class
