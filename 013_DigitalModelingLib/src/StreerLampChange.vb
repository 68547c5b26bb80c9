' Places instances of one family type at stored points, either directly on a level or hosted on
' the highest floor found around each point, and then sets the instance's level and offset
' parameters. Init must run first, because it stores the mode strings, offset text, family type
' and point list that every later call reads. BlockLayerChange leads to CreateFamilyInstance,
' which hands each point to DrawSFamilyInstance. DrawSFamilyInstance opens its own transactions
' and calls SwitchAndLightingChange to create the element. Points that produced an instance are
' removed from the stored list, so whatever remains afterwards is the set that failed.
Imports Autodesk.Revit.UI
Imports FuncIxreVik
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports ComponentFunctionLib
Imports System.Windows.Forms
Imports RebarChange
Imports RevitLibIxreVik
Imports Autodesk.Revit.DB.Mechanical

Public Class StreerLampChange
    Implements FuncIxreVik.IModelChangeUpdata
    ''' <summary>
    ''' Placement mode. "离参照标高" places the instance on the level, while "自适应地面" and "距离标高" host it
    ''' on a floor. Only "离参照标高" and "距离标高" also write the offset, and any other value places
    ''' nothing.
    ''' </summary>
    Dim DependOn As String
    ''' <summary>
    ''' The offset is kept as text and passed through CDbl, so non-numeric text makes the parameter
    ''' step throw and roll back.
    ''' </summary>
    Dim OffsetValue As String
    ''' <summary>
    ''' Only the value "开关、照明" leads to any instance being created.
    ''' </summary>
    Dim FormName As String
    Dim Symbol As FamilySymbol
    ''' <summary>
    ''' The list is held by reference from Init, so removals made in CreateFamilyInstance show up in
    ''' the caller's list.
    ''' </summary>
    Dim BoundingBoxClassList As List(Of BoundingBoxClass)

    ''' <summary>
    ''' This interface member does nothing here; placement is driven through Init and
    ''' BlockLayerChange instead.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements FuncIxreVik.IModelChangeUpdata.ChangeModel
    End Sub

    Public Sub Init(FormName As String, DependOn As String, OffsetValue As String, Symbol As FamilySymbol, BoundingBoxClassList As List(Of BoundingBoxClass))
        Me.FormName = FormName
        Me.DependOn = DependOn
        Me.OffsetValue = OffsetValue
        Me.Symbol = Symbol
        Me.BoundingBoxClassList = BoundingBoxClassList
    End Sub
    Public Function BlockLayerChange() As List(Of FamilyInstance)
        Dim SwitchAndLightingList = New List(Of FamilyInstance)
        Dim LineList = New List(Of MEPCurve)
        Dim tran = New Transaction(doc, "落线布置开关和照明")
        ' Candidates are limited to instances visible in the active view whose category matches
        ' the stored type's category.
        Dim InstanceList = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategoryId(Symbol.Category.Id).ToList()
        Dim InstanceList1 As New List(Of Element)
        Dim LevelList = New FilteredElementCollector(doc).OfClass(GetType(Level)).ToElements.ToList
        For Each ele In InstanceList
            Dim elevation = RevitFloorClass.GetElemenetElevation(doc, ele, LevelList, Nothing)
            ' Keeps only instances whose resolved level is the active view's level, comparing the
            ' two by integer id.
            If elevation.Id.IntegerValue <> doc.ActiveView.GenLevel.Id.IntegerValue Then
            Else
                InstanceList1.Add(ele)
            End If
        Next
        SwitchAndLightingList = CreateFamilyInstance(LineList)
        Return SwitchAndLightingList
    End Function


    Public Function CreateFamilyInstance(ByRef LineList As List(Of MEPCurve)) As List(Of FamilyInstance)
        Dim SwitchAndLightingList = New List(Of FamilyInstance)
        Dim tran = New Transaction(doc, "落线布置开关和照明")
        Try
            ' Any failure to turn on reveal-hidden mode is ignored, so placement still goes ahead.
            doc.ActiveView.EnableRevealHiddenMode()
        Catch ex As Exception
        End Try
        ' Walks backwards so that RemoveAt never shifts entries not yet visited. With 3 points, i
        ' runs 2, 1, 0, and removing index 2 leaves indexes 0 and 1 in place.
        For i As Integer = BoundingBoxClassList.Count - 1 To 0 Step -1
            Dim SwitchBoundingBoxClass = BoundingBoxClassList(i)
            Dim SwitchInstance = DrawSFamilyInstance(SwitchBoundingBoxClass, Symbol, LineList)
            ' A point that produced no instance stays in the list for the caller to see.
            If SwitchInstance Is Nothing Then

            Else
                SwitchAndLightingList.Add(SwitchInstance)
                BoundingBoxClassList.RemoveAt(i)
            End If
        Next

        Return SwitchAndLightingList
    End Function


    Private Function DrawSFamilyInstance(ByVal BoundingBoxClass As BoundingBoxClass, ByVal Symbol As FamilySymbol, ByRef LineList As List(Of MEPCurve)) As FamilyInstance
        Dim tran = New Transaction(doc, "落线布置开关和照明")
        Dim FloorLevel As Level = RevitLibIxreVik.RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
        Dim SwitchInstance As FamilyInstance = Nothing
        Dim StearBase As Element = Nothing
        Dim BasePT As XYZ = Nothing
        Dim LineList1 As List(Of Element) = New List(Of Element)
        Try
            '开启当前事务
            tran.Start()
            ' A family type must be active before instances of it can be created, and Regenerate
            ' makes the activation take effect inside this transaction.
            If Symbol.IsActive = False Then
                '激活族类型
                Symbol.Activate()
                '刷新文档
                doc.Regenerate()

            End If
            Select Case FormName
                Case "开关、照明"
                    SwitchInstance = SwitchAndLightingChange(BoundingBoxClass, Symbol, LineList1)
            End Select

        Catch ex As Exception

        Finally
            ' Commit runs even when the creation step threw, because the Catch swallows the
            ' exception.
            tran.Commit()
        End Try
        If SwitchInstance Is Nothing Then
            Return SwitchInstance
        End If
        If FormName = "开关、照明" Then
            Try
                tran.Start()
                ' Built-in parameter -1001365 receives the id of the level that GetFloorLevel
                ' returns for the view's level.
                Dim p1 As Parameter = SwitchInstance.Parameter(CType(-1001365, BuiltInParameter))
                If p1 IsNot Nothing Then
                    p1.[Set](New ElementId(FloorLevel.Id.IntegerValue))
                End If
                ' Both offset modes write the same value, while "自适应地面" leaves the offset
                ' untouched. SetValueString reads the text in the document's display units, so
                ' "1200" means 1200 of whatever length unit the project shows.
                If DependOn = "离参照标高" Then
                    Dim p4 As Parameter = SwitchInstance.Parameter(CType(-1001364, BuiltInParameter))
                    If p4 IsNot Nothing Then
                        p4.SetValueString(CStr(CDbl(OffsetValue)))
                    End If
                ElseIf DependOn = "距离标高" Then
                    Dim p4 As Parameter = SwitchInstance.Parameter(CType(-1001364, BuiltInParameter))
                    If p4 IsNot Nothing Then
                        p4.SetValueString(CStr(CDbl(OffsetValue)))
                    End If
                End If
                tran.Commit()
            Catch ex As Exception
                ' Any failure here, such as a non-numeric OffsetValue, undoes only the parameter
                ' changes; the instance committed by the first transaction stays.
                tran.RollBack()
            End Try

        End If
        Return SwitchInstance
    End Function
    Private Function SwitchAndLightingChange(ByVal BoundingBoxClass As BoundingBoxClass, ByVal Symbol As FamilySymbol, ByRef FaceObj As List(Of Element)) As FamilyInstance
        ' Origt is the insertion point used by both placement modes.
        Dim Pt As XYZ = BoundingBoxClass.Origt
        Dim crea = doc.Create
        Dim sYJRroom As FamilyInstance = Nothing
        Dim FloorLevel As Level = RevitLibIxreVik.RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
        Dim le = New ElementLevelFilter(FloorLevel.Id)

        Dim Floor As Element = Nothing
        Try
            If DependOn = "离参照标高" Then
                sYJRroom = crea.NewFamilyInstance(Pt, Symbol, FloorLevel, StructuralType.NonStructural)
            ElseIf DependOn = "自适应地面" OrElse DependOn = "距离标高" Then
                Dim Facade As PlanarFace = Nothing
                Dim FacadeDir As XYZ = Nothing
                Dim PlaneZ As Double = Double.MinValue
                ' The probe point keeps the point's X and Y but starts at Z -5000 in internal
                ' feet, far below the point itself, and the solid is built upward from there.
                Dim Ptup As XYZ = New XYZ(Pt.X, Pt.Y, -5000)
                Dim Wallist As List(Of Element) = Nothing

                ' 250/304.8 converts 250 mm into feet (about 0.82 ft), since Revit measures length
                ' internally in feet.
                Dim FacadeSolid As Solid = GeometryClass.CreateSolidFormPt(doc, Ptup, 250 / 304.8, 10000, New XYZ(0, 0, 1))
                If Not FacadeSolid Is Nothing Then
                    '获取相交面图元集合
                    RevitIntersectClass.GetElementByInteserct(doc, GetType(Autodesk.Revit.DB.Floor), FacadeSolid, Wallist)
                End If
                ' If no solid was made, Wallist is still Nothing, so Count throws and the Catch
                ' makes the function return Nothing. Otherwise the floor whose view bounding-box
                ' top is highest wins: tops at 0 and 3.5 set PlaneZ to 0 and then to 3.5, so the
                ' instance is hosted on the second floor.
                For i As Integer = 0 To Wallist.Count - 1
                    Dim wall As Element = Wallist(i)
                    Dim ptup2 As New XYZ(Pt.X, Pt.Y, wall.BoundingBox(doc.ActiveView).Max.Z)
                    If PlaneZ < ptup2.Z Then
                        PlaneZ = ptup2.Z
                        Floor = wall
                    End If
                Next
                If Not Floor Is Nothing Then
                    ' This overload takes a host, so the instance is placed on the chosen floor
                    ' while still being tied to FloorLevel.
                    sYJRroom = crea.NewFamilyInstance(Pt, Symbol, Floor, FloorLevel, StructuralType.NonStructural)
                End If
            End If
        Catch ex As Exception
        End Try
        Return sYJRroom
    End Function

End Class
