' Adapts the tool-document base to Revit elements for a rebar tool. It builds the tool element and
' its outline graphics, fills plane and cut views with section geometry, and produces section
' lines for a cut. GetRecognizeCutViewLine passes pSymbol's box, element and cut points to
' GetAllCurve, which projects the element's vertices across the cut and draws one line for each
' distinct offset. ComponentCalc does not calculate itself; it queues DoFunc through the command
' manager. PubModule.m_doc is used as the current document throughout.
Imports RebarEngine
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RebarFunc
Imports RevitTranCxSolid
Imports CXSolidClass
Imports CadLib
Imports GraphicsMathLib

Public Class CustomToolDocument
    Inherits MxDrawFunction.CxToolDocument

    ''' <summary>
    ''' Supplies the active UI document to ShowComponent, so it has to be assigned before that
    ''' method runs.
    ''' </summary>
    Public commandData As Autodesk.Revit.UI.ExternalCommandData


    ''' <summary>
    ''' Returns False if the element cannot be created from the current document; otherwise the
    ''' outline graphics are derived from the element's line objects.
    ''' </summary>
    Protected Overrides Function InitCxToolElement(ByRef pCxToolEle As CxTool.CxToolElement) As Boolean
        If CxToolClass.CreateCxToolElement(PubModule.m_doc, pCxToolEle.CBase.CusElement.Elem, pCxToolEle) = False Then Return False
        pCxToolEle.MbrObjGrapghy = GraphicOperation.GetObjsMbrGraphy(pCxToolEle.ListLineObjpm.ToArray())
        Return True

    End Function

    ''' <summary>
    ''' Planar distance that ignores Z, e.g. (0,0) to (3,4) gives 5.
    ''' </summary>
    Function Getdist(pt1 As PointDouble, pt2 As PointDouble) As Double
        Dim dx As Double = pt1.X - pt2.X
        Dim dy As Double = pt1.Y - pt2.Y
        Dim dis As Double = Math.Sqrt(dx * dx + dy * dy)
        Return dis
    End Function
    ''' <summary>
    ''' Fills a plane view or cut view with geometry from CxToolClass; any other view type is left
    ''' unchanged and still returns True.
    ''' </summary>
    Public Overrides Function InitCutView(ByVal pCbase As CxTool.CxToolElement, ByRef pCxView As CxTool.CxView) As Boolean
        If TypeOf (pCxView) Is CxTool.PlaneView Then
            Dim pView As CxTool.PlaneView = pCxView
            pView.Box = pCbase.Box
            ' Plane sections are taken halfway up the view's range, e.g. levels 0 and 3000 give z
            ' = 1500.
            Dim z As Double = (pView.BottonLevel + pView.TopLevel) / 2
            Dim errorInfo As String = Nothing
            Dim pCutView As CxTool.CutViewData = CxToolClass.GetPlaneViewData(pCbase.Elem, z, errorInfo)
            ' A Nothing result means the section failed; its reason is stored on the view before
            ' False is returned.
            If pCutView Is Nothing Then
                pCxView.InitViewErrorInfo = errorInfo
                Return False
            End If
            pView.ListLineObjpm = pCutView.ListLineObjpm
            pView.CxPlane = pCutView.CxPlane
            pView.DicFaceOutline = pCutView.DicFaceOutline

        ElseIf TypeOf (pCxView) Is CxTool.CutView Then
            ' Cut views take more from the computed section than plane views do: also its Z, TsRvt
            ' and transform.
            Dim pView As CxTool.CutView = pCxView
            Dim errorInfo As String = Nothing
            Dim pCutView As CxTool.CutViewData = CxToolClass.GetCutViewData(pCbase.Elem, pView.Pt1, pView.Pt2, errorInfo)
            If pCutView Is Nothing Then
                pCxView.InitViewErrorInfo = errorInfo
                Return False
            End If
            pView.ListLineObjpm = pCutView.ListLineObjpm
            pView.Z = pCutView.Z
            pView.TsRvt = pCutView.TsRvt
            pView.CxPlane = pCutView.CxPlane
            pView.DicFaceOutline = pCutView.DicFaceOutline
            pView.TransForm = pCutView.TransForm
        End If
        Return True
    End Function

    Public Overrides Function GetRecognizeCutViewLine(ByVal pCxView As CxTool.CxView) As List(Of CadLib.PolyLineBlock)
        ' Expects a CutView; the base view is converted implicitly, so a view of another type
        ' raises a cast error here.
        Dim pView As CxTool.CutView = pCxView
        Dim pt1 As PointDouble = pView.Pt1
        Dim pt2 As PointDouble = pView.Pt2
        Dim lineCx As New CxLine(New CxXYZ(pt1.X, pt1.Y, 0), New CxXYZ(pt2.X, pt2.Y, 0))
        Dim box As CxBoundingBox = pSymbol.Box
        Dim max As CxXYZ = box.Max
        Dim min As CxXYZ = box.Min
        Dim height As Double = Math.Abs(max.Y - min.Y)
        Dim wid As Double = Math.Abs(max.X - min.X)
        Dim biaozhu As New PointDouble
        Dim biaozhu2 As New PointDouble
        If lineCx.Direction.IsParallelVector(CxXYZ.BasisX, 0.025) OrElse lineCx.Direction.IsParallelVector(-CxXYZ.BasisX, 0.025) Then
            Dim dist As Double = Me.Getdist(pt1, pt2)
            biaozhu.Y = pt1.Y + height / 2
            biaozhu.X = pt1.X
            biaozhu2.Y = biaozhu.Y
            biaozhu2.X = pt2.X
        ElseIf lineCx.Direction.IsParallelVector(CxXYZ.BasisY, 0.025) OrElse lineCx.Direction.IsParallelVector(-CxXYZ.BasisY, 0.025) Then
            biaozhu.X = pt1.X + wid / 2
            biaozhu.Y = pt1.Y
            biaozhu2.X = biaozhu.X
            biaozhu2.Y = pt2.Y

        End If
        Return GetAllCurve(box, pSymbol.Elem, pView.Pt1, pView.Pt2)

    End Function

    ''' <summary>
    ''' Returns one segment parallel to the cut for each distinct offset of the element's vertices,
    ''' measured perpendicular to the cut and in sorted order.
    ''' </summary>
    Public Shared Function GetAllCurve(boxx As CxBoundingBox, pEle As Element, pt1 As PointDouble, pt2 As PointDouble) As List(Of CadLib.PolyLineBlock)
        Dim lineCx As New CxLine(New CxXYZ(pt1.X, pt1.Y, 0), New CxXYZ(pt2.X, pt2.Y, 0))
        ' Turning the cut by 90 about Z at its midpoint gives the perpendicular direction along
        ' which vertices are measured.
        Dim transform As CxTransform = CxTransform.RotateTranform(CxXYZ.BasisZ, lineCx.Evaluate(0.5), 90)
        Dim cutline As CxLine = lineCx.CreateTransformed(transform)

        Dim listxyz As List(Of XYZ) = RebarFunc.RebarGeometry.GetAllXyz(pEle)
        Dim ptcenter As CxXYZ = (boxx.Max + boxx.Min) / 2.0
        ' The measuring line restarts at the box centre and runs 1000 along that direction, so
        ' offsets are taken from the element's middle rather than from the drawn cut.
        cutline = New CxLine(ptcenter, ptcenter.GetExtendXyz(cutline.Direction, 1000))
        Dim listpt As New List(Of CxXYZ)
        Dim curve As IList(Of CxXYZ)
        For Each xyz In listxyz
            Dim pt As CxXYZ = RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(xyz)
            Dim ptproj As CxXYZ = cutline.GetProjectPt(pt)
            Dim bIsSame As Boolean = True
            For Each p In listpt
                ' Projections within 0.38 of one already kept count as the same offset, so
                ' coincident or nearly coincident vertices produce a single line.
                If p.IsSameXyz(ptproj, 0.38) Then
                    bIsSame = False
                    Exit For
                End If
            Next
            If bIsSame Then
                listpt.Add(ptproj)
            End If
        Next
        ' Sorting along the measuring line puts the lines in order across the section.
        curve = SortClass.OrderXyzsByCurve(cutline, listpt)


        Dim listline As New list(Of CadLib.PolyLineBlock)

        Dim max As CxXYZ = boxx.Max
        Dim min As CxXYZ = boxx.Min
        Dim height As Double = Math.Abs(max.Y - min.Y)
        Dim wid As Double = Math.Abs(max.X - min.X)

        Dim bb = Math.Sqrt(height * height + wid * wid)


        Dim cxpt1 As CxXYZ = Nothing
        Dim cxpt2 As CxXYZ = Nothing

        For Each item In curve
            ' A cut within the 0.025 tolerance of X gets lines of the box width plus 150 on each
            ' side, e.g. width 600 puts the ends 450 either side of the point, 900 long.
            If lineCx.Direction.IsParallelVector(CxXYZ.BasisX, 0.025) OrElse lineCx.Direction.IsParallelVector(-CxXYZ.BasisX, 0.025) Then
                cxpt1 = item.GetExtendXyz(lineCx.Direction, wid / 2 + 150)
                cxpt2 = item.GetExtendXyz(lineCx.Direction * (-1), wid / 2 + 150)
                Dim pt45 As New PointDouble(cxpt1.X, cxpt1.Y)
                Dim pt67 As New PointDouble(cxpt2.X, cxpt2.Y)
                ComponentMath.OrderLine(pt45, pt67)
                listline.Add(LayerObjectClass.ConstructGraphy(pt45, pt67))
            ElseIf lineCx.Direction.IsParallelVector(CxXYZ.BasisY, 0.025) OrElse lineCx.Direction.IsParallelVector(CxXYZ.BasisY * -1, 0.025) Then
                cxpt1 = item.GetExtendXyz(lineCx.Direction, height / 2 + 150)
                cxpt2 = item.GetExtendXyz(lineCx.Direction * (-1), height / 2 + 150)
                Dim pt45 As New PointDouble(cxpt1.X, cxpt1.Y)
                Dim pt67 As New PointDouble(cxpt2.X, cxpt2.Y)
                ComponentMath.OrderLine(pt45, pt67)
                listline.Add(LayerObjectClass.ConstructGraphy(pt67, pt45))
            Else
                ' Skewed cuts extend half the box diagonal each way, e.g. a 300 by 400 box gives
                ' 250 on each side.
                cxpt1 = item.GetExtendXyz(lineCx.Direction, bb / 2)
                cxpt2 = item.GetExtendXyz(lineCx.Direction * (-1), bb / 2)
                Dim pt45 As New PointDouble(cxpt1.X, cxpt1.Y)
                Dim pt67 As New PointDouble(cxpt2.X, cxpt2.Y)
                ComponentMath.OrderLine(pt45, pt67)
                listline.Add(LayerObjectClass.ConstructGraphy(pt67, pt45))
            End If
        Next

        Return listline
    End Function

    Public Overrides Sub ShowComponent(ByVal pCbase As CxTool.CxToolElement)
        ' Displays the element in selection mode, then sets the selection to the id held on CBase.
        RevitLib.RevitClass.ShowElem(commandData.Application.ActiveUIDocument, pCbase.Elem, RevitLib.RevitClass.ElemDisplayType.Select)
        RevitLib.RevitVersionClass.SetSelectElemId(commandData.Application.ActiveUIDocument, New ElementId(pCbase.CBase.Id))
    End Sub

    Public Overrides Sub ComponentCalc(ByVal pCbase As CxTool.CxToolElement, ByVal onlyArrangeTool As Boolean)
        ' DoFunc is queued through the command manager with onlyArrangeTool as its only argument.
        RevitLib.RevitCommandManager.SendCommand(AddressOf Me.DoFunc, New Object() {onlyArrangeTool})
    End Sub

    ''' <summary>
    ''' Runs the rebar calculation for pSymbol's element alone; args(0) carries the onlyArrangeTool
    ''' flag from ComponentCalc.
    ''' </summary>
    Public Sub DoFunc(ByVal app As UIApplication, ByVal args() As Object)
        Dim rvtDoc As Document = PubModule.m_doc
        Dim calParam As CalParamManager = Calparammanager.Create(rvtDoc)
        ' Without rebar parameters for the document, nothing is calculated and nothing is
        ' reported.
        If calParam.RvtRebarParam Is Nothing Then
            Return
        End If

        Dim rebarCalc As New RebarCalcClass(calParam)
        ' A tool-only arrangement turns standard calculation off; otherwise it stays on.
        rebarCalc.BoolStandardCalc = Not CBool(args(0))
        Dim listRvt As New List(Of Element)

        listRvt.Add(pSymbol.cbase.CusElement.Elem)
        rebarCalc.SingleCalcByItem(listRvt, False, True)
    End Sub

End Class
