' Gives sizes in millimetres (Revit feet × 304.8) for wall and column elements. GetTipWallHeight
' sorts a wall's top and bottom planar faces by the sign of their normal using FilterFace.
' GetHeightAndElevation then scans the first face of each group for an edge parallel to the wall's
' location line and takes that edge's mid Z. GetSlantedColumnHeight works on its own and uses a
' column's location curve length.
Imports ComponentLib.ComponentClass.MullionClass
Imports ElevationLib.FamilyDimension
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports Graphics2DLib
Imports GraphicsMathLib.LayerObjectClass

Public Class DimensionSize


    '获取防火墙体的保护值
    Public Shared Function GetTipWallHeight(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal wall As Element, ByRef upheight As Integer, ByRef downheight As Integer) As Integer
        '获取墙体位置
        Dim wallLocation As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)

        Dim pfNormal As Collection = Nothing     '法相向上
        Dim pfTop As Collection = Nothing     '法相向下

        Dim allpf As FaceArray = CalcGeometry3D.GetAllTopBottomPlanarFaces(wall)
        FilterFace(allpf, pfNormal, pfTop)
        ' If either face group is empty, the function returns 0 and leaves upheight and downheight
        ' unchanged.
        If pfNormal.Count > 0 AndAlso pfTop.Count > 0 Then

            Dim upElev As Double = 0
            Dim downElev As Double = 0

            ' upElev and downElev receive the edge mid Z in feet, while upheight and downheight
            ' receive the same value in millimetres.
            GetHeightAndElevation(pfNormal, wallLocation, upElev, upheight)
            GetHeightAndElevation(pfTop, wallLocation, downElev, downheight)
            ' The two values are swapped so that upheight is never below downheight. For example,
            ' with faces at 10 ft and 0 ft, upheight is 3048, downheight is 0 and the result is
            ' 3048.
            Dim maxHeight As Integer = Math.Max(downheight, upheight)
            downheight = Math.Min(downheight, upheight)
            upheight = maxHeight
            Return Math.Abs(CInt((upElev - downElev) * 304.8))
        Else
            Return 0
        End If
    End Function

    '过滤所有面，分为向上向下两组
    Public Shared Sub FilterFace(ByVal faceArr As FaceArray, ByRef pfNormal As Collection, ByRef pfTip As Collection)
        pfNormal = New Collection
        pfTip = New Collection

        For Each f As Face In faceArr

            ' Every face in faceArr must be a PlanarFace for this conversion.
            Dim p As PlanarFace = f
            ' A planar face has one normal everywhere, so the midpoint UV is only a sample point.
            Dim faceNormalZ = p.ComputeNormal(New UV(0.5, 0.5)).Z
            If faceNormalZ < 0 OrElse faceNormalZ > 0 Then

            Else
                Continue For
            End If

            ' Faces whose normal has a Z of exactly 0 were already skipped. This also drops
            ' near-vertical faces, so a Z of 0.00005 goes into neither group.
            If Math.Abs(faceNormalZ) < 0.0001 Then
            Else
                If faceNormalZ > 0 Then
                    pfNormal.Add(f)
                End If
                If faceNormalZ < 0 Then
                    pfTip.Add(f)
                End If
            End If
        Next

    End Sub

    '获取面的高度，标高
    Public Shared Sub GetHeightAndElevation(ByVal pfs As Collection, ByVal wallLocation As GraphicsBlock, ByRef height As Double, ByRef elevation As Double)
        If pfs Is Nothing OrElse pfs.Count = 0 Then
            Return
        End If

        ' Collection is 1-based, so only the first face of the group is examined. Its edge loops
        ' are walked until a parallel edge is found.
        Dim it As EdgeArrayArrayIterator = CType(pfs(1), PlanarFace).EdgeLoops.ForwardIterator
        While (it.MoveNext())

            Dim ss As EdgeArray = it.Current
            If ss Is Nothing Then Continue While

            Dim ifFound As Boolean = False
            For Each curEdge As Edge In ss

                Dim curveCol As Collection = CalcTransform.TransformEdgeToLineArcCollection(curEdge)
                Dim planarobj As GraphicsBlock = Nothing
                Graphics2D.GetGraphyByObjCol(curveCol, planarobj)

                If IsParallelObj(wallLocation, planarobj) Then

                    ' If no edge is parallel to wallLocation, height and elevation keep the values
                    ' they came in with.
                    height = (curEdge.AsCurve.GetEndPoint(0).Z + curEdge.AsCurve.GetEndPoint(1).Z) / 2
                    elevation = (height) * 304.8
                    ifFound = True
                    Exit For
                End If
            Next

            If ifFound Then
                Exit While
            End If
        End While

    End Sub
    ''' <summary>
    ''' 获取斜柱高度
    ''' </summary>
    Public Shared Function GetSlantedColumnHeight(elem As Element) As Double
        Dim height As Double = 0
        If TypeOf elem Is FamilyInstance AndAlso CType(elem, FamilyInstance).IsSlantedColumn Then
            If TypeOf elem.Location Is LocationCurve Then
                '斜柱是用长度做为高度
                height = (CType(elem.Location, LocationCurve).Curve.Length * 304.8)
            End If
        End If
        Return height
    End Function

End Class
