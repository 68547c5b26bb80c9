' Draws markup into the active view of doc from CAD-derived geometry. DrawRevisionCloud picks an
' anchor point from a GraphicsBlock, draws a diamond-shaped revision cloud there on a newly
' created Revision and, when given text, tags it and stores the text on the cloud. CreateModelLine
' turns polyline, arc and ellipse blocks into Revit curves and hands them to LineNewModelLine,
' which places them as model curves at the active view's floor level. Millimetre values are
' divided by 304.8 to get Revit's internal feet.
Imports System.Windows.Forms
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik.RevitTagClass
Imports CadLib
Imports CadLib.CADEntity
Imports CadLib.CADOperation
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik.RevitVersionClass
Imports RevitLibIxreVik.PubLibrary
Imports RevitLibIxreVik.BlockTranFunction
Imports FuncIxreVik.PubModule
Imports Autodesk.Revit.UI.Selection
Imports System.Drawing
Imports RevitCXConversionLib.Class_CadToRevit
Imports System.Drawing.Bitmap
Imports System.Math
Imports System.Windows
Imports System.IO
Imports CadLib.CADDataIO.DataRead
Public Class PublicMethod

    Private active As IntPtr = IntPtr.Zero

    <System.Runtime.InteropServices.DllImport("user32.dll")> Shared Function GetActiveWindow() As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")> Shared Function SetActiveWindow(hWnd As IntPtr) As IntPtr
    End Function

    '创建云线
    Public Shared Function DrawRevisionCloud(ByVal obj As GraphicsBlock, ByVal errName As String, Optional ByVal size As Double = 500) As RevisionCloud
        ' Anchor choice: the middle point of the block itself if it is an ArcBlock, else of the
        ' first ArcBlock member of a UnionBlock; other block kinds leave oRight at its default.
        Dim oRight As New PointDouble
        If TypeOf obj Is CadLib.ArcBlock Then
            oRight = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(obj)
        ElseIf TypeOf obj Is UnionBlock Then
            For Each mbr As GraphicsBlock In CType(obj, UnionBlock).data
                If TypeOf mbr Is CadLib.ArcBlock Then
                    oRight = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(mbr)
                    Exit For
                End If
            Next
        End If
        ' When no arc supplied a point, oRight still equals a fresh PointDouble and the centre
        ' derived from the block's DblMbr is used; an arc midpoint that happens to equal the
        ' default also falls back.
        If oRight.Equals(New PointDouble) Then
            oRight = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
        End If

        Return DrawRevisionCloud(oRight, errName, size)
    End Function

    ''' <summary>
    ''' Overload taking the anchor directly; size is the cloud's half-diagonal in millimetres.
    ''' Returns Nothing when the active view's level has no floor level.
    ''' </summary>
    Shared Function DrawRevisionCloud(ByVal oRight As PointDouble, ByVal errName As String, Optional ByVal size As Double = 500) As RevisionCloud
        '绘制云线
        Dim blddlen1 = size / 304.8
        Dim floorlev1 As Autodesk.Revit.DB.Level = RevitLibIxreVik.RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
        If IsNothing(floorlev1) Then Return Nothing
        Dim nLevel As Autodesk.Revit.DB.Level = RevitLibIxreVik.RevitFloorClass.GetNextFloorLevel(doc, floorlev1)
        ' The cloud's Z is the gap between the floor level and the next level up; levels 3000 mm
        ' apart give Z ≈ 9.843 ft.
        Dim cloudheigh1 As Double = nLevel.Elevation - floorlev1.Elevation
        ' Start point is one half-diagonal L left of the anchor; the four segments visit top,
        ' right and bottom and return, forming a closed diamond. Anchor (1000, 0) mm with size 500
        ' gives L ≈ 1.640 ft and vertices (1.640, 0), (3.281, 1.640), (4.921, 0), (3.281, −1.640).
        Dim routepont81 As XYZ = New XYZ((oRight.X) / 304.8 - blddlen1, (oRight.Y) / 304.8, cloudheigh1)
        Dim routeline81 = Line.CreateBound(routepont81, (New XYZ(routepont81.X + blddlen1, routepont81.Y + blddlen1, routepont81.Z)))
        Dim routeline82 = Line.CreateBound(New XYZ(routepont81.X + blddlen1, routepont81.Y + blddlen1, routepont81.Z), New XYZ(routepont81.X + blddlen1 * 2, routepont81.Y, routepont81.Z))
        Dim routeline83 = Line.CreateBound(New XYZ(routepont81.X + blddlen1 * 2, routepont81.Y, routepont81.Z), New XYZ(routepont81.X + blddlen1, routepont81.Y - blddlen1, routepont81.Z))
        Dim routeline84 = Line.CreateBound(New XYZ(routepont81.X + blddlen1, routepont81.Y - blddlen1, routepont81.Z), New XYZ(routepont81.X, routepont81.Y, routepont81.Z))

        ' Each call creates its own Revision, so every cloud belongs to a separate revision; this
        ' and the later creations need an open transaction on doc.
        Dim revision81 As Revision = Revision.Create(doc)

        Dim rCloud As RevisionCloud = RevisionCloud.Create(doc, doc.ActiveView, revision81.Id,
            New List(Of Autodesk.Revit.DB.Curve) From {
                Line.CreateBound(routepont81, (New XYZ(routepont81.X + blddlen1, routepont81.Y + blddlen1, routepont81.Z))),
                Line.CreateBound(New XYZ(routepont81.X + blddlen1, routepont81.Y + blddlen1, routepont81.Z), New XYZ(routepont81.X + blddlen1 * 2, routepont81.Y, routepont81.Z)),
                Line.CreateBound(New XYZ(routepont81.X + blddlen1 * 2, routepont81.Y, routepont81.Z), New XYZ(routepont81.X + blddlen1, routepont81.Y - blddlen1, routepont81.Z)),
                Line.CreateBound(New XYZ(routepont81.X + blddlen1, routepont81.Y - blddlen1, routepont81.Z), New XYZ(routepont81.X, routepont81.Y, routepont81.Z))})

        ' Tagging and the text happen only for a non-empty errName and only when the CX_云线批注
        ' revision-cloud tag type is found.
        If Not String.IsNullOrEmpty(errName) Then
            Dim tagTypeCloud As FamilySymbol = TagCreateClass.GetTagType(BuiltInCategory.OST_RevisionCloudTags, "CX_云线批注")
            Dim ind As IndependentTag = Nothing
            If tagTypeCloud IsNot Nothing Then
                ' The tag is placed by category, horizontally, one L left of the anchor and two L
                ' above it; its head is then moved to three L above.
                ind = TagCreateClass.IndependentTagCreate(doc.ActiveView, rCloud, True, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, New XYZ(oRight.X / 304.8 - blddlen1, oRight.Y / 304.8 + blddlen1 * 2, cloudheigh1))
                If Not ind Is Nothing Then
                    If tagTypeCloud IsNot Nothing Then
                        ' ChangeTypeId is called only when the tag's type id differs from the
                        ' named type.
                        If ind.GetTypeId() <> tagTypeCloud.Id Then ind.ChangeTypeId(tagTypeCloud.Id)
                        ind.TagHeadPosition = New XYZ(oRight.X / 304.8 - blddlen1, oRight.Y / 304.8 + blddlen1 * 3, cloudheigh1)
                        ' The text goes into the cloud's 注释 parameter, not the tag, and is written
                        ' only after a tag was created.
                        GetElemParameter(rCloud, "注释").Set(errName)
                    End If
                End If

            End If

        End If

        Return rCloud
    End Function

    '新建线模型
    Public Shared Function CreateModelLine(ByVal obj As GraphicsBlock, ByVal Level As Level) As Autodesk.Revit.DB.ModelCurveArray
        ' Collects curves for one block: a UnionBlock contributes each polyline, arc and ellipse
        ' member and ignores other members; a single PolyLineBlock, EllipseBlock or ArcBlock
        ' contributes one curve. Every point gets Level.Elevation as Z.
        Dim ltCurveary As New CurveArray
        If TypeOf obj Is UnionBlock Then
            For Each gb1 As GraphicsBlock In CType(obj, UnionBlock).data
                If TypeOf gb1 Is PolyLineBlock Then
                    Dim ln As PolyLineBlock = CType(gb1, PolyLineBlock)

                    Dim begP_cx As PointDouble
                    Dim endP_cx As PointDouble
                    ln.GetBegEndPoint(begP_cx, endP_cx)
                    Dim begP As New XYZ(begP_cx.X / 304.8, begP_cx.Y / 304.8, Level.Elevation)
                    Dim endP As New XYZ(endP_cx.X / 304.8, endP_cx.Y / 304.8, Level.Elevation)
                    ' Inside a union, segments shorter than 0.001 ft are skipped because
                    ' Line.CreateBound rejects near-zero lengths; the single-polyline branch
                    ' returns Nothing instead.
                    If begP.DistanceTo(endP) < (0.001) Then Continue For
                    Dim rLn As Line = Line.CreateBound(begP, endP)
                    ltCurveary.Append(rLn)
                ElseIf TypeOf gb1 Is ArcBlock Then
                    Dim arc1 As ArcBlock = CType(gb1, ArcBlock)
                    Dim mbr As MBRDoubleVar = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(arc1)
                    ' Three-point arc through begin, end and the block's media point; that point
                    ' is a System.Drawing.Point, so its coordinates are whole numbers before the
                    ' 304.8 division.
                    Dim mPPt As System.Drawing.Point = arc1.GetMediaPoint
                    Dim bPt_cx As PointDouble
                    Dim ePt_cx As PointDouble
                    arc1.GetBegEndPoint(bPt_cx, ePt_cx)
                    Dim vBPt As New XYZ(bPt_cx.X / 304.8, bPt_cx.Y / 304.8, Level.Elevation)
                    Dim vEPt As New XYZ(ePt_cx.X / 304.8, ePt_cx.Y / 304.8, Level.Elevation)
                    Dim vMidPt As New XYZ(mPPt.X / 304.8, mPPt.Y / 304.8, Level.Elevation)
                    Dim rArc As Autodesk.Revit.DB.Arc = Arc.Create(vBPt, vEPt, vMidPt)

                    ltCurveary.Append(rArc)
                ElseIf TypeOf gb1 Is EllipseBlock Then
                    Dim ellipse1 As EllipseBlock = CType(gb1, EllipseBlock)
                    Dim mbr As MBRDoubleVar = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(ellipse1)
                    ' The ellipse is rebuilt from its bounding rectangle: the centre and one
                    ' radius, used for both axes along world X and Y when EllipseCreate is called.
                    Dim oPoint As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(mbr)
                    Dim dRadius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(mbr)
                    Dim xRadius = dRadius / 304.8
                    Dim yRadius = dRadius / 304.8
                    Dim p_center As New XYZ(oPoint.X / 304.8, oPoint.Y / 304.8, Level.Elevation)
                    Dim p_norX As New XYZ(1, 0, 0)
                    Dim p_norY As New XYZ(0, 1, 0)
                    Dim p_LP1 As New XYZ(xRadius, 0, Level.Elevation)
                    Dim p_LP2 As New XYZ(0, yRadius, Level.Elevation)
                    Dim p_Length As New XYZ(-10, 0, 0)
                    Dim line1 = Line.CreateBound(XYZ.Zero, p_Length)
                    ltCurveary.Append(EllipseCreate(p_center, xRadius, yRadius, p_norX, p_norY))
                End If
            Next
        ElseIf TypeOf obj Is PolyLineBlock Then
            Dim ln As PolyLineBlock = CType(obj, PolyLineBlock)
            Dim begP_cx As PointDouble
            Dim endP_cx As PointDouble
            ln.GetBegEndPoint(begP_cx, endP_cx)
            Dim begP As New XYZ(begP_cx.X / 304.8, begP_cx.Y / 304.8, Level.Elevation)
            Dim endP As New XYZ(endP_cx.X / 304.8, endP_cx.Y / 304.8, Level.Elevation)
            If begP.DistanceTo(endP) < (0.001) Then Return Nothing
            Dim rLn As Line = Line.CreateBound(begP, endP)
            ltCurveary.Append(rLn)
        ElseIf TypeOf obj Is EllipseBlock Then
            Dim ellipse1 As EllipseBlock = CType(obj, EllipseBlock)
            Dim mbr As MBRDoubleVar = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(ellipse1)
            Dim oPoint As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(mbr)
            Dim dRadius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(mbr)
            Dim xRadius = dRadius / 304.8
            Dim yRadius = dRadius / 304.8
            Dim p_center As New XYZ(oPoint.X / 304.8, oPoint.Y / 304.8, Level.Elevation)
            Dim p_norX As New XYZ(1, 0, 0)
            Dim p_norY As New XYZ(0, 1, 0)
            Dim p_LP1 As New XYZ(xRadius, 0, Level.Elevation)
            Dim p_LP2 As New XYZ(0, yRadius, Level.Elevation)
            Dim p_Length As New XYZ(-10, 0, 0)
            Dim line1 = Line.CreateBound(XYZ.Zero, p_Length)
            ltCurveary.Append(EllipseCreate(p_center, xRadius, yRadius, p_norX, p_norY))
        ElseIf TypeOf obj Is ArcBlock Then
            Dim arc1 As ArcBlock = CType(obj, ArcBlock)
            Dim mbr As MBRDoubleVar = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(arc1)
            Dim mPPt As System.Drawing.Point = arc1.GetMediaPoint
            Dim bPt_cx As PointDouble
            Dim ePt_cx As PointDouble
            arc1.GetBegEndPoint(bPt_cx, ePt_cx)
            Dim vBPt As New XYZ(bPt_cx.X / 304.8, bPt_cx.Y / 304.8, Level.Elevation)
            Dim vEPt As New XYZ(ePt_cx.X / 304.8, ePt_cx.Y / 304.8, Level.Elevation)
            Dim vMidPt As New XYZ(mPPt.X / 304.8, mPPt.Y / 304.8, Level.Elevation)
            Dim rArc As Autodesk.Revit.DB.Arc = Arc.Create(vBPt, vEPt, vMidPt)
            ltCurveary.Append(rArc)
        End If
        ' Nothing is returned when no supported curve was produced, such as a block of an
        ' unsupported kind or a union with none.
        If ltCurveary.Size = 0 Then Return Nothing
        Return LineNewModelLine(ltCurveary)
    End Function


    ''' <summary>
    ''' Creates model curves for curveary on a new sketch plane at the floor level of the active
    ''' view's level; every call adds another SketchPlane element.
    ''' </summary>
    Public Shared Function LineNewModelLine(ByVal curveary As CurveArray) As Autodesk.Revit.DB.ModelCurveArray
        '创建模型线

        Dim floorlev1 As Autodesk.Revit.DB.Level = RevitCPUClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
        Dim modellines1 As Autodesk.Revit.DB.ModelCurveArray = Nothing
        ' The CType requires the active view to be a ViewPlan; any other view type raises
        ' InvalidCastException here.
        Dim pplanview As Autodesk.Revit.DB.ViewPlan = CType(doc.ActiveView, Autodesk.Revit.DB.ViewPlan)
        Dim psketch As Autodesk.Revit.DB.SketchPlane = Autodesk.Revit.DB.SketchPlane.Create(doc, RevitLibIxreVik.RevitVersionClass.GetLevelPlaneReference(floorlev1))
        ' One model curve is created per curve in curveary, all on psketch.
        modellines1 = doc.Create.NewModelCurveArray(curveary, psketch)
        If IsNothing(modellines1) Then Return Nothing

        Return modellines1
    End Function

End Class
