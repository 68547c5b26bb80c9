' Turns a Revit wall or family instance into line segments taken from its outline graphics. The
' first two functions share one pattern: build an outline block according to the element type,
' then split it into segments. A closed PolyLineBlock is split edge by edge, and a UnionBlock
' member by member. The segments go into an array that grows one slot at a time.
' GetWallSideNotParallelMidLine keeps only the segments that are not parallel to the element's
' centre-line graphic, while GetBottomLineObj keeps them all. The last function returns the
' absolute difference between a wall's top and bottom heights.
Imports CADLib
Imports System.Math
Imports System.Collections.ObjectModel
Imports GraphicsMathLib

Imports System.Xml.XPath
Imports BaseControlLib
Imports System.Windows.Forms
Imports RevitLib
Imports ReportDataLib
Imports ComponentLib
Imports ComponentProper

Imports UIFramework
Imports ModelLib
Imports CPTCalc.WatHeatEquip
Imports OpenDataLib
Imports CommonLib
Imports ToolAndPartLib
Imports FuncLib
Imports LineSegLib
Imports EWDrawConversionLib
Imports EWDrawConversionLib.CPTDrawConversion
Imports GraphicsMathLib.MathClass
Imports CPTCalc.ElevationTemplateFL
Imports ElevationLib
Imports Autodesk.Revit.DB
Partial Public Class BaseGraphy

    ''' <summary>
    ''' 获取墙立面上不平行于中心线的线
    ''' </summary>
    Public Function GetWallSideNotParallelMidLine(ByVal wall As Element, ByVal IsDeco As Boolean) As GraphicsBlock()
        ' The outline block is chosen by element type; any element that is neither a Wall nor a
        ' FamilyInstance leaves it Nothing, so the function returns Nothing.
        Dim graphyBlock As GraphicsBlock = Nothing
        If TypeOf wall Is Wall Then
            If IsDeco = True Then
                graphyBlock = ConstructWallAreaObj(wall)
            Else
                graphyBlock = GetWallGraphy(wall)
            End If
        ElseIf TypeOf wall Is FamilyInstance Then
            If wall.Location IsNot Nothing AndAlso TypeOf wall.Location Is LocationCurve Then
                graphyBlock = ConstructGirderAreaObj(wall)
            Else
                ' Family instances without a LocationCurve are passed to MemoryProperDataClass
                ' together with graphyBlock; if graphyBlock is still Nothing afterwards, the check
                ' below returns Nothing.
                MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, wall, graphyBlock)
            End If
        End If
        If graphyBlock Is Nothing Then Return Nothing
        Dim lsType As GraphicsBlock() = Nothing
        ' This centre-line graphic is the reference that each outline segment is tested against
        ' for parallelism.
        Dim midObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
        If TypeOf graphyBlock Is PolyLineBlock Then
            Dim line As PolyLineBlock = CType(graphyBlock, PolyLineBlock)
            Dim gp As GraphicsBlock
            ' The point list is treated as closed, with the last point repeating the first:
            ' ps(Length-1) is never read and the final edge returns to ps(0). With five points
            ' p0..p4 the edges are p0p1, p1p2, p2p3 and p3p0. A list with fewer than two points
            ' gives no iterations.
            For i As Integer = 0 To line.ps.Length - 2
                If i < line.ps.Length - 2 Then
                    gp = GraphicsMathLib.LayerObjectClass.ConstructGraphy(line.ps(i), line.ps(i + 1))
                Else
                    gp = GraphicsMathLib.LayerObjectClass.ConstructGraphy(line.ps(i), line.ps(0))
                End If
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(gp, midObj) = False Then
                    ' The array grows by one slot for each kept segment; it stays Nothing, and
                    ' Nothing is returned, when every segment is parallel to the centre line.
                    If lsType Is Nothing Then
                        ReDim lsType(0)
                    Else
                        ReDim Preserve lsType(lsType.Length)
                    End If
                    lsType(lsType.Length - 1) = gp
                End If
            Next
            Return lsType
        ElseIf TypeOf graphyBlock Is UnionBlock Then
            Dim unionObj As UnionBlock = CType(graphyBlock, UnionBlock)
            Dim lstmp As New Collection
            Dim gp As GraphicsBlock
            ' Union members are tested as they are, without being split into further segments.
            For Each gp In unionObj.data
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(gp, midObj) = False Then
                    If lsType Is Nothing Then
                        ReDim lsType(0)
                    Else
                        ReDim Preserve lsType(lsType.Length)
                    End If
                    lsType(lsType.Length - 1) = gp
                End If
            Next
            Return lsType
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' 获取构件底边线对象
    ''' </summary>
    Public Function GetBottomLineObj(ByVal elem As Element, ByVal isDeco As Boolean) As GraphicsBlock()
        Dim graphyBlock As GraphicsBlock = Nothing
        If TypeOf elem Is Wall Then
            If isDeco = True Then
                Dim genmidobj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                ' Wall.Width is in Revit feet and 304.8 converts it to millimetres; for example,
                ' 0.5 ft gives 152.4, half of that is 76.2, and CInt rounds it to 76 for the
                ' offset.
                Dim w As Double = CType(elem, Wall).Width * 304.8
                graphyBlock = GetAreaObj(genmidobj, CInt(w / 2))

            Else
                graphyBlock = GetWallGraphy(elem)
            End If
        ElseIf TypeOf elem Is FamilyInstance Then
            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elem, graphyBlock)
        End If
        If graphyBlock Is Nothing Then Return Nothing
        Dim lsType As GraphicsBlock() = Nothing
        If TypeOf graphyBlock Is PolyLineBlock Then
            Dim line As PolyLineBlock = CType(graphyBlock, PolyLineBlock)
            Dim gp As GraphicsBlock
            ' This uses the same closed-outline edge walk as GetWallSideNotParallelMidLine, but
            ' keeps every edge with no parallel filter.
            For i As Integer = 0 To line.ps.Length - 2
                If i < line.ps.Length - 2 Then
                    gp = GraphicsMathLib.LayerObjectClass.ConstructGraphy(line.ps(i), line.ps(i + 1))
                Else
                    gp = GraphicsMathLib.LayerObjectClass.ConstructGraphy(line.ps(i), line.ps(0))
                End If
                If lsType Is Nothing Then
                    ReDim lsType(0)
                Else
                    ReDim Preserve lsType(lsType.Length)
                End If
                lsType(lsType.Length - 1) = gp
            Next
            Return lsType
        ElseIf TypeOf graphyBlock Is UnionBlock Then
            Dim unionObj As UnionBlock = CType(graphyBlock, UnionBlock)
            Dim lstmp As New Collection
            Dim gp As GraphicsBlock
            For Each gp In unionObj.data
                If lsType Is Nothing Then
                    ReDim lsType(0)
                Else
                    ReDim Preserve lsType(lsType.Length)
                End If
                lsType(lsType.Length - 1) = gp
            Next
            Return lsType
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' 获取墙的高度
    ''' </summary>
    Public Function GetWallHeight(ByVal doc As Document, ByVal wall As Element) As Double
        Dim topLevelHeight As Integer = 0
        Dim buttomLevelHeight As Integer = 0
        ' Both heights are Integers read back from the two variables after the call; Abs makes the
        ' result independent of which one is larger, so 3000 and 0 give 3000.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, topLevelHeight, buttomLevelHeight)
        Return Abs(topLevelHeight - buttomLevelHeight)
    End Function

End Class
