' Works on a Revit document in several ways. It gathers sorted, distinct room names. It finds
' detail groups in a view and either deletes a duplicate of a newly placed annotation or moves the
' new text aside. It makes sure a fixed set of CX materials exists, assigns one named material to
' every layer of a host type, and builds structural column types named after their size in
' millimetres. Apart from SetMaterial, which tries to open its own transactions, every method that
' changes the document expects the caller to have a transaction open. SetMaterial runs NewMaterial
' before looking up the name, and GetSectionProMaterial falls back to SetSectionProMaterial when
' the name is absent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports System.Math
Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitCXConversionLib
Imports System.Text.RegularExpressions
Imports RevitGeometryLib
Imports CXSolidClass
Imports RevitLibIxreVik.RevitVersionClass

Partial Public Class GeometryClass
    ''' <summary>
    ''' Returns an empty list when there are no rooms. Otherwise the list holds each distinct value
    ''' of the "名称" parameter once, sorted with the default culture-aware string comparer.
    ''' </summary>
    Public Shared Function GetRoomNames(doc As Document, Optional bMsg As Boolean = False) As List(Of String)
        Dim RoomNames As New List(Of String)
        '获取的Room
        Dim roomList As List(Of Room) = GetRooms(doc)

        If roomList Is Nothing OrElse roomList.Count = 0 Then
            Return RoomNames
        End If
        '获取名称
        For Each tmpRoom As Room In roomList
            Dim RoomName As String = GetElemParameter(tmpRoom, "名称").AsString
            ' The first name is added as it is, and later names only when they are not already
            ' present, so the list never holds duplicates.
            If RoomNames.Count = 0 Then
                RoomNames.Add(RoomName)
            Else
                If RoomNames.Contains(RoomName) = False Then
                    RoomNames.Add(RoomName)
                    Continue For
                End If
            End If
        Next
        '排序
        RoomNames.Sort()
        Return RoomNames
    End Function


    '获取指定视图中的详图组队对象
    Public Shared Function GetDecorateFromView(doc As Document,
                                        viewId As ElementId) As IList(Of Autodesk.Revit.DB.Element)
        Dim elems As IList(Of Autodesk.Revit.DB.Element)

        ' Scoping the collector to viewId limits the results to elements visible in that view.
        Dim filter As FilteredElementCollector = New FilteredElementCollector(doc, viewId)

        ' OfClass and OfCategory narrow this same collector and return it, so ignoring their
        ' return values still leaves both filters in force before ToElements.
        filter.OfClass(GetType(Autodesk.Revit.DB.Group)).
               OfCategory(BuiltInCategory.OST_IOSDetailGroups)


        elems = filter.ToElements()
        Return elems
    End Function
    ''' <summary>
    ''' Compares a newly placed annotation (textNote, its detail lines LineIds and its centre point)
    ''' with the existing detail groups. A matching group whose "构件类型" value equals that of the
    ''' note's symbol is deleted, and the method stops there. Matching groups of another type add
    ''' their text to a list, and the new note is moved 0.6 feet if it lands on one of those texts.
    ''' </summary>
    Public Shared Sub InspectRepeatDecorate(doc As Document,
                                        decorates As IList(Of Autodesk.Revit.DB.Element),
                                        LineIds As List(Of ElementId),
                                        center As XYZ,
                                        textNote As TextNote)
        ' Offset used for the move, in Revit internal units (feet).
        Dim d = 0.6
        Dim ii = 0
        '计算文字新位置
        Dim tmpas As New List(Of TextNote)
        '获取标注对象的族
        Dim str_Type As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(textNote.Symbol, "构件类型", doc)

        '没有线
        Dim tmpX As XYZ = XYZ.BasisX
        ' With zero lines or several lines, the frame stays at world X/Y. Only a single line or
        ' arc gives a local frame.
        Dim tmpY As XYZ = XYZ.BasisY
        If LineIds.Count = 1 Then
            Dim tmpD1 As Autodesk.Revit.DB.DetailCurve = TryCast(doc.GetElement(LineIds(0)), DetailCurve)
            Dim tmpC As Curve = tmpD1.GeometryCurve
            If tmpC.GetType = GetType(Line) Then
                Dim tmpLine As Line = tmpC

                tmpX = tmpLine.Direction
                ' For a straight line, X is the line direction and Y is X passed through
                ' MeMatrix.MatrixRotationOnZ with -π/2.
                tmpY = MeMatrix.MatrixRotationOnZ(tmpX, -Math.PI / 2)
            ElseIf tmpC.GetType = GetType(Arc) Then
                Dim tmpArc = CType(tmpC, Arc)
                ' For an arc, Y starts as the vector from the centre to the chord midpoint.
                Dim pp As XYZ = (tmpArc.GetEndPoint(0) + tmpArc.GetEndPoint(1)) / 2.0
                tmpY = pp - tmpArc.Center
                ' When the arc spans π or more, the chord midpoint falls on the far side of the
                ' centre, so Y is flipped. For example, a unit arc from 0 to 3π/2 has its chord
                ' midpoint at (0.5,-0.5), while its middle lies at (-0.707,0.707); the flip makes
                ' Y point toward the bulge.
                If tmpArc.GetEndParameter(1) - tmpArc.GetEndParameter(0) < Math.PI Then
                    tmpY = tmpY.Normalize
                Else
                    tmpY = tmpY.Normalize
                    tmpY = -tmpY
                End If
                tmpX = MeMatrix.MatrixRotationOnZ(tmpY, Math.PI / 2)
            End If
        End If
        ' The elements come from GetDecorateFromView and are assigned straight to Group, so every
        ' element passed in must be a group.
        For Each tmpE As Autodesk.Revit.DB.Element In decorates
            Dim tmpG1 As Autodesk.Revit.DB.Group = tmpE
            Dim tmpcurves As New List(Of DetailCurve)
            Dim tmpmark As TextNote = Nothing
            ' Collects the group's detail curves. tmpmark ends as the last TextNote member found,
            ' or stays Nothing if the group has no text.
            For Each tID As ElementId In tmpG1.GetMemberIds
                Dim tmp As Autodesk.Revit.DB.Element = doc.GetElement(tID)
                If TypeOf tmp Is DetailCurve Then
                    tmpcurves.Add(tmp)
                End If
                If tmp.GetType = GetType(TextNote) Then
                    tmpmark = tmp
                End If
            Next
            '组中的线，文字与本换管材的线、文字相等
            If LineIds.Count = tmpcurves.Count Then
                If LineIds.Count = 1 Then
                    Dim tmpD1 As Autodesk.Revit.DB.DetailCurve = TryCast(doc.GetElement(LineIds(0)), DetailCurve)
                    Dim tmpC As Curve = tmpD1.GeometryCurve
                    Dim re As SetComparisonResult = tmpC.Intersect(TryCast(tmpcurves(0), CurveElement).GeometryCurve)
                    ' A single line counts as a match only when Intersect reports Equal and both
                    ' lengths agree within double_equals.
                    If re = SetComparisonResult.Equal AndAlso GeometryMath.double_equals(tmpC.Length, TryCast(tmpcurves(0), CurveElement).GeometryCurve.Length) Then

                        ' The same component type means the group is a duplicate. Only the first
                        ' such group is deleted, and the method returns before any move of the new
                        ' note.
                        If str_Type.Equals(RevitLibIxreVik.RevitDBOClass.GetPropertyValue(tmpG1, "构件类型", doc)) Then
                            doc.Delete(tmpG1.Id)
                            Return
                        Else
                            ' A group of another type is remembered only when its text shares the
                            ' note's up direction, so rotated labels are not taken as overlapping.
                            If textNote.UpDirection.DistanceTo(tmpmark.UpDirection) < 0.0001 Then
                                tmpas.Add(tmpmark)
                            End If
                        End If
                    End If
                ElseIf LineIds.Count > 1 Then
                    ' With several lines, groups are matched by their location point falling
                    ' within 0.0001 of center.
                    Dim pp As XYZ = RevitGeometryLib.GeometryGraphy.GetLocationPoint(tmpG1)
                    If center.DistanceTo(pp) < 0.0001 Then


                        If str_Type.Equals(RevitLibIxreVik.RevitDBOClass.GetPropertyValue(tmpG1, "构件类型", doc)) Then

                            doc.Delete(tmpG1.Id)
                            Return
                        Else
                            tmpas.Add(tmpmark)
                        End If

                    End If
                End If

            End If

        Next
        ' A single candidate needs only a coinciding Coord to trigger the move. Several candidates
        ' also require a matching up direction.
        If tmpas.Count = 1 Then
            Dim tmpmark = tmpas(0)
            If textNote.Coord.DistanceTo(tmpmark.Coord) < 0.0001 Then
                ' The move is -d along Y in the plan, with Z taken from tmpY. For example, tmpY
                ' (0,1,0) moves the note by (0,-0.6,0).
                Dim viewDir As XYZ = New XYZ(-tmpY.X * d, -tmpY.Y * d, tmpY.Z)
                ElementTransformUtils.MoveElement(doc, textNote.Id, viewDir)
            End If
        ElseIf tmpas.Count > 1 Then
            ' Once the note has moved, its Coord changes, so a later pass matches only a candidate
            ' lying at the shifted position.
            For i = 0 To tmpas.Count - 1
                For ii = 0 To tmpas.Count - 1
                    Dim tmpmark = tmpas(ii)
                    If textNote.Coord.DistanceTo(tmpmark.Coord) < 0.0001 AndAlso textNote.UpDirection.DistanceTo(tmpmark.UpDirection) < 0.0001 Then
                        Dim viewDir As XYZ = New XYZ(-tmpY.X * d, -tmpY.Y * d, tmpY.Z)
                        ElementTransformUtils.MoveElement(doc, textNote.Id, viewDir)
                    End If
                Next

            Next
        End If

    End Sub

    ''' <summary>
    ''' Creates whichever of the 17 listed CX materials the document lacks, and leaves existing ones
    ''' untouched. It needs an open transaction because Material.Create changes the document.
    ''' </summary>
    Public Shared Sub NewMaterial(doc As Document)
        Dim list As New List(Of String)
        list.Add("CX踢脚线")
        list.Add("CX内墙面")
        list.Add("CX外墙面")
        list.Add("CX墙裙")
        list.Add("CX外墙防水")
        list.Add("CX砼墙保温")
        list.Add("CX砖墙保温")
        list.Add("CX电梯井壁")
        list.Add("CX天棚")
        list.Add("CX楼地面")
        list.Add("CX梁保温")
        list.Add("CX梁侧装饰")
        list.Add("CX独立柱面")
        list.Add("CX柱保温")
        list.Add("CX底板防水")
        list.Add("CX上口防水")
        list.Add("CX侧壁防水")
        Dim ls As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Material)).ToElements()
        ' Names are matched exactly. Each name already present is removed from the list, so the
        ' loop below creates only the missing ones.
        For Each tmp1 As Material In ls
            If list.Contains(tmp1.Name) Then
                list.Remove(tmp1.Name)
            End If
        Next
        For Each str As String In list
            ' Each case creates its material and sets a fixed RGB colour. Most cases use
            ' transparency 50, while the three waterproofing materials for base slab, top edge and
            ' side wall use a dark grey at 20.
            Select Case str
                Case "CX踢脚线"
                    Dim eid As ElementId = Material.Create(doc, "CX踢脚线")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(111, 111, 255)
                    tmp.Transparency = 50
                Case "CX内墙面"
                    Dim eid As ElementId = Material.Create(doc, "CX内墙面")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(168, 49, 159)
                    tmp.Transparency = 50
                Case "CX外墙面"
                    Dim eid As ElementId = Material.Create(doc, "CX外墙面")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(168, 49, 159)
                    tmp.Transparency = 50
                Case "CX墙裙"
                    Dim eid As ElementId = Material.Create(doc, "CX墙裙")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(144, 187, 29)
                    tmp.Transparency = 50
                Case "CX外墙防水"
                    Dim eid As ElementId = Material.Create(doc, "CX外墙防水")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(168, 49, 159)
                    tmp.Transparency = 50
                Case "CX砼墙保温"
                    Dim eid As ElementId = Material.Create(doc, "CX砼墙保温")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(168, 49, 159)
                    tmp.Transparency = 50
                Case "CX砖墙保温"
                    Dim eid As ElementId = Material.Create(doc, "CX砖墙保温")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(168, 49, 159)
                    tmp.Transparency = 50
                Case "CX电梯井壁"
                    Dim eid As ElementId = Material.Create(doc, "CX电梯井壁")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(168, 49, 159)
                    tmp.Transparency = 50
                Case "CX天棚"
                    Dim eid As ElementId = Material.Create(doc, "CX天棚")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(193, 133, 43)
                    tmp.Transparency = 50
                Case "CX楼地面"
                    Dim eid As ElementId = Material.Create(doc, "CX楼地面")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(227, 227, 0)
                    tmp.Transparency = 50
                Case "CX梁保温"
                    Dim eid As ElementId = Material.Create(doc, "CX梁保温")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(168, 49, 159)
                    tmp.Transparency = 50
                Case "CX梁侧装饰"
                    Dim eid As ElementId = Material.Create(doc, "CX梁侧装饰")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(168, 49, 159)
                    tmp.Transparency = 50
                Case "CX独立柱面"
                    Dim eid As ElementId = Material.Create(doc, "CX独立柱面")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(168, 49, 159)
                    tmp.Transparency = 50
                Case "CX柱保温"
                    Dim eid As ElementId = Material.Create(doc, "CX柱保温")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(168, 49, 159)
                    tmp.Transparency = 50
                Case "CX底板防水"
                    Dim eid As ElementId = Material.Create(doc, "CX底板防水")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(46, 55, 65)
                    tmp.Transparency = 20
                Case "CX上口防水"
                    Dim eid As ElementId = Material.Create(doc, "CX上口防水")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(46, 55, 65)
                    tmp.Transparency = 20
                Case "CX侧壁防水"
                    Dim eid As ElementId = Material.Create(doc, "CX侧壁防水")
                    Dim tmp As Material = doc.GetElement(eid)
                    tmp.Color = New Color(46, 55, 65)
                    tmp.Transparency = 20
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Finds the first material whose name matches MatName exactly, or creates it. It always
    ''' overwrites the colour with orange (255,128,0) and transparency 50, even on an existing
    ''' material, and then gives that material to every layer of the type.
    ''' </summary>
    Public Shared Function SetSectionProMaterial(doc As Document, type As HostObjAttributes, MatName As String) As Material


        Dim ls As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Material)).ToElements()
        Dim existeMat = From Mat As Element In ls
                        Where Mat.Name.Equals(MatName)
                        Select Mat
        Dim mat1 As Material = Nothing
        If existeMat.ToList.Count = 0 Then
            Dim eid As ElementId = Material.Create(doc, MatName)
            mat1 = doc.GetElement(eid)
        Else
            mat1 = existeMat(0)
        End If
        mat1.Color = New Color(255, 128, 0)
        mat1.Transparency = 50
        ' GetCompoundStructure returns a copy, and GetLayers returns copies of the layers. Both
        ' SetLayers and SetCompoundStructure must therefore run for the change to reach the type.
        Dim cs As CompoundStructure = type.GetCompoundStructure()
        Dim layerlist As List(Of CompoundStructureLayer) = cs.GetLayers()
        For Each tmpLayer As CompoundStructureLayer In layerlist
            tmpLayer.MaterialId = mat1.Id
        Next
        cs.SetLayers(layerlist)
        '把结构信息写进break的类型中
        type.SetCompoundStructure(cs)
        Return mat1
    End Function

    ''' <summary>
    ''' An existing material is returned without touching the type or its colour. Only when the name
    ''' is missing does it delegate to SetSectionProMaterial, which creates the material and also
    ''' rewrites every layer of the type.
    ''' </summary>
    Public Shared Function GetSectionProMaterial(doc As Document, type As HostObjAttributes, MatName As String) As Material

        Dim ls As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Material)).ToElements()
        Dim existeMat = From Mat As Element In ls
                        Where Mat.Name.Equals(MatName)
                        Select Mat
        Dim mat1 As Material = Nothing
        If existeMat.ToList.Count = 0 Then
            mat1 = SetSectionProMaterial(doc, type, MatName)
        Else
            mat1 = existeMat(0)
        End If
        Return mat1
    End Function


    '封边使用
    Public Shared Sub SetMaterial(doc As Document, type As HostObjAttributes, MatName As String)
        Dim bm = True
        Dim tm As New Transaction(doc, "Everything")
        Try
            tm.Start()
        Catch ex As Exception
            bm = False
        End Try
        ' Runs first so that any standard CX name given as MatName exists before the lookup.
        NewMaterial(doc)
        If bm = True Then
            tm.Commit()
        End If
        Dim ls As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Material)).ToElements()
        Dim existeMat = From Mat As Element In ls
                        Where Mat.Name.Equals(MatName)
                        Select Mat
        Dim mat1 As Material
        ' An unknown name that is not one of the standard CX materials leaves the type unchanged.
        If existeMat.ToList.Count = 0 Then
            Return
        Else
            mat1 = existeMat(0)
        End If
        Dim bo = True
        Dim ts As New Transaction(doc, "Everything")
        Try
            ts.Start()
        Catch ex As Exception
            bo = False
        End Try

        ' Every layer gets the same material, which is then written back through SetLayers and
        ' SetCompoundStructure as in SetSectionProMaterial.
        Dim cs As CompoundStructure = type.GetCompoundStructure()
        Dim layerlist As List(Of CompoundStructureLayer) = cs.GetLayers()
        For Each tmpLayer As CompoundStructureLayer In layerlist
            tmpLayer.MaterialId = mat1.Id
        Next
        cs.SetLayers(layerlist)
        '把结构信息写进break的类型中
        type.SetCompoundStructure(cs)
        If bo = True Then
            ts.Commit()
        End If
    End Sub

    '获取构造柱族类型，族名为：CX构造柱
    Public Shared Function NewGzzType(doc As Document, B As Double, H As Double) As FamilySymbol
        Dim intB As Integer = CInt(GraphicsMathLib.Unit.CovertToMilliMeters(B))
        Dim intH As Integer = CInt(GraphicsMathLib.Unit.CovertToMilliMeters(H))
        Dim typeName As String = "GZ" & "(" & intB & "x" & intH & ")"
        Dim newSymbol As FamilySymbol = NewColumnType_JX(doc, "CX构造柱", typeName, B, H, False)

        ' Attaches to the new symbol the entity that GetEntity returns for "构造柱".
        AddProperty(newSymbol, GetEntity("构造柱", doc, Nothing, ""))
        Return newSymbol
    End Function

    '批量获取不同边长的构造柱
    Public Shared Function NewGzz_YType(doc As Document, columnName As String, B As Double, H As Double) As FamilySymbol
        ' 304.8 is the number of millimetres in a foot. For example, B = 0.82021 and H = 0.65617
        ' give 250 and 200, so the type name is "GZ(250x200)".
        Dim intB As Integer = CInt(B * 304.8)
        Dim intH As Integer = CInt(H * 304.8)
        Dim typeName As String = "GZ" & "(" & intB & "x" & intH & ")"
        ' Unlike NewGzzType, the family name comes from columnName, so columns of different
        ' families can be batched under the same GZ naming.
        Dim newSymbol As FamilySymbol = NewColumnType_JX(doc, columnName, typeName, B, H, False)

        AddProperty(newSymbol, GetEntity("构造柱", doc, Nothing, ""))
        Return newSymbol
    End Function


End Class
