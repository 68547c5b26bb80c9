' Finds the straight and arc edges of a floor board, and the girders under a board whose ends
' meet. GetBoardBottomEdge merges the board's edge loops into one flat collection of Line and Arc
' segments. GetBoardGirderEndCrossGirder filters candidate girders in two steps: first by an
' elevation test against the board, then by plan overlap with the board's bottom area. It then
' groups the remaining girders by shared line endpoints. That method reads the document and
' application from PubModule, so those must be set before it is called.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib

Partial Public Class BoardClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Each edge loop first becomes its own sub-collection, and the sub-collections are then
    ''' merged, so loop boundaries are lost. A Nothing or empty edge array gives an empty
    ''' collection, not Nothing.
    ''' </summary>
    Public Shared Function GetBoardBottomEdge(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, boardElem As Autodesk.Revit.DB.Element) As Collection
        Dim colArr As CurveArrArray = GetBoardEdgeArray(doc, app, boardElem)

        Dim Col As New Collection

        If colArr IsNot Nothing AndAlso colArr.Size > 0 Then
            For i As Integer = 0 To colArr.Size - 1
                Dim cola As New Collection
                Dim arrCrv As CurveArray = colArr.Item(i)

                For Each crv As Autodesk.Revit.DB.Curve In arrCrv

                    ' Only Line and Arc curves are kept; any other curve type in a loop is
                    ' dropped.
                    If TypeOf (crv) Is Autodesk.Revit.DB.Line Then
                        Dim line As Autodesk.Revit.DB.Line = crv
                        cola.Add(line)
                    ElseIf TypeOf (crv) Is Autodesk.Revit.DB.Arc Then
                        Dim arc As Autodesk.Revit.DB.Arc = crv
                        cola.Add(arc)
                    End If

                Next
                Col.Add(cola)
            Next

        End If

        Dim newCol As New Collection
        If Col IsNot Nothing And Col.Count > 0 Then
            For Each cola As Collection In Col
                ' A loop that held no lines or arcs adds nothing.
                If cola Is Nothing OrElse cola.Count = 0 Then
                    Continue For
                End If
                For Each curve As Object In cola
                    newCol.Add(curve)
                Next


            Next

        End If

        Return newCol
    End Function


    ''' <summary>
    ''' 板与板底的梁相交的梁集
    ''' </summary>
    Public Function GetBoardGirderEndCrossGirder(board As Autodesk.Revit.DB.Element, colCrossGirder As Collection) As Collection

        ' Returning Nothing here is the same result as having too few overlapping girders.
        If colCrossGirder Is Nothing Then
            Return Nothing
        End If

        Dim boardAbsoluteUDLeftUpHei As Double = 0
        Dim boardAbsoluteUDRightDownHei As Double = 0

        ' The board heights come back through ByRef arguments and are fetched once for every
        ' girder.
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, board, boardAbsoluteUDLeftUpHei, boardAbsoluteUDRightDownHei)

        Dim boardGraphy As GraphicsBlock =
                BaseGraphy.GetBoardBottomAreaObj(board)

        Dim colIsOverBoardCrossGirder = New Collection

        For Each elemGirder As Autodesk.Revit.DB.Element In colCrossGirder

            Dim girderAbsoluteUDLeftUpHei As Double = 0
            Dim girderAbsoluteUDRightDownHei As Double = 0

            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, elemGirder,
                                        girderAbsoluteUDRightDownHei, girderAbsoluteUDLeftUpHei)
            ' Assigning a Double to an Integer rounds to the nearest whole number, ties to even.
            ' For example, 2999.6 and 3000.4 both become 3000, so IsCross ignores fractional
            ' height differences.
            Dim intBoardAbsoluteUDLeftUpHei As Integer = boardAbsoluteUDLeftUpHei
            Dim intBoardAbsoluteUDRightDownHei As Integer = boardAbsoluteUDRightDownHei
            Dim intGirderAbsoluteUDLeftUpHei As Integer = girderAbsoluteUDLeftUpHei
            Dim intGirderAbsoluteUDRightDownHei As Integer = girderAbsoluteUDRightDownHei
            Dim ISCrossTypeKind As Integer = 0
            If BaseGraphy.IsCross(intBoardAbsoluteUDLeftUpHei, intBoardAbsoluteUDRightDownHei, intGirderAbsoluteUDLeftUpHei, intGirderAbsoluteUDRightDownHei, ISCrossTypeKind) = True Then
                ' The plan overlap is built only for girders that pass the elevation test.
                Dim girderGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elemGirder)

                If GraphicsMathLib.OverlayClass.IsOverGraphy1(boardGraphy, girderGraphy) Then
                    colIsOverBoardCrossGirder.Add(elemGirder)
                End If
            End If
        Next


        ' Joints need at least two girders, so zero or one overlapping girder returns Nothing
        ' instead of an empty collection.
        If colIsOverBoardCrossGirder.Count <= 1 Then
            Return Nothing
        End If


        Dim colEndIsCross As New Collection()

        ' Every ordered pair is checked, so a joint between A and B is listed under A's key and
        ' also under B's key.
        For Each elem1 As Autodesk.Revit.DB.Element In colIsOverBoardCrossGirder
            Dim obj1 As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, elem1)


            ' A girder with no line graphic is never matched, either here or as elem2.
            If obj1 IsNot Nothing Then

                Dim obj1BegPoint As New PointDouble
                Dim obj1EndPoint As New PointDouble
                obj1.GetBegEndPoint(obj1BegPoint, obj1EndPoint)

                Dim colAreaPointProj As New Collection()


                For Each elem2 As Autodesk.Revit.DB.Element In colIsOverBoardCrossGirder

                    ' Comparing Ids keeps a girder from matching itself.
                    If elem2.Id.IntegerValue <> elem1.Id.IntegerValue Then

                        Dim obj2 As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, elem2)

                        If obj2 IsNot Nothing Then
                            Dim obj2BegPoint As New PointDouble
                            Dim obj2EndPoint As New PointDouble
                            obj2.GetBegEndPoint(obj2BegPoint, obj2EndPoint)


                            ' All four end pairings are tested, so the direction of either
                            ' girder's line does not matter.
                            If ComponentMath.IsSamePoint(obj1BegPoint, obj2BegPoint) OrElse _
                                ComponentMath.IsSamePoint(obj1BegPoint, obj2EndPoint) OrElse _
                                ComponentMath.IsSamePoint(obj1EndPoint, obj2BegPoint) OrElse _
                                ComponentMath.IsSamePoint(obj1EndPoint, obj2EndPoint) Then

                                colAreaPointProj.Add(elem2)
                            End If


                        End If

                    End If


                Next


                If colAreaPointProj.Count > 0 Then
                    ' The key is elem1's Id converted to a string, and girders with no joined
                    ' neighbour get no entry. For girders A, B and C where only A meets B, the
                    ' result holds A→{B} and B→{A}.
                    colEndIsCross.Add(colAreaPointProj, elem1.Id.IntegerValue)
                End If


            End If


        Next

        ' This can be an empty collection when no two girders share an endpoint.
        Return colEndIsCross

    End Function


End Class
