' Works out how poles relate to a slab-like element and which host elements count as flat boards.
' GetFloorGroudPoleLen asks GetLDMRelationPole for the poles in colCrossPole that meet the current
' element by height and overlap CurGraphy in plan. It then sums the length of each pole outline
' that lies outside AreaObj and records each pole's heights and id for later 3D checks.
' IsStanderBoard gathers the downward faces and their area for any element. It reports True only
' for a floor, ceiling or roof that has a single planar bottom face or yields no solids, and
' GetWMXs returns a board factor that defaults to 1.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib.ArchitectureModel
Imports CadLib.CADCommon
Imports CadLib.DrawTool
Imports CadLib.Element
Imports CadLib.Layout
Imports CadLib.MEP
Imports CadLib.StructureModel
Imports ElevationLib
Imports utl = Autodesk.Revit.DB.UnitUtils


Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function GetFloorGroudPoleLen(colCrossPole As Collection, _
                                     curElem As Element,
                                     ByVal AreaObj As CadLib.GraphicsBlock,
                                     ByRef poleObjs() As CadLib.GraphicsBlock,
                                     ByRef colPoleParam As Collection, ByRef col3DCheckId As Collection) As Double
        Dim rtnLen As Double = 0
        ' Only poles already filtered by height and plan overlap are measured. An empty result
        ' returns 0 before colPoleParam is replaced, so the caller's collection is then left as it
        ' was.
        Dim listCrossPole As List(Of Element) = GetLDMRelationPole(colCrossPole, curElem)
        If listCrossPole Is Nothing OrElse listCrossPole.Count = 0 Then Return 0

        colPoleParam = New Collection
        For Each tElem As Element In listCrossPole
            Dim tupHei As Integer = 0
            Dim tdownHei As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(
        m_doc, tElem, tupHei, tdownHei)
            Dim tObj As CadLib.GraphicsBlock = Nothing
            MemoryProperDataClass.GetComponentAreaGraphy(m_doc,
                                                     m_app,
                                                     tElem, tObj)
            ' Poles with no outline, with zero area, or lying wholly inside AreaObj add no length
            ' and get no parameter record.
            If tObj Is Nothing Then Continue For
            If tObj.CalcArea <= 0 Then Continue For
            If GraphicsMathLib.LayerObjectClass.IsFullContain(AreaObj, tObj) Then Continue For

            Dim pObjs() As CadLib.GraphicsBlock = Nothing
            ' pObjs receives the pieces of the pole outline that do not overlap AreaObj, and the
            ' method sums their lengths.
            GraphicsMathLib.OverlayClass.GetNotOverObj1Line1(GraphicsMathLib.PubModule.CadObj, tObj, AreaObj, pObjs)

            If pObjs IsNot Nothing Then
                For tii As Int32 = 0 To pObjs.Length - 1
                    rtnLen += pObjs(tii).CalcLen
                    ' col3DCheckId is keyed by the id string, so a pole is added only once even
                    ' when several pieces are found. The collection must already exist when this
                    ' method is called.
                    If Not col3DCheckId.Contains(tElem.Id.IntegerValue.ToString) Then
                        col3DCheckId.Add(tElem.Id.IntegerValue, tElem.Id.IntegerValue.ToString)
                    End If
                Next
                ' poleObjs grows by one slot for each pole that produced pieces, for example from
                ' Nothing to length 1, then to 2. Each slot holds the whole pole outline, not the
                ' pieces.
                If poleObjs Is Nothing Then
                    ReDim poleObjs(0)
                Else
                    ReDim Preserve poleObjs(poleObjs.Length)
                End If
                poleObjs(poleObjs.Length - 1) = tObj
            End If
            ' Every pole that passes the filters above gets a record, including poles for which no
            ' pieces were returned.
            Dim tparam As New CptLib.OverObjClass
            tparam.obj = tObj
            tparam.upHeight = tupHei
            tparam.downHeight = tdownHei
            tparam.id = tElem.Id.IntegerValue
            colPoleParam.Add(tparam)
        Next
        Return rtnLen
    End Function

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
     Public Function GetLDMRelationPole(colCrossPole As Collection, _
                                     curElem As Element) As List(Of Element)
        Dim rtnList As New List(Of Element)
        ' Nothing or an empty collection gives an empty list, never Nothing.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return rtnList
        End If
        Dim curElemMaohao As Integer = 0
        Dim curElemMaodi As Integer = 0
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curElem, curElemMaohao, curElemMaodi)
        For Each poleElem As Element In colCrossPole
            Dim upHeight As Integer = 0
            Dim downHeight As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, poleElem, upHeight, downHeight)
            ' A pole qualifies when its height range crosses the board's range with zero
            ' tolerance, or when its bottom sits within 2 of the board's top height. For example,
            ' a board top of 3000 and a pole bottom of 3001 differ by 1, so the pole passes.
            If CadLib.ArchitectureModel.BaseGraphy.IsCross(curElemMaohao, _
                                                           curElemMaodi, _
                                                           upHeight, _
                                                           downHeight, _
                                                           0) _
               OrElse Math.Abs(downHeight - curElemMaohao) < 2 Then
                ' Poles whose top is below the board top are dropped. A pole from 0 to 2950 under
                ' a board topped at 3000 is excluded even though the ranges cross.
                If upHeight < curElemMaohao Then Continue For
                Dim tGraghy As CadLib.GraphicsBlock = Nothing
                ' The outline test uses the class member CurGraphy, not curElem's own outline, and
                ' the outline lookup must succeed first.
                If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleElem, tGraghy) AndAlso
                                   GraphicsMathLib.OverlayClass.IsOverGraphy(CurGraphy, tGraghy) Then
                    rtnList.Add(poleElem)
                End If
            End If
        Next
        Return rtnList
    End Function
    '判断平板的规则
    '1 构件边限定范围内的所有上表面边的对应的下表面边全部都成直线段
    ' 即构件的底面在俯视视角下无曲线

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
     Private Function GetWMXs(elem As Element) As Double
        Dim rtnValue As Double = 1
        ' A missing element yields the neutral factor 1. Otherwise the value comes from
        ' BoardClass.GetBoardXS with its flag set to False.
        If elem Is Nothing Then Return rtnValue
        rtnValue = BoardClass.GetBoardXS(m_doc, m_app, elem, False)
        Return rtnValue
    End Function
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
     Private Function IsStanderBoard(elem As Element, ByRef bottonArea As Double, ByRef listBottomFace As List(Of Autodesk.Revit.DB.Face)) As Object
        If (TypeOf (elem) Is Autodesk.Revit.DB.Floor) OrElse _
             (TypeOf (elem) Is Autodesk.Revit.DB.Ceiling) OrElse _
             (TypeOf (elem) Is Autodesk.Revit.DB.RoofBase) Then
            ' The result is a Boolean boxed as Object. For floors, ceilings and roofs, the bottom
            ' faces come from the host-object helper and replace listBottomFace.
            listBottomFace = CalcGeometry3D.GetHostObjectBottomListFace(elem)
            Dim vDetailLev As ViewDetailLevel = ViewDetailLevel.Fine
            ' ''Get all the solids in the current view
            Dim listSolid() As Solid = Nothing
            listSolid = CalcGeometry3D.GetSolids(elem, False, vDetailLev)
            ' If no solids are found, the element counts as standard, and the method returns
            ' before any bottom area is added.
            If listSolid Is Nothing OrElse listSolid.Length = 0 Then
                Return True
            End If
            Dim unionSolid As Solid = CadLib.DrawTool.Intersect.GetUnionSolid(listSolid)

            Dim listEdges As New Dictionary(Of Integer, Autodesk.Revit.DB.Edge)
            For Each preFace As Autodesk.Revit.DB.Face In listBottomFace
                ' Area is added to bottonArea rather than assigned, so callers must pass in zero.
                ' A 2 square foot face adds 185806.08.
                bottonArea += preFace.Area * 304.8 * 304.8
                If preFace.EdgeLoops.Size > 0 Then
                    For Each preEdge As Autodesk.Revit.DB.Edge In preFace.EdgeLoops.Item(0)
                        If Not listEdges.ContainsKey(preEdge.GetHashCode) Then
                            listEdges.Add(preEdge.GetHashCode, preEdge)
                        End If
                    Next
                End If
            Next
            CalcGeometry3D.GetHostObjectTopListFace(elem)
            ' Standard means exactly one bottom face, and that face is planar. A split or curved
            ' underside gives False.
            If listBottomFace.Count > 1 OrElse Not TypeOf (listBottomFace.Item(0)) Is PlanarFace Then
                Return False
            Else
                Return True
            End If
        Else
            Dim tsolid As Solid
            ' Other element types never count as standard, and this branch only fills in the
            ' bottom faces and area. listBottomFace must already exist because faces are added to
            ' it.
            tsolid = CadLib.DrawTool.Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
            If tsolid Is Nothing Then Return False
            For Each eface As Autodesk.Revit.DB.Face In tsolid.Faces
                ' The normal is sampled at the face's mid-parameter point. A Z component within
                ' PRECISION of -1 marks a face that points straight down.
                If Math.Abs(eface.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    listBottomFace.Add(eface)
                    ' 304.8 mm per foot gives square millimetres here.
                    bottonArea += eface.Area * 304.8 * 304.8
                ElseIf Math.Abs(eface.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                End If
            Next
            Return False
        End If
    End Function

End Class
