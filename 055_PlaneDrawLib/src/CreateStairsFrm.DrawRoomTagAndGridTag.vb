' Helpers for a stair section form that gather and annotate a stair's surroundings. TransformBox
' builds a section box around one flight from the stair's plan box and rewrites the caller's box
' in a permuted axis order. DrawRoomTag and FilterWall read that permuted box back. They tag or
' select rooms and walls, record each group of ids in sc.ViewInf(index) under a category key, and
' add selected ids to IdCol1. ShowMsgbox reads those recorded groups to report which component
' types the view lacks. DrawGridTag dimensions between the outermost grids inside its own
' transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.Data.Helpers
Imports DevExpress.XtraEditors.Repository
Imports RevitLibIxreVik

Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form

#Region "属性"

#End Region

    ''' <summary>
    ''' Joins the names of empty groups with commas, in the order stair beam, slab, stair, then
    ''' wall. For example, if only the 楼梯梁 and 楼梯 groups are empty, the label is "楼梯梁,楼梯". Every key
    ''' read here must already be in InfDic; a missing key throws, and the Catch block shows that
    ''' error.
    ''' </summary>
    Private Sub ShowMsgbox(ByVal InfDic As Dictionary(Of String, List(Of ElementId)),
                             ByVal Viewpm As ViewSection)
        Try
            Dim LabelText As String = ""
            Dim IfCaseList As New List(Of String) From {"楼梯梁", "现浇板", "楼梯"}
            For Each itm In IfCaseList
                If InfDic(itm).Count = 0 Then
                    ' Changing the loop variable only changes the word used in the label; InfDic
                    ' is still read with the original key.
                    If itm = "现浇板" Then
                        itm = "楼板"
                    End If
                    If LabelText = "" Then
                        LabelText = itm
                    Else
                        LabelText = LabelText & "," & itm
                    End If
                End If
            Next
            ' Walls count as missing only when all four wall groups are empty.
            If InfDic("砼内墙").Count = 0 AndAlso InfDic("砼外墙").Count = 0 _
            AndAlso InfDic("砌体外墙").Count = 0 AndAlso InfDic("砌体内墙").Count = 0 Then
                If LabelText = "" Then
                    LabelText = "墙"
                Else
                    LabelText = LabelText & ",墙"
                End If
            End If
            If Not LabelText = "" Then
                ' Only the first label recorded for a view name is kept.
                If Not DrawingEleDic.ContainsKey(Viewpm.Name) Then
                    DrawingEleDic.Add(Viewpm.Name, LabelText)
                End If

                ' The prompt appears only when CreateList is empty and the shared PromptFrm.IsShow
                ' flag is set. The form is disposed either way.
                If CreateList.Count = 0 Then
                    Dim prform As New PromptFrm
                    If PromptFrm.IsShow = True Then
                        ' The message drops "临时" from the view name and removes every space from
                        ' the whole text.
                        prform.Label1.Text = String.Concat(Viewpm.Name.Replace("临时", ""), "视图中缺少", LabelText, "构件。").Replace(" ", "")
                        prform.ShowDialog()
                    End If
                    prform.Dispose()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace, MsgBoxStyle.Information, "提示")
        End Try

    End Sub

    ''' <summary>
    ''' sectionBox must use the permuted layout that TransformBox writes: its X holds local Y, its Y
    ''' holds local Z and its Z holds local X.
    ''' </summary>
    Private Sub DrawRoomTag(ByVal Viewpm As View, ByVal index As Integer, ByRef sc As Staircases,
                            ByRef IdCol1 As List(Of ElementId), ByVal sectionBox As BoundingBoxXYZ)
        Dim cas As Categories = doc.Settings.Categories
        Dim cacRoom As Category = cas(BuiltInCategory.OST_RoomReference)
        ' Hides the room reference category in this view before tagging.
        Call RevitLibIxreVik.RevitVersionClass.SetVisibility(Viewpm, cacRoom, False)
        Dim sectionBox2 As BoundingBoxXYZ = sc.Box
        Dim Idlist As New List(Of ElementId)
        Dim tempList = (New FilteredElementCollector(doc, Viewpm.Id)).OfCategory(BuiltInCategory.OST_Rooms).ToElements.ToList
        Dim EquIdList1 As New List(Of ElementId)
        For Each rm As Element In tempList
            ' The room's centre is taken from its bounding box in the active view, then moved into
            ' the flight's local frame.
            Dim Rmbox As BoundingBoxXYZ = rm.get_BoundingBox(doc.ActiveView)
            Dim RoomPoint = sc.transfrom(index).Inverse.OfPoint(New XYZ((Rmbox.Min.X + Rmbox.Max.X) / 2,
                                                                        (Rmbox.Min.Y + Rmbox.Max.Y) / 2,
                                                                        (Rmbox.Min.Z + Rmbox.Max.Z) / 2))
            ' Each local coordinate is compared with the permuted component of sectionBox. The
            ' comparisons are strict, so a centre lying exactly on a face is left out.
            If sectionBox.Max.Y > RoomPoint.X AndAlso sectionBox.Min.Y < RoomPoint.X AndAlso
                sectionBox.Max.Z > RoomPoint.Y AndAlso sectionBox.Min.Z < RoomPoint.Y AndAlso
                sectionBox.Max.X > RoomPoint.Z AndAlso sectionBox.Min.X < RoomPoint.Z Then
                EquIdList1.Add(rm.Id)
            End If
        Next
        ' TagRoom receives Idlist. The rooms themselves are then appended, so the list stored
        ' under "房间" also holds the room ids.
        Call TagRoom(EquIdList1, sc.transfrom(index), Viewpm, doc, Idlist)
        Idlist.AddRange(EquIdList1)
        sc.ViewInf(index).Add("房间", Idlist)
        ' The ids are added to the shared collection only when the room-name option is checked.
        If RoomName.Checked = True Then
            IdCol1.AddRange(Idlist)
        End If
    End Sub

    ''' <summary>
    ''' Returns the first-column text of each checked direct child of node. Deeper descendants are
    ''' not visited.
    ''' </summary>
    Public Shared Function EleShow(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode) As List(Of String)
        Dim EleList1 As New List(Of String)
        For Each myc As Object In node.Nodes
            If myc.Checked Then
                EleList1.Add(myc.GetDisplayText(0))
            End If
        Next
        Return EleList1
    End Function

    ''' <summary>
    ''' 304.8 converts millimetres to Revit's internal feet, so 600 / 304.8 is a 600 mm margin. All
    ''' three branches share the same local X range, taken from the stair plan box.
    ''' </summary>
    Private Function TransformBox(ByRef tempBox As BoundingBoxXYZ, ByVal index As Integer,
                                  ByVal sc As Staircases) As BoundingBoxXYZ
        Dim transform1 As Transform = SetTransfrom(tempBox)
        ' The stair plan box supplies X and Y, and the caller's box supplies Z. The corners are
        ' then moved into the section frame.
        Dim Pt1 As XYZ = transform1.Inverse.OfPoint(New XYZ(sc.Box.Min.X, sc.Box.Min.Y, tempBox.Min.Z))
        Dim Pt2 As XYZ = transform1.Inverse.OfPoint(New XYZ(sc.Box.Max.X, sc.Box.Max.Y, tempBox.Max.Z))
        Dim midPoint As XYZ = transform1.Inverse.OfPoint(New XYZ((sc.Box.Max.X + sc.Box.Min.X) / 2,
                                                                 (sc.Box.Max.Y + sc.Box.Min.Y) / 2, tempBox.Max.Z))
        Dim pmin As New XYZ(Math.Min(Pt1.X, Pt2.X), Math.Min(Pt1.Y, Pt2.Y), Math.Min(Pt1.Z, Pt2.Z))
        Dim pmax As New XYZ(Math.Max(Pt1.X, Pt2.X), Math.Max(Pt1.Y, Pt2.Y), Math.Max(Pt1.Z, Pt2.Z))
        Dim SecBox As New BoundingBoxXYZ
        SecBox.Transform = transform1
        ' This branch applies when the section's X axis is within 5° of world -Y.
        If tempBox.Transform.BasisX.AngleTo(XYZ.BasisY.Negate) < 5 / 180 * Math.PI Then
            ' The margin is added to each plan extent. For example, a stair box 3000 mm wide in X
            ' gives w = 3600 mm, about 11.81 ft.
            Dim w As Double = sc.Box.Max.X - sc.Box.Min.X + 600 / 304.8
            Dim y As Double = sc.Box.Max.Y - sc.Box.Min.Y + 600 / 304.8
            ' Takes the midpoint of this flight's curve at normalized parameter 0.5. Its local Z
            ' becomes the lower bound of the box's depth.
            Dim midpname As XYZ = transform1.Inverse.OfPoint(sc.DirectionDic.Values.ToList(index).Evaluate(0.5, True))
            SecBox.Min = New XYZ(pmin.X, midPoint.Y - y / 2, midpname.Z)
            SecBox.Max = New XYZ(pmax.X, midPoint.Y + y / 2, midPoint.Z + w / 2)
            ' Rewrites the caller's box in the order (local Y, local Z, local X).
            tempBox.Min = New XYZ(midPoint.Y - y / 2, midpname.Z, pmin.X)
            tempBox.Max = New XYZ(midPoint.Y + y / 2, midPoint.Z + w / 2, pmax.X)
        ElseIf tempBox.Transform.BasisX.AngleTo(XYZ.BasisX) < 5 / 180 * Math.PI Then
            Dim w As Double = sc.Box.Max.X - sc.Box.Min.X + 600 / 304.8
            Dim y As Double = sc.Box.Max.Y - sc.Box.Min.Y + 600 / 304.8
            Dim midpname As XYZ = transform1.Inverse.OfPoint(sc.DirectionDic.Values.ToList(index).Evaluate(0.5, True))
            SecBox.Min = New XYZ(pmin.X, midPoint.Y - w / 2, midpname.Z)
            SecBox.Max = New XYZ(pmax.X, midPoint.Y + w / 2, midPoint.Z + y / 2)
            tempBox.Min = New XYZ(midPoint.Y - w / 2, midpname.Z, pmin.X)
            tempBox.Max = New XYZ(midPoint.Y + w / 2, midPoint.Z + y / 2, pmax.X)
        Else
            ' For any other direction, the width is the flight length plus 1400 mm on each side,
            ' and the depth extends 2000 mm past midPoint.
            Dim L1 As Double = sc.DirectionDic.Values.ToList(index).Length
            Dim midpname As XYZ = transform1.Inverse.OfPoint(sc.DirectionDic.Values.ToList(index).Evaluate(0.5, True))
            SecBox.Min = New XYZ(pmin.X, midPoint.Y - L1 / 2 - 1400 / 304.8, midpname.Z)
            SecBox.Max = New XYZ(pmax.X, midPoint.Y + L1 / 2 + 1400 / 304.8, midPoint.Z + 2000 / 304.8)
            tempBox.Min = New XYZ(midPoint.Y - L1 / 2 - 1400 / 304.8, midpname.Z, pmin.X)
            tempBox.Max = New XYZ(midPoint.Y + L1 / 2 + 1400 / 304.8, midPoint.Z + 2000 / 304.8, pmax.X)
        End If
        Return SecBox
    End Function

    ''' <summary>
    ''' Returns the first ViewPlan in GetElementsAtBD's order whose CropBox is not Nothing, or
    ''' Nothing if there is none.
    ''' </summary>
    Public Shared Function GetViewPlane(ByVal doc As Document) As Autodesk.Revit.DB.ViewPlan
        Dim massle As System.Collections.Generic.List(Of Autodesk.Revit.DB.Element) = RevitLibIxreVik.RevitClass.GetElementsAtBD(doc)
        Dim pc As Autodesk.Revit.DB.ViewPlan = Nothing
        Dim i As Integer
        Dim massl As Integer = massle.Count - 1
        For i = 0 To massl
            If TypeOf massle(i) Is Autodesk.Revit.DB.ViewPlan Then
                If CType(massle(i), Autodesk.Revit.DB.View).CropBox IsNot Nothing Then
                    pc = CType(massle(i), Autodesk.Revit.DB.ViewPlan)
                    Exit For
                End If
            End If
        Next
        Return pc
    End Function

    ''' <summary>
    ''' Because the loop never exits early, the last sheet with a matching name wins. If no sheet
    ''' matches, needpic keeps whatever the caller passed in.
    ''' </summary>
    Public Shared Sub GetPic(ByVal doc As Document, ByVal viewname As String,
                              ByRef needpic As ViewSheet)
        Dim allSheet As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(ViewSheet)).ToList()
        For Each e As Element In allSheet
            If e.Name = viewname Then
                needpic = e
            End If
        Next
    End Sub

    Private Sub FilterWall(ByVal doc As Document, ByVal Viewpm As ViewSection, ByRef IdCol1 As List(Of ElementId),
                            ByVal index As Integer, ByVal EleShowList As List(Of String),
                            ByVal tempbox As BoundingBoxXYZ, ByVal sc As Staircases)
        ' Undoes the permuted layout: X comes from tempbox Y, Z comes from tempbox X, and Y runs
        ' from the middle of tempbox's Z range to its top. Only the upper half of that range is
        ' tested.
        Dim secBox As New BoundingBoxXYZ
        secBox.Transform = sc.transfrom(index)
        secBox.Min = New XYZ(tempbox.Min.Y, (tempbox.Min.Z + tempbox.Max.Z) / 2, tempbox.Min.X)
        secBox.Max = New XYZ(tempbox.Max.Y, tempbox.Max.Z, tempbox.Max.X)

        Dim cwtwxw As List(Of ElementId) =
            RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "砌体外墙", Viewpm).Select(Function(x) x.Id).ToList
        Dim cwtwnw As List(Of ElementId) =
            RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "砌体内墙", Viewpm).Select(Function(x) x.Id).ToList
        Dim zwwxw As List(Of ElementId) =
        RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "砼外墙", Viewpm).Select(Function(x) x.Id).ToList
        Dim zwwnw As List(Of ElementId) =
        RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "砼内墙", Viewpm).Select(Function(x) x.Id).ToList

        cwtwxw = FilterWallByTransf(doc, cwtwxw, sc.transfrom(index), secBox)
        cwtwnw = FilterWallByTransf(doc, cwtwnw, sc.transfrom(index), secBox)
        zwwxw = FilterWallByTransf(doc, zwwxw, sc.transfrom(index), secBox)
        zwwnw = FilterWallByTransf(doc, zwwnw, sc.transfrom(index), secBox)

        ' All four wall groups are always recorded, even when empty, so ShowMsgbox can test each
        ' key. One show option controls both masonry groups, and one controls both concrete
        ' groups.
        sc.ViewInf(index).Add("砌体外墙", cwtwxw)
        If EleShowList.Contains("砌体墙") = True Then
            IdCol1.AddRange(cwtwxw)
        End If
        sc.ViewInf(index).Add("砌体内墙", cwtwnw)
        If EleShowList.Contains("砌体墙") = True Then
            IdCol1.AddRange(cwtwnw)
        End If
        sc.ViewInf(index).Add("砼外墙", zwwxw)
        If EleShowList.Contains("砼墙") = True Then
            IdCol1.AddRange(zwwxw)
        End If
        sc.ViewInf(index).Add("砼内墙", zwwnw)
        If EleShowList.Contains("砼墙") = True Then
            IdCol1.AddRange(zwwnw)
        End If
    End Sub

    ''' <summary>
    ''' Keeps walls that run roughly along the section's Y axis without any box test. Other walls
    ''' are kept only if their extent overlaps tempBox.
    ''' </summary>
    Private Function FilterWallByTransf(ByVal doc As Document, ByVal EleList As List(Of ElementId),
                                        ByVal ptransform As Transform, ByVal tempBox As BoundingBoxXYZ) As List(Of ElementId)
        Dim returnList As New List(Of ElementId)
        For Each itm In EleList
            Dim el = doc.GetElement(itm)
            Dim LocationCurve = CType(el.Location, LocationCurve).Curve
            If LocationCurve.IsCyclic = False Then
                Dim dir As XYZ = CType(LocationCurve, Line).Direction
                ' A 30° tolerance in either direction along ±BasisY counts as parallel.
                If dir.AngleTo(ptransform.BasisY) < 30 / 180 * Math.PI Then
                    returnList.Add(itm)
                    Continue For
                ElseIf dir.AngleTo(ptransform.BasisY.Negate) < 30 / 180 * Math.PI Then
                    returnList.Add(itm)
                    Continue For
                End If
            End If
            Dim elementBox = el.get_BoundingBox(doc.ActiveView)
            Dim pt1 As XYZ = Nothing
            Dim pt2 As XYZ = Nothing
            ' GetMinMaxByEdgeAndTranf fills pt1 and pt2 by reference. If either stays Nothing, the
            ' wall is dropped.
            GetMinMaxByEdgeAndTranf(doc, ptransform, itm, pt1, pt2)
            If pt1 Is Nothing OrElse pt2 Is Nothing Then
                Continue For
            End If
            Dim ckBox As New BoundingBoxXYZ
            ckBox.Transform = ptransform
            ' The check box takes X and Y from the edge extents and Z from the wall's active-view
            ' bounding box.
            ckBox.Max = New XYZ(pt2.X, pt2.Y, elementBox.Max.Z)
            ckBox.Min = New XYZ(pt1.X, pt1.Y, elementBox.Min.Z)
            If RevitLibIxreVik.RevitClass.IsTwoBoundingBoxIntersect(tempBox, ckBox) = True Then
                returnList.Add(itm)
            End If
        Next
        Return returnList
    End Function

    ''' <summary>
    ''' Dimensions between the first and last grid after sorting. At least two grids are needed;
    ''' otherwise only a message is shown.
    ''' </summary>
    Public Shared Sub DrawGridTag(ByVal doc As Document, ByVal listGrids As List(Of Grid), ByVal p1 As XYZ, ByVal p2 As XYZ,
                                   ByVal Viewpm As View, ByVal ts As Autodesk.Revit.DB.Transaction,
                                   ByVal DimensionTypeGrid As DimensionType, ByVal ptransform As Transform,
                                   ByRef plist As List(Of ElementId))
        Dim P0 As XYZ = Nothing
        Dim P21 As XYZ = ptransform.OfPoint(p2)
        Dim P11 As XYZ = ptransform.OfPoint(p1)
        ' pg is the component-wise minimum of the two transformed points. It is both the sorting
        ' reference and the base of the dimension line.
        Dim pg As XYZ = New XYZ(Math.Min(P21.X, P11.X), Math.Min(P21.Y, P11.Y), Math.Min(P21.Z, P11.Z))
        If listGrids.Count > 1 Then
            ' Existing dimensions in the view are collected before the new one is created. After
            ' IsArchitecture filters them, DeleDimsion removes them inside the same transaction.
            Dim Qmidstam As List(Of Element) = (New FilteredElementCollector(doc, Viewpm.Id)).OfCategory(BuiltInCategory.OST_Dimensions).ToElements.ToList
            If Qmidstam IsNot Nothing AndAlso Qmidstam.Count > 0 Then
                Qmidstam = Qmidstam.Where(AddressOf IsArchitecture).ToList
            End If
            Dim gridDir As XYZ = CType(listGrids(0).Curve, Line).Direction
            P0 = ptransform.BasisX
            listGrids = listGrids.OrderBy(Function(x) PlaneDrawLib.TagDirectionTwo.ConPtDir(x.Curve, pg)).ToList
            listGrids = RemoveGrid(listGrids, ptransform)
            ' The dimension line runs along the transform's X axis, 900 mm below pg.
            Dim l As Line = Line.CreateUnbound(New XYZ(pg.X, pg.Y, pg.Z - 900 / 304.8), P0)
            Dim REFARR As New ReferenceArray
            REFARR.Append(New Reference(listGrids.First))
            REFARR.Append(New Reference(listGrids.Last))
            Dim [DIM] As Dimension = Nothing
            ' The transaction is started here, so ts must not already be open. If it fails, it is
            ' rolled back and DIM stays Nothing.
            Try
                ts.Start("绘制轴网标注")
                [DIM] = doc.Create.NewDimension(Viewpm, l, REFARR, DimensionTypeGrid)
                RevitLibIxreVik.RevitDBOClass.AddProperty([DIM], RevitLibIxreVik.RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
                DeleDimsion(doc, Qmidstam, "")
                ts.Commit()
            Catch ex As Exception
                ts.RollBack()
                MsgBox(ex.Message & ex.StackTrace)
            End Try
            ' Runs only after a successful commit. It stores the id in plist and sets the tag
            ' values, including the function name "楼梯剖图轴网尺寸标注".
            If [DIM] IsNot Nothing Then
                plist.Add([DIM].Id)
                RevitLibIxreVik.RevitDBOClass.SetEntityValue([DIM], "描述", "", doc)
                RevitLibIxreVik.RevitDBOClass.SetEntityValue([DIM], "所属功能", "楼梯剖图轴网尺寸标注", doc)
                RevitLibIxreVik.RevitDBOClass.SetEntityValue([DIM], "所属id", "", doc)
            End If
        Else
            MsgBox("未找到两个平行的轴线!", MsgBoxStyle.Information, "提示")
        End If
    End Sub
End Class
