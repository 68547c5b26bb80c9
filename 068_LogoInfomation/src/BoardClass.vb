' Classifies the rebars hosted by a slab-like element, reveals the host and its surroundings in
' the active view, and places one line-based annotation family instance per rebar group, labelled
' with type prefix, diameter, spacing and count. GetRabarType fills the inherited RebarDataDic
' keyed by rebar id, and DrawRebarLine reads the groups from GetReabrNumberDic. DrawRebarLine also
' expects a RebarDataDic entry for the first rebar of each group. That method loads the two
' families through LoadFMRebar, measures spacing with banjianju, and shifts overlapping parallel
' annotations to alternate sides. State such as doc, hostId and HostRebarList comes from
' HostRebarDataClass.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports BasicInfo
Imports Basis
Imports DevExpress.XtraBars
Imports Func
Imports RevitLib
Imports RevitTranCxSolid

Public Class BoardClass
    Inherits HostRebarDataClass
    ''' <summary>
    ''' Reassigned for every annotated group and left unbound; it holds the line through the host
    ''' centre along which the latest annotation was aligned.
    ''' </summary>
    Public Mline As Line = Nothing
    ''' <summary>
    ''' Besides the tag settings, this overload turns the inherited OverRideColor's projection lines
    ''' red; the other overload leaves all three untouched.
    ''' </summary>
    Public Sub New(m_doc As Document, hostId As ElementId, HostRebarList As List(Of Rebar), RebarTagStyleClass As RebarTagStyleClass,
                   TagTypeId As ElementId)
        init(m_doc, hostId, HostRebarList)
        Me.TagTypeId = TagTypeId
        Me.RebarTagStyleClass = RebarTagStyleClass
        OverRideColor.SetProjectionLineColor(New Autodesk.Revit.DB.Color(255, 0, 0))
    End Sub
    Public Sub New(m_doc As Document, hostId As ElementId, HostRebarList As List(Of Rebar))
        init(m_doc, hostId, HostRebarList)

    End Sub
    ''' <summary>
    ''' Gathers family instances in five categories and passes their ids, with the host's view
    ''' bounding box, to GetElementByBox. It then unhides the host, whatever that search returns,
    ''' and every host rebar in a single transaction.
    ''' </summary>
    Public Overrides Sub ShowElement()
        Dim CategoryIdList As New List(Of ElementId)
        Dim NewCategoryIdList As New List(Of BuiltInCategory)
        NewCategoryIdList.Add(BuiltInCategory.OST_StructuralFoundation)
        NewCategoryIdList.Add(BuiltInCategory.OST_StructuralColumns)
        NewCategoryIdList.Add(BuiltInCategory.OST_Walls)
        NewCategoryIdList.Add(BuiltInCategory.OST_StructuralFraming)
        NewCategoryIdList.Add(BuiltInCategory.OST_GenericModel)

        Dim coll = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).ToElements

        Dim AllElement = coll.ToList

        For Each ElementItem In AllElement
            For Each itemb In NewCategoryIdList
                ' Built-in category ids are the negative integer values of the BuiltInCategory
                ' enum, so the integer comparison matches an instance to a listed category.
                If ElementItem.Category.Id.IntegerValue = itemb Then

                    CategoryIdList.Add(ElementItem.Id)

                End If
            Next
        Next

        Dim IdList As New List(Of ElementId)


        If IdList.Contains(hostId) = False Then

            IdList.Add(hostId)

        End If


        ' Only ids not already present are added, so the host is not listed twice.
        For Each item In RevitLib.RevitIntersectClass.GetElementByBox(doc, doc.GetElement(hostId).BoundingBox(doc.ActiveView), CategoryIdList)
            If IdList.Contains(item.Id) = False Then
                IdList.Add(item.Id)
            End If
        Next

        For Each el As Autodesk.Revit.DB.Structure.Rebar In HostRebarList
            IdList.Add(el.Id)

        Next
        ' UnhideElements changes the view, so it must run inside an open transaction.
        Dim tr As New Transaction(doc, "Eventhing")
        tr.Start()
        doc.ActiveView.UnhideElements(IdList)
        tr.Commit()

    End Sub
    ''' <summary>
    ''' Finds the family by name and hands back its first symbol through the ByRef argument,
    ''' activating it because inactive symbols cannot be placed. Activation needs an open
    ''' transaction. If the family is not found, the argument keeps the value passed in.
    ''' </summary>
    Public Shared Sub LoadFMRebar(doc As Document, ByRef ClassFamilyd As Autodesk.Revit.DB.FamilySymbol, HostType As String)
        Dim f As Family = RevitLib.CreateDetailElement.GetFamily(doc, HostType)

        If f IsNot Nothing Then
            Dim familySymbolList As List(Of Element) = RevitLib.RevitVersionClass.GetFamilySymbols(f)
            If familySymbolList.Count > 0 Then ClassFamilyd = familySymbolList.Item(0)
            If ClassFamilyd.IsActive = False Then ClassFamilyd.Activate()
        End If

    End Sub
    Public Overrides Sub DrawRebarLine()

        Dim hoset As Element = doc.GetElement(hostId)
        Dim tr As New Transaction(doc, "Eventhing")
        Dim TopType As Autodesk.Revit.DB.FamilySymbol = Nothing
        Dim DownType As Autodesk.Revit.DB.FamilySymbol = Nothing
        ' Family loading gets its own transaction; on failure it is rolled back and drawing
        ' continues with whatever symbols were already set.
        Try
            tr.Start()
            LoadFMRebar(doc, DownType, "板平法底筋")
            LoadFMRebar(doc, TopType, "板平法面筋")

            tr.Commit()
        Catch ex As Exception
            MsgBox("加载板面筋失败", 0, "提示")
            tr.RollBack()

        End Try

        Dim BasePointIdList As New List(Of ElementId)
        Dim hostBb As BoundingBoxXYZ = hoset.BoundingBox(doc.ActiveView)
        ' Centre of the host's view box in plan, lifted to the top face so annotations sit above
        ' the slab.
        Dim BasePoint As XYZ = ((hostBb.Max + hostBb.Min)) / 2
        BasePoint = New XYZ(BasePoint.X, BasePoint.Y, hostBb.Max.Z)
        ' Flips between 1 and -1 after each placed group, so successive overlap offsets go to
        ' opposite sides.
        Dim BanmianIndex As Integer = 1
        ' Unbound line along the view direction, used to measure how far each new annotation's box
        ' extends along that direction.
        Dim UpBasePointLine = Line.CreateBound(BasePoint - doc.ActiveView.ViewDirection, BasePoint + doc.ActiveView.ViewDirection)
        UpBasePointLine.MakeUnbound()
        Dim Ro As Integer = 0
        For Each itemc In GetReabrNumberDic()
            ' Each group has its own transaction, so a failure rolls back and reports only that
            ' group.
            Try
                tr.Start()
                Dim CenterCurveList As List(Of Curve) = RevitLib.RevitVersionClass.GetCenterlineCurves(doc.GetElement(itemc.Value.Item(0)), False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0)
                ' Groups whose first rebar is classed "箍筋" get no annotation.
                If (RebarDataDic.Item(itemc.Value.Item(0)).ClassName <> "箍筋") Then
                    Dim DisList As New List(Of Double)
                    banjianju(itemc.Value, DisList)

                    Dim FamilySymb As FamilySymbol = TopType
                    ' "底筋" groups use the bottom-bar symbol; every other non-hoop class uses the
                    ' top-bar symbol.
                    If RebarDataDic.Item(itemc.Value.Item(0)).ClassName = "底筋" Then FamilySymb = DownType
                    Dim resLin As Curve = CenterCurveList.Item(0)
                    ' Keeps the longest centreline segment of the group's first rebar; on equal
                    ' lengths the earlier segment wins.
                    For i = 1 To CenterCurveList.Count - 1
                        If CenterCurveList(i).Length > resLin.Length Then
                            resLin = CenterCurveList(i)
                        End If


                    Next
                    Dim rebarGroup As FamilyInstance = doc.Create.NewFamilyInstance(resLin, FamilySymb, RevitLib.RevitFloorClass.GetElemLevel(doc, hoset), Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                    Dim TrLIst As New List(Of ElementId) From {rebarGroup.Id}
                    Dim HeadName As String = Nothing
                    Dim bjNumber As String = Nothing
                    Dim jianjuString As Double = 0
                    If DisList.Count > 0 Then
                        jianjuString = DisList.Item(0)
                    End If
                    ' SelectBH fills HeadName by reference from the rebar type name.
                    BasePublicClass.SelectBH(HeadName, doc.GetElement(doc.GetElement(itemc.Value.Item(0)).GetTypeId).Name)

                    For Each item In doc.GetElement(itemc.Value.Item(0)).Parameters
                        Dim pa As Autodesk.Revit.DB.Parameter = item
                        If pa.Definition.Name = "钢筋直径" Then

                            Dim st As String = pa.AsValueString
                            bjNumber = st
                        End If
                    Next

                    ' Label built as prefix, diameter, "@", rounded spacing and count. For
                    ' example, a diameter string "10 mm" becomes "10" after each m turns into a
                    ' space and Trim runs; with spacing 150 and 8 bars the text ends "10@150
                    ' (8根)".
                    rebarGroup.GetParameters("钢筋型号（类型）").Item(0).Set(HeadName & Trim(bjNumber.Replace("m", " ")) & "@" & Math.Round(jianjuString) & " " & "(" & itemc.Value.Count & "根" & ")")
                    If TypeOf (resLin) Is Autodesk.Revit.DB.Line Then
                        ' For a straight segment, Mline runs through BasePoint parallel to it. The
                        ' move below then slides the instance perpendicular to that direction
                        ' until its midpoint lies on Mline.
                        Mline = Line.CreateBound(BasePoint + TryCast(resLin, Autodesk.Revit.DB.Line).Direction, BasePoint - TryCast(resLin, Autodesk.Revit.DB.Line).Direction)
                    Else

                        Mline = resLin
                    End If
                    Mline.MakeUnbound()
                    Dim projectPoint As XYZ = Mline.Project(resLin.Evaluate(0.5, True)).XYZPoint
                    ' Unit direction times distance, which equals projectPoint minus the midpoint:
                    ' the translation onto Mline.
                    Dim MovePoint As XYZ = (projectPoint - resLin.Evaluate(0.5, True)).Normalize * resLin.Evaluate(0.5, True).DistanceTo(projectPoint)
                    ElementTransformUtils.MoveElements(doc, TrLIst, MovePoint)
                    ' Perpendicular offset of 500 mm, converted to Revit's internal feet at 304.8
                    ' mm per foot.
                    Dim ne As XYZ = BasePublicClass.liverticalne(doc, resLin) * 500 / 304.8

                    Dim d As XYZ = Nothing
                    Dim bb As BoundingBoxXYZ = rebarGroup.BoundingBox(doc.ActiveView)
                    ' A flat box projects to one point on the view-direction line, so the view
                    ' direction itself is used. Otherwise the Min-to-Max direction is used, and
                    ' the box is then grown 1 ft each way along it.
                    If DrawDimensionsProlife.IsSameXyz(UpBasePointLine.Project(bb.Max).XYZPoint, UpBasePointLine.Project(bb.Min).XYZPoint, 0.001) Then

                        d = UpBasePointLine.Direction
                    Else
                        d = (UpBasePointLine.Project(bb.Max).XYZPoint - UpBasePointLine.Project(bb.Min).XYZPoint).Normalize
                    End If
                    bb.Max = bb.Max + d * 1
                    bb.Min = bb.Min - d * 1
                    ' Only annotations placed earlier in this run, held in BasePointIdList, are
                    ' tested for overlap.
                    Dim ELeColl As IList(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(doc, bb, BasePointIdList)
                    For Each item In ELeColl
                        Dim ff As FamilyInstance = item
                        ' Each parallel overlapping annotation moves the new one again, so two
                        ' overlaps shift it 1000 mm.
                        If BasePublicClass.IsParallelLine(CType(ff.Location, LocationCurve).Curve, resLin) Then

                            ElementTransformUtils.MoveElements(doc, TrLIst, ne * BanmianIndex)
                        Else

                        End If
                    Next
                    BanmianIndex = -BanmianIndex

                    BasePointIdList.Add(rebarGroup.Id)

                Else

                End If
                tr.Commit()
            Catch ex As Exception
                If tr.GetStatus() = TransactionStatus.Started Then tr.RollBack()
                MsgBox(ex.Message, 0, "提示")
            End Try

        Next
    End Sub
    ''' <summary>
    ''' Finds each rebar's longest centreline segment and measures the perpendicular distance from
    ''' its start point to the previous rebar's unbound longest segment. Distinct distances, rounded
    ''' to 0.001 ft, are gathered with a leading 0. The largest, in whole millimetres, is appended
    ''' to jianjudis. For example, gaps of 0.4921 ft round to 0.492, and 0.492 × 304.8 = 149.96
    ''' becomes 150.
    ''' </summary>
    Public Shared Sub banjianju(RebarIdList As List(Of ElementId), jianjudis As List(Of Double))
        Dim djdis As New List(Of Double)
        Dim allcuves As New List(Of Curve)
        Dim disList As New List(Of Double)
        Dim pdCurve As Curve = Nothing

        For si = 0 To RebarIdList.Count - 1
            ' doc is used from a Shared method, so it must be a Shared member and is one document
            ' for all instances.
            Dim rb As Rebar = doc.GetElement(RebarIdList.Item(si))
            allcuves = RevitLib.RevitVersionClass.GetCenterlineCurves(rb, False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0)
            Dim maxLn As Double = 0
            Dim maxCurve As Curve = Nothing
            For i = 0 To allcuves.Count - 1
                '获取最长的线
                If maxLn < allcuves(i).Length Then
                    maxLn = allcuves(i).Length
                    maxCurve = allcuves(i)
                End If

            Next
            ' The first bar only contributes 0, so a one-bar group yields spacing 0.
            If si = 0 Then
                disList.Add(0)
            Else
                ' Unbounding the previous curve makes the projection give the distance to its
                ' infinite line rather than to an endpoint.
                pdCurve.MakeUnbound()
                Dim mji As Double = pdCurve.Project(maxCurve.GetEndPoint(0)).XYZPoint.DistanceTo(maxCurve.GetEndPoint(0))
                djdis.Add(Math.Round(mji, 3))
                If Not disList.Contains(Math.Round(mji, 3)) Then
                    disList.Add(Math.Round(mji, 3))

                End If
            End If
            pdCurve = maxCurve
        Next
        '冒泡排序判断间距
        '对djdis进行从小到大排序
        For j = 0 To djdis.Count - 2
            For t = 0 To djdis.Count - 2
                If (djdis.Item(t) > djdis.Item(t + 1)) Then
                    Dim p As Double = djdis.Item(t)
                    djdis.Item(t) = djdis.Item(t + 1)
                    djdis.Item(t + 1) = p
                End If
            Next
        Next
        Dim t1 = 0
        Dim t2 = 0
        Dim NewJianju As Double = 0
        ' Converts each distinct gap from feet to rounded millimetres and keeps the maximum.
        For Each item As Double In disList
            Dim h = Math.Round(item * 304.8, 0)
            If NewJianju < h Then

                NewJianju = h
            End If
        Next
        jianjudis.Add(NewJianju)
    End Sub
    ''' <summary>
    ''' Adds one RebarClassData per host rebar not yet in RebarDataDic, so repeat calls only add
    ''' rebars that are new. Hoops become "箍筋", JudgeBan classifies the rest, and "侧面筋" is only the
    ''' initial default. The bar number comes from the "钢筋编号" parameter, or is empty when it is
    ''' absent or null.
    ''' </summary>
    Public Overrides Sub GetRabarType()
        For Each rb In HostRebarList
            If RebarDataDic.ContainsKey(rb.Id) Then
                Continue For
            End If
            Dim BarNumber As String = ""

            If rb.GetParameters("钢筋编号") IsNot Nothing AndAlso rb.GetParameters("钢筋编号").Count > 0 Then
                BarNumber = rb.GetParameters("钢筋编号")(0).AsString
            End If
            Dim ClassName As String = "侧面筋"
            '判断是否为箍筋
            If PublicClass.GetIsHoop(rb) Then
                ClassName = "箍筋"
            Else

                ClassName = BasePublicClass.JudgeBan(rb, doc, doc.GetElement(hostId))

            End If


            Dim f As New RebarClassData
            f.ClassName = ClassName
            If BarNumber Is Nothing Then
                BarNumber = ""
            End If
            f.RebarNumber = BarNumber
            f.RebarId = rb.Id
            RebarDataDic.Add(rb.Id, f)
        Next

    End Sub


End Class
