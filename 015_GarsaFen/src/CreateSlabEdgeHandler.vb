' Creates Revit slab edges that join two floor boards at different levels, run as an external
' event handler whose public fields are filled in before the event is raised. Execute calls
' CreateSlabEdge. It first deletes slab edges already tagged with both board ids, then uses
' ConnectionMode to choose which faces carry the step: top-face edges, bottom-face edges or both.
' Those edges are the ones lying over the other board's area. The GetSlabEdgeType helpers find or
' create a SlabEdgeType whose profile symbol has matching dimensions. Each new edge then gets
' storage recording its edge endpoints, both board ids and its host, which the deletion step reads
' back on the next run.
Imports CadLib
Imports FuncIxreVik
Imports GraphicsMathLib
Imports Graphics2DLib
Imports RevitCXConversionLib
Imports RevitDevHelper
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports RevitTranCxSolid

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.IO

Imports System.Reflection
Imports Microsoft.VisualBasic
Imports Newtonsoft.Json

Public Class CreateSlabEdgeHandler
    Implements IExternalEventHandler

    ''' <summary>
    ''' The two boards to join. Their floor ids tag created edges and select old edges for deletion,
    ''' and either being Nothing makes the Dock functions return Nothing.
    ''' </summary>
    Public boardInfo1 As BoardInfo
    Public boardInfo2 As BoardInfo
    ''' <summary>
    ''' Chooses which Dock function CreateSlabEdge runs. None deletes nothing and creates nothing.
    ''' </summary>
    Public mode As ConnectionMode
    ''' <summary>
    ''' Top profile sizes in Revit internal units. A topExtendLen of 0 skips the BottomEqual path
    ''' entirely.
    ''' </summary>
    Public topExtendLen As Double
    Public topHeight As Double
    ''' <summary>
    ''' Angle in radians, since the triangular profile passes it to Math.Tan. A value of 0 skips
    ''' both the TopEqual and UnEqual paths.
    ''' </summary>
    Public ang As Double
    ''' <summary>
    ''' Bottom profile sizes. A bottomExtendLen of 0 selects the triangular profile family instead
    ''' of the extended one.
    ''' </summary>
    Public bottomExtendLen As Double
    Public bottomHeight As Double

    ''' <summary>
    ''' Serves three roles: it picks the message in Execute, it is the name prefix for new slab edge
    ''' types, and it is the entity name used when tagging edges.
    ''' </summary>
    Public funName As String = "筏板连接体"
    Public sef As SlabEdgeForm

    ''' <summary>
    ''' Runs when the external event fires. The completion message appears only if at least one id
    ''' was returned and funName is one of the two known values.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document
        Dim uiDoc As UIDocument = app.ActiveUIDocument

        Dim listId As New List(Of ElementId)

        ' listId is passed ByRef, so the UnEqual path can replace it with its own list and Execute
        ' still sees the result.
        CreateSlabEdge(uiDoc, doc, listId)

        If (listId.Count > 0) Then
            If (funName = "升降板连接体") Then
                MessageBox.Show("已生成升降板连接!", "提示")
            End If
            If (funName = "筏板连接体") Then
                MessageBox.Show("已生成筏板连接!", "提示")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses one Transaction object twice. The first commit keeps the deletion of old connectors,
    ''' and the second start wraps creation, which is rolled back on any exception.
    ''' </summary>
    Public Sub CreateSlabEdge(ByVal uiDoc As UIDocument, ByVal doc As Document, ByRef listId As List(Of ElementId))
        Dim createdEdge As SlabEdge = Nothing
        Using ts As New Transaction(doc, "CreateSlabEdge")
            ts.Start()

            If (mode <> ConnectionMode.None) Then
                ' An old connector is any OST_EdgeSlab element whose "连接板" value, split on ';',
                ' holds both floor ids. For example, "1234;5678" matches floors 1234 and 5678 in
                ' either order.
                Dim listEle = (New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_EdgeSlab).ToElements

                Dim listSelEle As New List(Of Element)
                For Each ele As Element In listEle
                    Dim strBoardId = RevitDBOClass.GetPropertyValue(ele, "连接板", doc)
                    ' Slab edges not tagged by this tool return Nothing here and are never
                    ' deleted.
                    If (strBoardId Is Nothing) Then
                        Continue For
                    End If
                    Dim sp = Split(strBoardId, ";")
                    If (sp.Contains(boardInfo1.floor.Id.ToString) AndAlso sp.Contains(boardInfo2.floor.Id.ToString)) Then
                        listSelEle.Add(ele)
                    End If
                Next

                For Each ele As Element In listSelEle
                    doc.Delete(ele.Id)
                Next

            End If

            ' Committing here keeps the deletions even if creation later fails and is rolled back.
            ts.Commit()
            ts.Start()
            Try
                Dim topBottomEa As New EdgeArray
                ' BottomEqual builds on top edges, TopEqual builds on bottom edges, and UnEqual
                ' builds on both.
                Select Case mode
                    Case ConnectionMode.None
                        ' Exiting inside the Using leaves the restarted transaction uncommitted,
                        ' so disposing it rolls back an empty change set. The deletions already
                        ' committed remain.
                        Exit Sub
                    Case ConnectionMode.BottomEqual
                        If (topExtendLen = 0) Then
                            Exit Sub
                        End If
                        Dim elemId As ElementId = CreateSlabEdgeDockBottom(uiDoc, doc, topExtendLen, topHeight)
                        If (elemId IsNot Nothing) Then
                            listId.Add(elemId)
                            Call RevitVersionClass.SetSelectElemId(uiDoc, elemId)

                        End If
                    Case ConnectionMode.TopEqual
                        If (ang = 0) Then
                            Exit Sub
                        End If
                        Dim elemId As ElementId = CreateSlabEdgeDockTop(uiDoc, doc, bottomExtendLen, bottomHeight, ang)
                        If (elemId IsNot Nothing) Then
                            listId.Add(elemId)
                            Call RevitVersionClass.SetSelectElemId(uiDoc, elemId)

                        End If
                    Case ConnectionMode.UnEqual
                        If (ang = 0) Then
                            Exit Sub
                        End If
                        ' The function's own list replaces the caller's list. Nothing comes back
                        ' when either board is unset.
                        listId = CreateSlabEdgeDockTopBottom(uiDoc, doc, topExtendLen, topHeight, bottomExtendLen, bottomHeight, ang)
                        If (listId IsNot Nothing AndAlso listId.Count > 0) Then
                            Call RevitVersionClass.SetSelectElemIds(uiDoc, listId)
                        End If
                End Select

            Catch ex As Exception
                ' Rolls back only the creation step, because the deletions were committed earlier.
                ts.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
                Exit Sub
            End Try
            ts.Commit()

        End Using

    End Sub

    '底面相等
    Private Function CreateSlabEdgeDockBottom(ByVal uiDoc As UIDocument, ByVal doc As Document, ByVal extendLen As Double, ByVal height As Double) As ElementId
        ' The bottoms are level, so the step is on top. The board with the lower or equal upheight
        ' supplies its upward-face edges that lie over the other board's area, and that board
        ' becomes the host.
        If (boardInfo1 Is Nothing OrElse boardInfo2 Is Nothing) Then
            Return Nothing
        End If
        Dim solid1 As Solid = GeometryGraphy.ExtraSolid(boardInfo1.floor)
        Dim solid2 As Solid = GeometryGraphy.ExtraSolid(boardInfo2.floor)
        Dim topEdgeArray As EdgeArray = Nothing
        Dim hostFloor As Element = Nothing
        If (boardInfo1.upheight > boardInfo2.upheight) Then
            topEdgeArray = GetTopOverEdgeArray(solid2, boardInfo1.boardAreaGraphy)
            hostFloor = boardInfo2.floor
        Else
            topEdgeArray = GetTopOverEdgeArray(solid1, boardInfo2.boardAreaGraphy)
            hostFloor = boardInfo1.floor
        End If
        Dim refArray As New ReferenceArray
        For Each ed As Edge In topEdgeArray
            refArray.Append(ed.Reference)
        Next

        ' Reuses or creates a type with this extend length and height under the "底平筏板高低差" profile
        ' family.
        Dim slabEdeType = GetSlabEdgeTypeBySizeForBottomEqual(doc, extendLen, height, "底平筏板高低差")
        Dim createdEdge As SlabEdge = Nothing

        Try
            ' Makes one slab edge per reference, and createdEdge keeps only the last one. An
            ' exception ends the loop, but the edges made before it stay in the transaction.
            For Each refer As Reference In refArray
                createdEdge = doc.Create.NewSlabEdge(slabEdeType, refer)
            Next
        Catch ex As Exception
        End Try

        If (createdEdge IsNot Nothing) Then
            If (hostFloor IsNot Nothing) Then
                ' Tags only the last created edge. The stored endpoints come from the first edge
                ' in topEdgeArray.
                AddEdgeHostExtensibleStorage(doc, boardInfo1.floor, boardInfo2.floor, createdEdge, topEdgeArray, hostFloor.Id)

            End If

            Return createdEdge.Id
        End If
        Return Nothing


    End Function
    '顶面相等，创建连接体
    Private Function CreateSlabEdgeDockTop(ByVal uiDoc As UIDocument, ByVal doc As Document, ByVal extendLen As Double, ByVal height As Double, ByVal ang As Double) As ElementId
        ' The tops are level, so the step is underneath. The board with the greater downheight
        ' supplies its downward-face edges over the other board's area and is the host.
        If (boardInfo1 Is Nothing OrElse boardInfo2 Is Nothing) Then
            Return Nothing
        End If
        Dim solid1 As Solid = GeometryGraphy.ExtraSolid(boardInfo1.floor)
        Dim solid2 As Solid = GeometryGraphy.ExtraSolid(boardInfo2.floor)
        Dim bottomEdgeArray As EdgeArray = Nothing
        Dim hostFloor As Element = Nothing
        If (boardInfo1.downheight > boardInfo2.downheight) Then
            bottomEdgeArray = GetBottomOverEdgeArray(solid1, boardInfo2.boardAreaGraphy)
            hostFloor = boardInfo1.floor
        Else
            bottomEdgeArray = GetBottomOverEdgeArray(solid2, boardInfo1.boardAreaGraphy)
            hostFloor = boardInfo2.floor
        End If
        Dim refArray As New ReferenceArray
        For Each ed As Edge In bottomEdgeArray
            refArray.Append(ed.Reference)
        Next

        Dim slabEdeType As SlabEdgeType = Nothing
        ' An extendLen of 0 selects the triangular "筏板三角形连接体" family. Any other value selects the
        ' extended "顶平筏板高低差" family.
        If (extendLen = 0) Then
            slabEdeType = GetSlabEdgeTypeBySizeForTopEqual(doc, extendLen, ang, height, "筏板三角形连接体")

        Else
            slabEdeType = GetSlabEdgeTypeBySizeForTopEqual(doc, extendLen, ang, height, "顶平筏板高低差")
        End If

        Dim createdEdge As SlabEdge = Nothing
        Try
            For Each refer As Reference In refArray
                createdEdge = doc.Create.NewSlabEdge(slabEdeType, refer)

                ' Unlike the bottom-equal case, each created edge is tagged inside the loop.
                If (createdEdge IsNot Nothing) Then
                    If (hostFloor IsNot Nothing) Then
                        AddEdgeHostExtensibleStorage(doc, boardInfo1.floor, boardInfo2.floor, createdEdge, bottomEdgeArray, hostFloor.Id)

                    End If
                End If
            Next
        Catch ex As Exception
        End Try

        If (createdEdge IsNot Nothing) Then


            Return createdEdge.Id
        End If
        Return Nothing

    End Function

    '顶面底面不相等
    Private Function CreateSlabEdgeDockTopBottom(ByVal uiDoc As UIDocument, ByVal doc As Document, ByVal extendLen1 As Double, ByVal height1 As Double, ByVal extendLen2 As Double, ByVal height2 As Double, ByVal ang As Double) As List(Of ElementId)
        ' Neither face is level, so both steps are built. Top edges are chosen as in
        ' CreateSlabEdgeDockBottom and bottom edges as in CreateSlabEdgeDockTop, and each set gets
        ' its own profile type and host.
        If (boardInfo1 Is Nothing OrElse boardInfo2 Is Nothing) Then
            Return Nothing
        End If
        Dim solid1 As Solid = GeometryGraphy.ExtraSolid(boardInfo1.floor)
        Dim solid2 As Solid = GeometryGraphy.ExtraSolid(boardInfo2.floor)
        Dim bottomEdgeArray As EdgeArray = Nothing
        Dim topEdgeArray As EdgeArray = Nothing
        Dim hostFloor As Element = Nothing
        Dim hostFloorTop As Element = Nothing

        If (boardInfo1.upheight > boardInfo2.upheight) Then
            topEdgeArray = GetTopOverEdgeArray(solid2, boardInfo1.boardAreaGraphy)
            hostFloorTop = boardInfo2.floor
        Else
            topEdgeArray = GetTopOverEdgeArray(solid1, boardInfo2.boardAreaGraphy)
            hostFloorTop = boardInfo1.floor
        End If

        If (boardInfo1.downheight > boardInfo2.downheight) Then
            bottomEdgeArray = GetBottomOverEdgeArray(solid1, boardInfo2.boardAreaGraphy)
            hostFloor = boardInfo1.floor
        Else
            bottomEdgeArray = GetBottomOverEdgeArray(solid2, boardInfo1.boardAreaGraphy)
            hostFloor = boardInfo2.floor
        End If
        Dim bottomRefArray As New ReferenceArray
        For Each ed As Edge In bottomEdgeArray
            bottomRefArray.Append(ed.Reference)
        Next
        Dim topRefArray As New ReferenceArray
        For Each ed As Edge In topEdgeArray
            topRefArray.Append(ed.Reference)
        Next

        Dim listId As New List(Of ElementId)

        ' A positive extendLen2 selects the extended family. Zero or a negative value falls back
        ' to the triangular family.
        If (extendLen2 > 0) Then
            Dim slabEdeType As SlabEdgeType = Nothing
            slabEdeType = GetSlabEdgeTypeBySizeForTopEqual(doc, extendLen2, ang, height2, "顶平筏板高低差")

            For Each refer As Reference In bottomRefArray
                Dim createdEdge As SlabEdge = Nothing
                ' Each reference is tried on its own, so one failing edge does not stop the rest.
                ' Only successful edges are tagged and added to listId.
                Try
                    createdEdge = doc.Create.NewSlabEdge(slabEdeType, refer)

                    If (createdEdge IsNot Nothing) Then
                        AddEdgeHostExtensibleStorage(doc, boardInfo1.floor, boardInfo2.floor, createdEdge, bottomEdgeArray, hostFloor.Id)
                        listId.Add(createdEdge.Id)
                    End If
                Catch ex As Exception
                End Try

            Next
        Else
            Dim slabEdeType As SlabEdgeType = Nothing
            slabEdeType = GetSlabEdgeTypeBySizeForTopEqual(doc, extendLen2, ang, height2, "筏板三角形连接体")

            For Each refer As Reference In bottomRefArray
                Dim createdEdge As SlabEdge = Nothing
                Try
                    createdEdge = doc.Create.NewSlabEdge(slabEdeType, refer)

                    If (createdEdge IsNot Nothing) Then
                        AddEdgeHostExtensibleStorage(doc, boardInfo1.floor, boardInfo2.floor, createdEdge, bottomEdgeArray, hostFloor.Id)
                        listId.Add(createdEdge.Id)
                    End If
                Catch ex As Exception
                End Try
            Next

        End If

        ' Top connectors are added only when extendLen1 is positive, and the top has no triangular
        ' fallback.
        If (extendLen1 > 0) Then
            Dim slabEdeType As SlabEdgeType = Nothing
            slabEdeType = GetSlabEdgeTypeBySizeForBottomEqual(doc, extendLen1, height1, "底平筏板高低差")


            For Each refer As Reference In topRefArray
                Dim createdEdge As SlabEdge = Nothing
                Try
                    createdEdge = doc.Create.NewSlabEdge(slabEdeType, refer)

                    If (createdEdge IsNot Nothing) Then
                        ' Top edges are tagged with hostFloorTop, which can be a different board
                        ' from the bottom host.
                        AddEdgeHostExtensibleStorage(doc, boardInfo1.floor, boardInfo2.floor, createdEdge, topEdgeArray, hostFloorTop.Id)
                        listId.Add(createdEdge.Id)
                    End If

                Catch ex As Exception
                End Try

            Next
        End If

        Return listId
    End Function
    ''' <summary>
    ''' Collects edges of the solid's upward planar faces, where the normal's Z at face UV (0.5,
    ''' 0.5) is within 0.001 of 1, that OverlayClass reports as lying over areaGraphy. Each edge is
    ''' wrapped in a GraphicsBlock first. Curves other than Line or Arc leave the collection empty
    ''' and are skipped whenever no block results.
    ''' </summary>
    Private Function GetTopOverEdgeArray(ByVal s As Solid, ByVal areaGraphy As GraphicsBlock) As EdgeArray
        Dim ea As New EdgeArray
        For Each f As Face In s.Faces
            If (TypeOf (f) Is PlanarFace) Then
                If (Math.Abs((TryCast(f, PlanarFace)).ComputeNormal(New UV(0.5, 0.5)).Z - 1.0) < 0.001) Then
                    For Each edgeArr As EdgeArray In f.EdgeLoops
                        For Each ed As Edge In edgeArr
                            Dim colLine As Collection = New Collection()
                            If (TypeOf ed.AsCurve Is Line) Then
                                colLine.Add((TryCast(ed.AsCurve, Line)), Nothing, Nothing, Nothing)
                            ElseIf (TypeOf ed.AsCurve Is Arc) Then
                                colLine.Add((TryCast(ed.AsCurve, Arc)), Nothing, Nothing, Nothing)
                            End If
                            Dim graphy As GraphicsBlock = Nothing
                            Graphics2D.GetGraphyByObjCol(colLine, graphy)
                            If (graphy Is Nothing) Then
                                Continue For
                            End If
                            Dim isOver As Boolean = OverlayClass.IsLineOverAreaGraphy(graphy, areaGraphy)
                            If (isOver) Then
                                ea.Append(ed)
                            Else
                                Continue For
                            End If
                        Next
                    Next

                End If
            End If
        Next
        Return ea
    End Function
    ''' <summary>
    ''' Downward-face counterpart of GetTopOverEdgeArray. Z + 1 must be within 0.001 of zero, so Z =
    ''' -0.9995 passes and Z = -0.99 does not.
    ''' </summary>
    Private Function GetBottomOverEdgeArray(ByVal s As Solid, ByVal areaGraphy As GraphicsBlock) As EdgeArray
        Dim ea As New EdgeArray
        For Each f As Face In s.Faces
            If (TypeOf (f) Is PlanarFace) Then
                If (Math.Abs((TryCast(f, PlanarFace)).ComputeNormal(New UV(0.5, 0.5)).Z + 1.0) < 0.001) Then
                    For Each edgeArr As EdgeArray In f.EdgeLoops
                        For Each ed As Edge In edgeArr
                            Dim colLine As Collection = New Collection()
                            If (TypeOf ed.AsCurve Is Line) Then
                                colLine.Add((TryCast(ed.AsCurve, Line)), Nothing, Nothing, Nothing)
                            ElseIf (TypeOf ed.AsCurve Is Arc) Then
                                colLine.Add((TryCast(ed.AsCurve, Arc)), Nothing, Nothing, Nothing)
                            End If
                            Dim graphy As GraphicsBlock = Nothing
                            Graphics2D.GetGraphyByObjCol(colLine, graphy)
                            If (graphy Is Nothing) Then
                                Continue For
                            End If
                            Dim isOver As Boolean = OverlayClass.IsLineOverAreaGraphy(graphy, areaGraphy)
                            If (isOver) Then
                                ea.Append(ed)
                            Else
                                Continue For
                            End If
                        Next
                    Next

                End If
            End If
        Next
        Return ea
    End Function
    '获取底面相等的筏板连接体
    Private Function GetSlabEdgeTypeBySizeForBottomEqual(ByVal doc As Document, ByVal extendLen As Double, ByVal height As Double, ByVal typeName As String) As SlabEdgeType
        ' This transaction is never started, so the duplication and parameter edits run inside the
        ' caller's open transaction.
        Using ts As New Transaction(doc, "CreateSlabEdge")
            Dim fic As New FilteredElementCollector(doc)
            Dim listEleType = fic.OfClass(GetType(SlabEdgeType)).ToElements

            Dim targetType As SlabEdgeType = Nothing
            '查找是否有相同的类型
            For Each ele As SlabEdgeType In listEleType
                ' This built-in parameter holds the id of the type's profile FamilySymbol. Types
                ' without it, or whose symbol is not of family typeName, are skipped.
                Dim p = ele.Parameter(CType(-1012837, BuiltInParameter))
                If (p Is Nothing) Then
                    Continue For
                End If

                Dim targetSymbol As FamilySymbol = doc.GetElement(p.AsElementId)
                If (targetSymbol Is Nothing) Then
                    Continue For
                End If

                If (targetSymbol.Family.Name <> typeName) Then
                    Continue For
                End If


                Dim extendLenTar As Double = RevitVersionClass.GetElemParameter(targetSymbol, "外扩长").AsDouble


                Dim heightTag As Double = RevitVersionClass.GetElemParameter(targetSymbol, "筏板高低差").AsDouble
                ' A type matches when its symbol's "外扩长" and "筏板高低差" both equal the requested
                ' values within 0.001 internal units.
                If (Math.Abs(extendLen - extendLenTar) < 0.001 AndAlso Math.Abs(heightTag - height) < 0.001) Then
                    targetType = ele
                    Exit For
                End If
            Next
            If (targetType Is Nothing) Then
                Dim extendName As String = funName
                ' Finds the first unused numeric suffix. With "筏板连接体1" and "筏板连接体2" present and
                ' funName "筏板连接体", the new name is "筏板连接体3".
                For j As Integer = 1 To Integer.MaxValue
                    Dim bExistName As Boolean = False
                    For i As Integer = 0 To listEleType.Count - 1
                        If (listEleType(i).Name = extendName & j.ToString) Then
                            bExistName = True
                            Exit For
                        End If
                    Next
                    If (bExistName = False) Then
                        extendName = extendName & j.ToString
                        Exit For
                    End If
                Next
                '创建类型
                targetType = CType(listEleType(0), SlabEdgeType).Duplicate(extendName)


                Dim listFamilySymbol = (New FilteredElementCollector(doc)).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_ProfileFamilies).ToElements

                Dim targetFamilySymbol As FamilySymbol = Nothing
                For Each ele In listFamilySymbol

                    If (CType(ele, FamilySymbol).Family.Name = typeName) Then
                        targetFamilySymbol = ele
                        Exit For
                    End If
                Next

                ' Duplicates the first symbol of family typeName and names it typeName plus the
                ' profile symbol count. With 12 profile symbols, the suffix is 12, and symbols
                ' used by other types stay unchanged.
                targetFamilySymbol = targetFamilySymbol.Duplicate(typeName & listFamilySymbol.Count.ToString)

                ' A parameter is written only if it exists and is writable. Otherwise the
                ' duplicate keeps the template's value.
                Dim para As Parameter = RevitVersionClass.GetElemParameter(targetFamilySymbol, "外扩长")
                If (para IsNot Nothing) Then
                    If (para.IsReadOnly = False) Then
                        para.Set(extendLen)
                    End If
                End If
                Dim para1 As Parameter = RevitVersionClass.GetElemParameter(targetFamilySymbol, "筏板高低差")
                If (para1 IsNot Nothing) Then
                    If (para1.IsReadOnly = False) Then
                        para1.Set(height)
                    End If
                End If
                ' Points the new type at the new profile symbol, which is the link the matching
                ' loop reads on later calls.
                Dim relationPara = targetType.Parameter(CType(-1012837, BuiltInParameter))
                If (relationPara IsNot Nothing) Then
                    If (relationPara.IsReadOnly = False) Then
                        relationPara.Set(targetFamilySymbol.Id)
                    End If
                End If
            End If
            Return targetType

        End Using
    End Function
    '获取顶面面相等的筏板连接体
    Private Function GetSlabEdgeTypeBySizeForTopEqual(ByVal doc As Document, ByVal extendLen As Double, ByVal ang As Double, ByVal height As Double, ByVal typeName As String) As SlabEdgeType
        ' Follows the same find-or-create scheme as the bottom-equal version, with two profile
        ' layouts. For extendLen 0, the triangular family is matched on "H" and "角度". Otherwise
        ' the match uses "底边外扩长", "筏板高低差" and "角度".
        Using ts As New Transaction(doc, "CreateSlabEdge")
            Dim fic As New FilteredElementCollector(doc)
            Dim listEleType = fic.OfClass(GetType(SlabEdgeType)).ToElements

            Dim targetType As SlabEdgeType = Nothing
            '查找是否有相同的类型
            For Each ele As SlabEdgeType In listEleType
                Dim p = ele.Parameter(CType(-1012837, BuiltInParameter))
                If (p Is Nothing) Then
                    Continue For
                End If

                Dim targetSymbol As FamilySymbol = doc.GetElement(p.AsElementId)
                If (targetSymbol Is Nothing) Then
                    Continue For
                End If
                If (targetSymbol.Family.Name <> typeName) Then
                    Continue For
                End If

                If (extendLen = 0) Then

                    Dim bSymbol As Double = RevitVersionClass.GetElemParameter(targetSymbol, "B").AsDouble
                    Dim hTar As Double = RevitVersionClass.GetElemParameter(targetSymbol, "H").AsDouble
                    Dim angTar As Double = RevitVersionClass.GetElemParameter(targetSymbol, "角度").AsDouble
                    ' In the triangular case, the symbol's "H" is compared with height and "角度"
                    ' with ang, both within 0.001.
                    If (Math.Abs(hTar - height) < 0.001) AndAlso (Math.Abs(angTar - ang) < 0.001) Then
                        targetType = ele
                        Exit For
                    End If
                Else
                    Dim extendLenTar As Double = RevitVersionClass.GetElemParameter(targetSymbol, "底边外扩长").AsDouble
                    Dim heightTag As Double = RevitVersionClass.GetElemParameter(targetSymbol, "筏板高低差").AsDouble
                    Dim angTag As Double = RevitVersionClass.GetElemParameter(targetSymbol, "角度").AsDouble
                    If (Math.Abs(extendLen - extendLenTar) < 0.001 AndAlso Math.Abs(heightTag - height) < 0.001 AndAlso Math.Abs(angTag - ang) < 0.001) Then
                        targetType = ele
                        Exit For
                    End If
                End If
            Next
            If (targetType Is Nothing) Then
                Dim extendName As String = funName
                For j As Integer = 1 To Integer.MaxValue
                    Dim bExistName As Boolean = False
                    For i As Integer = 0 To listEleType.Count - 1
                        If (listEleType(i).Name = extendName & j.ToString) Then
                            bExistName = True
                            Exit For
                        End If
                    Next
                    If (bExistName = False) Then
                        extendName = extendName & j.ToString
                        Exit For
                    End If
                Next
                '创建类型
                targetType = CType(listEleType(0), SlabEdgeType).Duplicate(extendName)


                Dim listFamilySymbol = (New FilteredElementCollector(doc)).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_ProfileFamilies).ToElements

                Dim targetFamilySymbol As FamilySymbol = Nothing
                For Each ele In listFamilySymbol
                    ' Reuses a symbol already named typeName plus the current count instead of
                    ' duplicating again. If several match, the last one wins.
                    If (ele.Name = typeName & listFamilySymbol.Count.ToString) Then
                        targetFamilySymbol = ele
                    End If
                Next

                If (targetFamilySymbol Is Nothing) Then
                    For Each ele In listFamilySymbol

                        If (CType(ele, FamilySymbol).Family.Name = typeName) Then
                            targetFamilySymbol = ele
                            Exit For
                        End If
                    Next

                    targetFamilySymbol = targetFamilySymbol.Duplicate(typeName & listFamilySymbol.Count.ToString)
                End If


                If (extendLen = 0) Then
                    Dim para As Parameter = RevitVersionClass.GetElemParameter(targetFamilySymbol, "H")
                    If (para IsNot Nothing) Then
                        If (para.IsReadOnly = False) Then
                            ' Writes H as height × tan(ang), with ang in radians. Height 0.5 with
                            ' ang π/4 gives H ≈ 0.5, and with ang π/6 gives about 0.289.
                            para.Set(height * Math.Tan(ang))
                        End If
                    End If


                    Dim para2 As Parameter = RevitVersionClass.GetElemParameter(targetFamilySymbol, "角度")
                    If (para2 IsNot Nothing) Then
                        If (para2.IsReadOnly = False) Then
                            para2.Set(ang)
                        End If
                    End If
                Else
                    Dim para As Parameter = RevitVersionClass.GetElemParameter(targetFamilySymbol, "底边外扩长")
                    If (para IsNot Nothing) Then
                        If (para.IsReadOnly = False) Then
                            para.Set(extendLen)
                        End If
                    End If
                    Dim para1 As Parameter = RevitVersionClass.GetElemParameter(targetFamilySymbol, "筏板高低差")
                    If (para1 IsNot Nothing) Then
                        If (para1.IsReadOnly = False) Then
                            para1.Set(height)
                        End If
                    End If


                    Dim para2 As Parameter = RevitVersionClass.GetElemParameter(targetFamilySymbol, "角度")
                    If (para2 IsNot Nothing) Then
                        If (para2.IsReadOnly = False) Then
                            para2.Set(ang)
                        End If
                    End If
                End If

                ' Links the new type to the chosen profile symbol, as in the bottom-equal version.
                Dim relationPara = targetType.Parameter(CType(-1012837, BuiltInParameter))
                If (relationPara IsNot Nothing) Then
                    If (relationPara.IsReadOnly = False) Then
                        relationPara.Set(targetFamilySymbol.Id)
                    End If
                End If
            End If
            Return targetType

        End Using
    End Function
    ''' <summary>
    ''' Standalone helper with its own transaction. It places one slab edge along the first
    ''' referenced edge of the floor's first upward planar face. It uses the type named funName,
    ''' duplicated from the first slab edge type if missing, with its profile set to the first
    ''' "顶平筏板高低差" symbol.
    ''' </summary>
    Public Function CreateSlabEdge1(ByVal uiDoc As UIDocument, ByVal doc As Document, ByVal floor As Floor) As SlabEdge
        Dim createdEdge As SlabEdge = Nothing
        Using ts As New Transaction(doc, "CreateSlabEdge")
            ts.Start()
            Try
                Dim solid1 As Solid = GeometryGraphy.ExtraSolid(floor)
                Dim foundEdge As Edge = Nothing


                ' bIsReady breaks out of all three nested loops once an edge with a reference is
                ' found.
                Dim bIsReady As Boolean = False
                If (solid1 IsNot Nothing) Then
                    For Each f As Face In solid1.Faces
                        If (TypeOf (f) Is PlanarFace) Then
                            If (Math.Abs((TryCast(f, PlanarFace)).ComputeNormal(New UV(0.5, 0.5)).Z - 1.0) < 0.001) Then
                                For Each edgeArr As EdgeArray In f.EdgeLoops
                                    For Each ed As Edge In edgeArr
                                        If (ed.Reference IsNot Nothing) Then
                                            foundEdge = ed
                                            bIsReady = True
                                            Exit For
                                        End If

                                    Next
                                    If (bIsReady = True) Then
                                        Exit For
                                    End If
                                Next

                            End If
                        End If
                        If (bIsReady = True) Then
                            Exit For
                        End If
                    Next
                End If

                Dim fic As New FilteredElementCollector(doc)

                Dim listEleType = fic.OfClass(GetType(SlabEdgeType)).ToElements

                Dim targetType As SlabEdgeType = Nothing
                '查找是否有斟茶连接类型
                For Each ele As SlabEdgeType In listEleType
                    If (ele.Name = funName) Then
                        targetType = ele
                        Exit For
                    End If
                Next
                '没有则创建
                If (targetType Is Nothing) Then
                    targetType = CType(listEleType(0), SlabEdgeType).Duplicate(funName)

                End If

                ' If no edge was found, foundEdge is Nothing and this throws. The Catch then rolls
                ' back and returns Nothing.
                Dim refer As Reference = foundEdge.Reference

                If (targetType IsNot Nothing) Then
                    ' The profile is reassigned on every call, even when the type already existed.
                    Dim para As Parameter = targetType.Parameter(CType(-1012837, BuiltInParameter))
                    If (para IsNot Nothing) Then
                        If (para.IsReadOnly = False) Then

                            Dim targetSymbol As FamilySymbol = Nothing
                            Dim fic2 As New FilteredElementCollector(doc)
                            Dim listSymbols = (fic2.OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_ProfileFamilies).ToElements)
                            For Each id In listSymbols
                                If (TypeOf id Is FamilySymbol) Then
                                    If ((TryCast(id, FamilySymbol)).Family.Name = "顶平筏板高低差") Then
                                        targetSymbol = id
                                        Exit For
                                    End If
                                End If
                            Next
                            If (targetSymbol IsNot Nothing) Then
                                para.Set(targetSymbol.Id)
                            End If

                        End If
                    End If
                End If

                createdEdge = doc.Create.NewSlabEdge(targetType, refer)
            Catch ex As Exception
                ' NewSlabEdge is the last step in the Try, so createdEdge is still Nothing
                ' whenever this path runs.
                ts.RollBack()
                Return createdEdge
            End Try
            ts.Commit()
        End Using
        Return createdEdge
    End Function
    ''' <summary>
    ''' Name Revit uses to identify this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "CreateSlabEdge"
    End Function

    '给生成的连接体添加构件自身的信息
    Public Sub AddEdgeHostExtensibleStorage(ByVal doc As Document, ByVal f1 As Floor, ByVal f2 As Floor, ByVal elem As Element, ByVal edgeArr As EdgeArray, ByVal hostId As ElementId)
        ' Tags a created connector so CreateSlabEdge can find and delete it later. It stores the
        ' first edge's endpoints as "x;y;z" text in "S" and "E", and "弧线" or "直线" in "线类型" (empty
        ' for other curves). It also stores both floor ids in "连接板" and the host id in "所属构件".
        If (edgeArr Is Nothing OrElse edgeArr.Size = 0 OrElse hostId Is Nothing) Then
            Exit Sub
        End If
        Dim cur As Curve = edgeArr(0).AsCurve()
        Dim p1 As XYZ = cur.GetEndPoint(0)
        Dim p2 As XYZ = cur.GetEndPoint(1)

        ' Coordinates are formatted with the current culture's ToString, so a point (1.5, 2, 0)
        ' becomes "1.5;2;0".
        Dim strP1 As String = p1.X.ToString() & ";" & p1.Y.ToString() & ";" & p1.Z.ToString()
        Dim strP2 As String = p2.X.ToString() & ";" & p2.Y.ToString() & ";" & p2.Z.ToString()
        Dim lineType As String = ""

        If (TypeOf cur Is Arc) Then
            lineType = "弧线"
        ElseIf (TypeOf cur Is Line) Then
            lineType = "直线"
        End If
        ' The entity is obtained under funName and attached to elem before any of the values are
        ' set.
        Dim elemSave As Entity = RevitDBOClass.GetEntity(funName, doc, Nothing, "")
        RevitDBOClass.AddProperty(elem, elemSave)
        RevitDBOClass.SetPropertyValue(elem, "S", strP1, doc)
        RevitDBOClass.SetPropertyValue(elem, "E", strP2, doc)
        RevitDBOClass.SetPropertyValue(elem, "线类型", lineType, doc)
        ' Board 1 is written first, but the deletion check accepts either order because it uses
        ' Contains on the split values.
        RevitDBOClass.SetPropertyValue(elem, "连接板", f1.Id.IntegerValue.ToString() & ";" & f2.Id.IntegerValue.ToString(), doc)

        RevitDBOClass.SetPropertyValue(elem, "所属构件", hostId.IntegerValue.ToString(), doc)
    End Sub

    '给生成的连接体添加构件自身的信息
    Public Sub AddEdgeExtensibleStorage(ByVal doc As Document, ByVal elem As Element, ByVal edgeArr As EdgeArray)
        ' Lighter variant that stores only the first edge's endpoints. Each endpoint goes into its
        ' own schema through AddExtensibleStorage.
        If (edgeArr Is Nothing OrElse edgeArr.Size = 0) Then
            Exit Sub
        End If
        Dim cur As Curve = edgeArr(0).AsCurve()
        Dim p1 As XYZ = cur.GetEndPoint(0)
        Dim p2 As XYZ = cur.GetEndPoint(1)

        Dim strP1 As String = p1.X.ToString() & ";" & p1.Y.ToString() & ";" & p1.Z.ToString()
        Dim strP2 As String = p2.X.ToString() & ";" & p2.Y.ToString() & ";" & p2.Z.ToString()

        AddExtensibleStorage(doc, "S", elem, strP1)
        AddExtensibleStorage(doc, "E", elem, strP2)

    End Sub
    ''' <summary>
    ''' Builds a new schema with a fresh GUID and one string field on every call, so repeated calls
    ''' attach separate entities instead of updating one. Any exception is swallowed.
    ''' </summary>
    Public Sub AddExtensibleStorage(ByVal doc As Document, ByVal fieldName As String, ByVal elem As Element, ByVal value As String)
        Try
            Dim schemaGuid As Guid = Guid.NewGuid()
            Dim builder As SchemaBuilder = New SchemaBuilder(schemaGuid)
            builder.SetReadAccessLevel(AccessLevel.Public)
            builder.SetWriteAccessLevel(AccessLevel.Public)
            builder.SetSchemaName("ExStorage")
            builder.SetDocumentation("Data for Storage")
            Dim addedField As FieldBuilder = builder.AddSimpleField(fieldName, GetType(String))
            Dim storageSchema As Schema = builder.Finish()
            Dim storageEntity As Entity = New Entity(storageSchema)
            Dim fieldNameName As Field = storageSchema.GetField(fieldName)
            storageEntity.[Set](Of String)(fieldNameName, value)
            elem.SetEntity(storageEntity)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Like AddExtensibleStorage, but puts one field per dictionary key into a single schema. An
    ''' empty or Nothing dictionary writes nothing.
    ''' </summary>
    Public Sub AddExtensibleStorages(ByVal doc As Document, ByVal dicNameValue As Dictionary(Of String, String), ByVal elem As Element)
        If (dicNameValue Is Nothing OrElse dicNameValue.Count = 0) Then
            Exit Sub
        End If
        Try
            Dim schemaGuid As Guid = Guid.NewGuid()
            Dim builder As SchemaBuilder = New SchemaBuilder(schemaGuid)
            builder.SetReadAccessLevel(AccessLevel.Public)
            builder.SetWriteAccessLevel(AccessLevel.Public)
            builder.SetSchemaName("ExStorage")
            builder.SetDocumentation("Data for Storage")
            For Each kv As KeyValuePair(Of String, String) In dicNameValue
                builder.AddSimpleField(kv.Key, GetType(String))
            Next

            Dim storageSchema As Schema = builder.Finish()
            Dim storageEntity As Entity = New Entity(storageSchema)
            For Each kv As KeyValuePair(Of String, String) In dicNameValue
                Dim fieldNameName As Field = storageSchema.GetField(kv.Key)
                If (fieldNameName Is Nothing) Then
                    Continue For
                End If
                storageEntity.[Set](Of String)(fieldNameName, kv.Value)
            Next
            elem.SetEntity(storageEntity)
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetExtensibleStorageValue(ByVal elem As Element, ByVal key As String) As String
        ' Reads from the first schema the element carries. The element must have at least one
        ' entity, because indexing an empty list throws.
        Dim schemaId As Guid = elem.GetEntitySchemaGuids()(0)
        Dim entity1 As Entity = elem.GetEntity(Schema.Lookup(schemaId))
        Dim value As String = String.Empty
        ' Returns the empty string when the entity is missing or its schema has no fields.
        ' Otherwise key must name a field of that schema.
        If (entity1 Is Nothing OrElse Schema.Lookup(schemaId).ListFields().Count = 0) Then
            Return value
        End If
        value = entity1.[Get](Of String)(Schema.Lookup(schemaId).GetField(key))

        Return value
    End Function
End Class
