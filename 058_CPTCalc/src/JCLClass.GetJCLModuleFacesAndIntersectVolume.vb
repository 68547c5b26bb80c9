' Works out, for the current JCL element, which neighbouring elements overlap it and how they
' change its faces and volumes. Overlap is tested in two stages: IsCross compares top and bottom
' heights and gives the overlapping depth, then a plan-outline test decides whether the footprints
' meet. Face sorting, subtraction of solids under colMtj members, and per-category intersection
' volumes build on one another. The methods read class state such as colMtj, colDBFS, UpHeight,
' DownHeight, height, CurGraphy and curEle, which must be set before they run.
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib
Imports GraphicsMathLib
Imports Graphy2DLib
Imports ElevationLib
Imports RevitGeometryLib

Partial Public Class JCLClass
    Inherits BasicClass

    ''' <summary>
    ''' Returns True on the first colDBFS member, in collection order, that both overlaps the JCL
    ''' element's height range and has a bottom outline meeting the JCL plan outline.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function IsCalcFsItem(ByVal jclElem As Element) As Boolean
        If colDBFS Is Nothing OrElse colDBFS.Count = 0 Then
            Return False
        End If

        Dim jclTop = 0
        Dim jclBottom = 0
        MemoryProperDataClass.GetJCLUDHeight(m_doc, m_app, jclElem, jclTop, jclBottom)
        Dim jclAreaObj = ConstructGirderAreaObj(jclElem)
        For Each dbfsElem As Element In colDBFS
            Dim jclDbfsTop = 0
            Dim jclDbfsBottom = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, dbfsElem, jclDbfsTop, jclDbfsBottom)
            Dim crossDown = 0
            ' Only the Boolean is used here; the overlap depth written to crossDown is discarded.
            Dim result = IsCross(jclTop, jclBottom, jclDbfsTop, jclDbfsBottom, crossDown)
            If result Then
                Dim jclDbfsAreaObj = GetBoardBottomAreaObj(dbfsElem)
                ' A board inside the height range but beside the element in plan does not count.
                Dim isInter = OverlayClass.IsOverGraphy1(jclAreaObj, jclDbfsAreaObj)
                If isInter Then
                    Return True
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Both values come from one GetGriderHeight call, which fills height and Width by reference in
    ''' that order.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub GetJCLLengthAndWidth(ByVal jclElem As Element, ByRef Width As Integer, ByRef height As Integer)
        MemoryProperDataClass.GetGriderHeight(m_doc, jclElem, height, Width, m_app)
    End Sub

    ''' <summary>
    ''' Finds the first colMtj member overlapping the UpHeight–DownHeight range and meeting
    ''' CurGraphy in plan, then returns its overlap depth, its bottom height and its linked
    ''' element's overlap. With no match it returns False, leaving mtjPly and mtjdownheight
    ''' untouched.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function CalMTJPly1(ByRef mtjPly As Integer, ByRef mtjdownheight As Integer, ByRef mtjdcPly As Integer) As Boolean
        ' Reset before the early exit, so callers read 0 whenever no linked overlap is found.
        mtjdcPly = 0

        If colMtj Is Nothing OrElse colMtj.Count = 0 Then
            Return False
        End If

        For Each ele As Element In colMtj
            Dim mtjUpheight = 0
            Dim mtjDownheight1 = 0
            MemoryProperDataClass.GetMTJUDheight(m_doc, ele, mtjUpheight, mtjDownheight1)
            Dim cross = 0
            If IsCross(mtjUpheight, mtjDownheight1, UpHeight, DownHeight, cross) Then
                Dim areaObj = GetBoardBottomAreaObj(ele)
                If areaObj Is Nothing Then Continue For
                Dim interParts As CadLib.GraphicsBlock() = Nothing
                ' interParts stays Nothing when the outlines miss; any non-Nothing result counts
                ' as a plan hit.
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, areaObj, interParts)
                If interParts IsNot Nothing Then
                    Dim mtjDcCross = 0
                    Dim dcele As Element = Nothing

                    ' mtjDcCross stays 0 when there is no linked element, so it adds nothing.
                    Call GetFoundationDcParam(ele, 0, 0, dcele)

                    If dcele IsNot Nothing Then
                        Dim mtjDcUpheight = 0
                        Dim mtjdcDownheight = 0
                        MemoryProperDataClass.GetMTJUDheight(m_doc, dcele, mtjDcUpheight, mtjdcDownheight)
                        IsCross(mtjDcUpheight, mtjdcDownheight, UpHeight, DownHeight, mtjDcCross)
                    End If
                    mtjPly = cross
                    mtjdcPly = mtjDcCross
                    mtjdownheight = mtjDownheight1
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Extrudes the bottom face of each qualifying colMtj member, or of its linked element, and
    ''' subtracts all extrusions from jclSolid. It returns the faces GetNeedDedctionFace1 gives for
    ''' each input face against the result. jsjLen gets the length of curEle's location curve inside
    ''' that solid. With no colMtj members the input comes back unchanged and jsjLen is not written.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetJsjFaceArray(ByVal jclSolid As Solid, ByVal jclModuleFaceArr As FaceArray, ByVal condition As Double,
                                     ByRef jsjLen As Double) As FaceArray
        If colMtj Is Nothing OrElse colMtj.Count = 0 Then
            Return jclModuleFaceArr
        End If

        Dim mtjSolidList = New List(Of Solid)
        For Each ele As Element In colMtj
            Dim mtjUpheight = 0
            Dim mtjDownheight = 0
            MemoryProperDataClass.GetMTJUDheight(m_doc, ele, mtjUpheight, mtjDownheight)
            Dim cross = 0
            If IsCross(mtjUpheight, mtjDownheight, UpHeight, DownHeight, cross) Then
                Dim areaObj = GetBoardBottomAreaObj(ele)
                If areaObj Is Nothing Then Continue For
                Dim interParts As CadLib.GraphicsBlock() = Nothing
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, areaObj, interParts)
                If interParts IsNot Nothing Then
                    Dim mtjDcCross = 0
                    Dim dcele As Element = Nothing

                    Call GetFoundationDcParam(ele, 0, 0, dcele)

                    If dcele IsNot Nothing Then
                        ' A linked element's heights overwrite mtjUpheight and mtjDownheight, so
                        ' the shift and extrusion below use them.
                        MemoryProperDataClass.GetMTJUDheight(m_doc, dcele, mtjUpheight, mtjDownheight)
                        IsCross(mtjUpheight, mtjDownheight, UpHeight, DownHeight, mtjDcCross)
                    End If
                    ' Example: height 800 with overlaps 500 and 200 leaves 100, which qualifies
                    ' for any condition of 100 or more.
                    If height - cross - mtjDcCross <= condition Then
                        Dim mtjFace As Face = Nothing
                        If dcele IsNot Nothing Then '有吊车梁
                            mtjFace = CalcGeometry3D.GetHostObjectBottomFace(dcele)
                            If mtjFace Is Nothing Then mtjFace = CalcGeometry3D.GetHostObjectBottomFace(ele)
                        Else
                            mtjFace = CalcGeometry3D.GetHostObjectBottomFace(ele)
                        End If

                        If mtjFace IsNot Nothing Then

                            ' Only the first edge loop is used, moved down by mtjUpheight minus
                            ' DownHeight.
                            Dim transform As Transform = Autodesk.Revit.DB.Transform.CreateTranslation(New XYZ(0, 0, -(mtjUpheight - DownHeight)))
                            Dim cc = New CurveLoop()
                            For Each c In mtjFace.GetEdgesAsCurveLoops().First()
                                Dim curve = c.CreateTransformed(transform)
                                cc.Append(curve)
                            Next

                            Dim curveLoops = New List(Of CurveLoop)
                            curveLoops.Add(cc)
                            Dim extrusion As Solid = Nothing
                            Try
                                ' Example: mtjUpheight 5000, DownHeight 4000, UpHeight 6000 and
                                ' mtjDownheight 4500 shift the loop down 1000 and extrude 1500 +
                                ' 1000 = 2500.
                                extrusion = GeometryCreationUtilities.CreateExtrusionGeometry(curveLoops, XYZ.BasisZ, UpHeight - mtjDownheight + (mtjUpheight - DownHeight))
                            Catch ex As Exception
                                ' A failed extrusion drops only this member.
                                Continue For
                            End Try
                            If extrusion IsNot Nothing Then mtjSolidList.Add(extrusion)
                        End If
                    End If
                End If
            End If
        Next

        Dim subSolid As Solid = Intersect.GetDifferenceSolid(jclSolid, mtjSolidList)
        If subSolid Is Nothing Then Return Nothing

        '去除之下的面
        Dim any As New FaceArray()
        For Each f As Face In jclModuleFaceArr
            For Each ff As Face In GetNeedDedctionFace1(f, subSolid)
                any.Append(ff)
            Next
        Next

        Dim lc As LocationCurve = curEle.Location
        Dim ptS = lc.Curve

        Dim allEleLineList = New List(Of BaseGraphy.LineOverLineInfo3D)
        Dim crossList = GetLineSolid(subSolid, ptS)
        ' Revit lengths are in feet, so 0.3048 gives metres; segments of 2 and 3 feet give 1.524.
        jsjLen = crossList.Sum(Function(crossLine) crossLine.Length * 0.3048)

        Return any
    End Function

    ''' <summary>
    ''' Unions the element's fine-detail solids and sorts the faces. Non-planar faces are side
    ''' faces. Upward planar faces are dropped. A planar face matching symbolSideFace's area within
    ''' PRECISION goes only to dtFaceArr. Other planar faces go to bottomFaceArr if facing down,
    ''' otherwise sideFaceArr. The result holds side and bottom faces, and all arrays come back
    ''' empty when there are no solids or the union fails.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetJCLModuleFaces(ByVal dljc As Element, ByVal symbolSideFace As Face, ByRef sideFaceArr As FaceArray,
                                       ByRef bottomFaceArr As FaceArray, ByRef dtFaceArr As FaceArray) As FaceArray
        GetJCLModuleFaces = New FaceArray()
        sideFaceArr = New FaceArray()
        bottomFaceArr = New FaceArray()
        dtFaceArr = New FaceArray()

        Dim subSolids As Solid() = CalcGeometry3D.GetSolids(dljc, False, ViewDetailLevel.Fine)
        If subSolids Is Nothing Then Return GetJCLModuleFaces

        Dim subUnion As Solid = Intersect.GetUnionSolid(subSolids)
        If subUnion Is Nothing Then Return GetJCLModuleFaces

        For Each face As Face In subUnion.Faces
            ' The upward test runs before the area match, so a top face matching symbolSideFace is
            ' still dropped; a planar face has one normal, so sampling UV(0.5, 0.5) suffices.
            If Not TypeOf face Is PlanarFace Then
                GetJCLModuleFaces.Append(face)
                sideFaceArr.Append(face)
            ElseIf Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then

            ElseIf symbolSideFace IsNot Nothing AndAlso Math.Abs(symbolSideFace.Area - face.Area) < PRECISION Then
                dtFaceArr.Append(face)
            Else
                If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    bottomFaceArr.Append(face)
                Else
                    sideFaceArr.Append(face)
                End If
                GetJCLModuleFaces.Append(face)
            End If
        Next

        Return GetJCLModuleFaces
    End Function

    ''' <summary>
    ''' Returns a new, unfilled VolumeModuleInfo and hands jclSolid back as diffOtherSolid when
    ''' either input is Nothing.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetJCLIntersectVolume(ByVal Jcl As Element, ByVal jclSolid As Solid, ByVal jclInterElem As JCLInterElem,
                                                ByRef diffOtherSolid As Solid, ByRef col3DCheckId As Collection, ByVal CalcItem As String) As VolumeModuleInfo
        Dim volumeModule = New VolumeModuleInfo
        If jclSolid Is Nothing OrElse jclInterElem Is Nothing Then
            diffOtherSolid = jclSolid
            Return volumeModule
        End If
        ' resSolid and colName go to every call in the order below; whatever resSolid holds
        ' afterwards becomes diffOtherSolid.
        Dim resSolid = jclSolid
        Dim colName = New Collection

        ' Example: 2,400,000,000 becomes 2.4.
        volumeModule.interHJDVol = GetIntersectVolumeHJD(jclInterElem.colInterDBHJD, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000 '工程量除以十亿
        volumeModule.interZJVol = GetIntersectVolume(jclInterElem.colInterZJ, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interMtjVol = GetIntersectVolume(jclInterElem.colInterMtj, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        ' Slab-edge overlap is added into the colInterMtj total rather than a field of its own.
        volumeModule.interMtjVol += GetIntersectVolume(jclInterElem.colInterSlabEdge, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interDlctVol = GetIntersectVolume(jclInterElem.colInterDLJC, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interZDVol = GetIntersectVolume(jclInterElem.colInterZD, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interJsjVol = GetIntersectVolume(jclInterElem.colInterJSJ, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000

        volumeModule.interPoleVol = GetIntersectVolume(jclInterElem.colInterPole, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interJCLVol = GetIntersectVolume(jclInterElem.colInterJCL, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interTXJCVol = GetIntersectVolume(jclInterElem.colInterTXJC, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interKJZVol = GetIntersectVolume(jclInterElem.colInterKJZ, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interQZVol = GetIntersectVolume(jclInterElem.colInterQZ, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interGirderVol = GetIntersectVolume(jclInterElem.colInterGirder, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interLLVol = GetIntersectVolume(jclInterElem.colInterLL, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interTQVol = GetIntersectVolume(jclInterElem.colInterTQ, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interXJBVol = GetIntersectVolume(jclInterElem.colInterXJB, resSolid, colName, col3DCheckId, False) / 1000 / 1000 / 1000

        diffOtherSolid = resSolid
        ' Reported against curEle, not the Jcl argument.
        AddErrorInfo(curEle, colName, CalcItem)
        Return volumeModule
    End Function
End Class
