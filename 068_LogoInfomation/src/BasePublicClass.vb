' Builds rebar drawings for selected structural hosts such as columns, walls, beams and slabs: it
' groups the model's rebar by host, wraps each host in a ColumnClass, WallClass, BeamClass or
' BoardClass object, and isolates and tags them in a view. PoleTag and BathLogo are the entry
' points. Both build a list of HostRebarDataClass objects and pass it to CreateIntag, which
' isolates and tags in separate transactions and then calls DrawingTable. DrawingTable duplicates
' a plan view, GetReabrInfo turns each host's rebar groups into schedule rows (reading and
' inserting pub_Rebar_Info records through the shared database object), and DrawTable draws those
' rows as detail lines and text notes. Display settings come from the shared
' PublicClass.RebarTableStteingDic, and the remaining helpers classify bars as top or bottom from
' face distances or place dimension chains along runs of line elements.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils.Extensions
Imports Func
Imports RevitGeometryLib.GeometryGraphy

''' <summary>
''' Every member is Shared and the class holds no fields, so all state lives in the Revit document,
''' in PublicClass settings and in the shared database object.
''' </summary>
Public Class BasePublicClass
    ''' <summary>
    ''' Labels each nonzero segment length with a letter and inserts the angle between consecutive
    ''' straight segments, e.g. lengths {300, 0, 450} with a right angle give "A=300,AB=90°;B=450".
    ''' listLen must be index-aligned with the rebar's centerline curves, because listNum positions
    ''' are used to pick curves from reCurveList.
    ''' </summary>
    Public Shared Function GetRebarTag(ByVal rEle As Rebar, ByVal listLen As List(Of Double)) As String
        '参考dim表
        Dim reCurveList = BasePublicClass.GetRebarCurve(rEle, FuncIxreVik.PubModule.doc, FuncIxreVik.PubModule.doc.ActiveView)
        Dim listString As String = ""
        Dim listNum As New List(Of Integer)
        ' 65 is ASCII "A"; each nonzero length takes the next letter, so the second kept segment
        ' is "B" and so on.
        Dim word As Integer = 65 '31多段标注，
        Dim listText As New List(Of String)
        For i = 0 To listLen.Count - 1
            ' A zero length gets no letter, and its curve is never used in an angle pair, so
            ' merged segments drop out of the label.
            If listLen(i) = 0 Then Continue For
            listNum.Add(i)
            Dim str As String = System.Text.Encoding.ASCII.GetString(New Byte() {word})
            listText.Add(str & "=" & listLen(i).ToString & ",")
            word = word + 1
        Next
        ' Reset so the angle labels reuse the same letters the lengths received, letter word+i
        ' matching the i-th kept segment.
        word = 65
        Dim angleCount As Integer = 0
        ' Walks consecutive kept segments; with fewer than two nonzero lengths the loop body never
        ' runs and no angle is added.
        For i = 0 To listNum.Count - 2
            Dim cur1 = reCurveList(listNum(i))
            Dim cur2 = reCurveList(listNum(i + 1))
            ' Only line-to-line pairs get an angle; a pair that includes an arc is silently
            ' skipped.
            If TypeOf cur1 Is Line AndAlso TypeOf cur2 Is Line Then
                Dim liAngle As Double = CType(cur1, Line).Direction.Normalize.AngleTo(CType(cur2, Line).Direction.Normalize())
                ' AngleTo returns radians between 0 and π, so the value after conversion lies
                ' between 0 and 180 degrees, rounded to three decimals.
                liAngle = Math.Round((liAngle * 180 / Math.PI), 3, MidpointRounding.AwayFromZero)
                ' Two adjacent letters name the corner, e.g. i = 0 gives "AB" and i = 1 gives
                ' "BC".
                Dim str As String = System.Text.Encoding.ASCII.GetString(New Byte() {word + i}) & System.Text.Encoding.ASCII.GetString(New Byte() {word + i + 1}) & "=" & liAngle.ToString
                ' Each angle goes right after its first segment. Position i+1 plus the number of
                ' angles already inserted always follows that segment's length entry.
                listText.Insert(i + 1 + angleCount, str & "°" & ";")
                angleCount = angleCount + 1
            End If
        Next
        For j = 0 To listText.Count - 1
            listString = listString & listText(j)
        Next
        ' Every angle entry is inserted before a later length entry, so the list always ends with
        ' a length and only its trailing comma needs trimming; an empty listLen returns "".
        listString = listString.TrimEnd(",")
        Return listString
    End Function

    ''' <summary>
    ''' Tags rebar for the currently selected hosts of one kind. Only hosts that actually carry
    ''' rebar get a data object, and the kind is chosen by typeClassName ("柱", "墙", "梁" or "板"); any
    ''' other value produces an empty list.
    ''' </summary>
    Public Shared Sub PoleTag(ByVal doc As Document, ByVal uidoc As UIDocument, ByVal typeIdList As List(Of Integer), ByVal typeClassName As String)
        Dim TagNames As String = ""
        Dim IsTt As Boolean = False

        ' The selection is filtered by the category ids in typeIdList; an empty or missing
        ' selection ends the command before any configuration is read.
        Dim ListId As List(Of ElementId) = PublicClass.GetSelectIdList(doc, uidoc, typeIdList)
        If ListId Is Nothing OrElse ListId.Count = 0 Then
            Return
        End If
        ' TagNames is expected to be filled here and is later used as the view name; if it is
        ' still empty, nothing is created.
        PublicClass.GetViewConfigure(doc, typeClassName, TagNames, IsTt)

        If TagNames = "" Then
            Return
        End If

        Dim selectColumnList As New List(Of Element)

        For Each eleid As ElementId In ListId
            selectColumnList.Add(doc.GetElement(eleid))
        Next

        '获取钢筋
        Dim rebarIdList = (New FilteredElementCollector(doc)).OfClass(GetType(Rebar)).ToElementIds()

        ' Maps host id to its rebar. Its iteration order follows the order in which the collector
        ' first meets each host, not the selection order.
        Dim rebarOnColumnDic As New Dictionary(Of ElementId, List(Of Rebar))

        ' Every Rebar in the document is scanned, and only those hosted by a selected element are
        ' kept.
        For Each id In rebarIdList
            Dim ele = doc.GetElement(id)
            Dim rEle = CType(doc.GetElement(id), Rebar)
            Dim hostid = rEle.GetHostId
            If Not ListId.Contains(hostid) Then
                Continue For
            End If
            If Not rebarOnColumnDic.ContainsKey(hostid) Then
                rebarOnColumnDic.Add(hostid, New List(Of Rebar))
            End If
            rebarOnColumnDic(hostid).Add(ele)
        Next

        Dim columnObjList As New List(Of HostRebarDataClass)
        ' Exactly one HostRebarDataClass subtype is created per host, depending on typeClassName.
        For Each kvp As KeyValuePair(Of ElementId, List(Of Rebar)) In rebarOnColumnDic
            If typeClassName = "柱" Then
                Dim col As New ColumnClass(doc, kvp.Key, kvp.Value)
                columnObjList.Add(col)

            ElseIf typeClassName = "墙" Then
                Dim wall As New WallClass(doc, kvp.Key, kvp.Value)

                columnObjList.Add(wall)

            ElseIf typeClassName = "梁" Then
                Dim beam As New BeamClass(doc, kvp.Key, kvp.Value)
                columnObjList.Add(beam)
            ElseIf typeClassName = "板" Then
                Dim Board As New BoardClass(doc, kvp.Key, kvp.Value)
                columnObjList.Add(Board)
            End If
        Next

        ' Scale 0 is passed through to PublicClass.CreateView for this entry point.
        CreateIntag(doc, uidoc, columnObjList, TagNames, 0)
    End Sub

    ''' <summary>
    ''' Prepares the named view for the given hosts, then isolates, tags and schedules their rebar.
    ''' One Transaction object is started and committed three times, so isolation, tag-type lookup
    ''' and tag creation each succeed or roll back on their own. DrawingTable runs even if an
    ''' earlier step failed.
    ''' </summary>
    Public Shared Sub CreateIntag(doc As Document, uiDoc As UIDocument, columnObjList As List(Of HostRebarDataClass), viewName As String, scale As Integer)
        Dim tran As New Transaction(doc, "EvenThing")

        ' The view request is made before the empty-list check, so it happens even when there are
        ' no hosts.
        PublicClass.CreateView(doc, uiDoc, viewName, scale)

        ' PublicClass.CreateView may have changed the active view; every later step works on
        ' doc.ActiveView.
        If columnObjList Is Nothing OrElse columnObjList.Count = 0 Then Return
        Dim ListType As List(Of Element) = RevitLib.GetRevitElementClass.GetElementType(doc, "出图设置")
        Dim categoryList As New List(Of BuiltInCategory)



        ' Without a "出图设置" type, categoryList stays empty and only the hosts and their rebar are
        ' isolated.
        If ListType.Count > 0 Then
            Dim zhuzuo = RevitLib.RevitDBOClass.GetPropertyValue(ListType(0), "可设置的支座", doc)
            ' The "可设置的支座" property is a comma-separated list of category names. Names not matched
            ' below are ignored, and both "结构墙" and "墙" map to walls.
            Dim zuoList = zhuzuo.Split(",")
            For Each str As String In zuoList
                Select Case str
                    Case "结构基础"
                        categoryList.Add(BuiltInCategory.OST_StructuralFoundation)
                    Case "结构柱"
                        categoryList.Add(BuiltInCategory.OST_StructuralColumns)
                    Case "结构墙", "墙"
                        categoryList.Add(BuiltInCategory.OST_Walls)
                    Case "结构框架"
                        categoryList.Add(BuiltInCategory.OST_StructuralFraming)
                    Case "常规模型"
                        categoryList.Add(BuiltInCategory.OST_GenericModel)
                End Select
            Next
        End If


        Dim newhostList As New List(Of ElementId)
        Dim newshowList As New List(Of ElementId)
        Dim oldljList As New List(Of ElementId)


        For Each host As HostRebarDataClass In columnObjList
            newhostList.Add(host.hostId)
            Dim hostele As Element = doc.GetElement(host.hostId)
            ' Only hosts for which this hash-code comparison with the structural framing category
            ' matches get neighbouring support elements added to the isolation set.
            If BuiltInCategory.OST_StructuralFraming.GetHashCode = hostele.Category.GetHashCode Then
                Dim hostBox As BoundingBoxXYZ = doc.GetElement(host.hostId).BoundingBox(doc.ActiveView)
                ' The box grows by 0.03 internal units in X and Y only, so supports that merely
                ' touch the host are still caught; Z is left unchanged.
                hostBox.Max = hostBox.Max + New XYZ(0.03, 0.03, 0)
                hostBox.Min = hostBox.Min - New XYZ(0.03, 0.03, 0)

                For i = 0 To categoryList.Count - 1
                    Dim elelist = RevitLib.RevitIntersectClass.GetElementByBoxAndCategory(doc, categoryList(i), hostBox)
                    Dim newlist As New List(Of ElementId)

                    For Each ele As Element In elelist
                        ' Elements whose category id equals this value are not treated as
                        ' supports.
                        If ele.Category IsNot Nothing AndAlso ele.Category.Id.IntegerValue = -2001354 Then Continue For
                        newlist.Add(ele.Id)
                    Next

                    ' Walls are kept only when they are structural; walls found under other
                    ' categories are not filtered.
                    If categoryList(i) = BuiltInCategory.OST_Walls Then
                        ' The loop runs backwards so that RemoveAt does not shift entries that
                        ' have not yet been checked.
                        For j = newlist.Count - 1 To 0 Step -1
                            Dim wall As Element = doc.GetElement(newlist(j))
                            For Each p As Parameter In wall.Parameters
                                ' The first parameter named "结构" decides: a value of 0 drops the
                                ' wall. A wall without that parameter is kept.
                                If p.Definition.Name = "结构" Then
                                    If p.AsInteger = 0 Then
                                        newlist.RemoveAt(j)
                                    End If
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                    newshowList.AddRange(newlist)
                Next
            End If

            ' The host itself and all its rebar ids are always shown, whatever its category.
            newshowList.Add(host.hostId)
            ' RebarDataDic keys are the host's rebar element ids; they are remembered separately
            ' so that they can be set solid and unobscured later.
            oldljList.AddRange(host.RebarDataDic.Keys.ToList)
            newshowList.AddRange(host.RebarDataDic.Keys.ToList)
        Next

        '删除原来的视图标记
        PublicClass.DelViewTag(doc, newhostList)


        ''临时隐藏和隔离
        Try
            ' First transaction: isolate the collected elements and make the bars display as solid
            ' and unobscured.
            tran.Start()

            ' Converting the temporary isolation to permanent makes the isolation persist in the
            ' view after the command ends.
            doc.ActiveView.IsolateElementsTemporary(newshowList)
            doc.ActiveView.ConvertTemporaryHideIsolateToPermanent()
            ' Rebar and RebarInSystem expose the same view settings through separate types, so
            ' each needs its own cast.
            For Each id In oldljList
                Dim e = doc.GetElement(id)
                If TypeOf e Is Rebar Then
                    CType(e, Rebar).SetSolidInView(doc.ActiveView, True)
                End If
                If TypeOf e Is Rebar Then
                    CType(e, Rebar).SetUnobscuredInView(doc.ActiveView, True)
                End If

                If TypeOf e Is RebarInSystem Then
                    CType(e, RebarInSystem).SetSolidInView(doc.ActiveView, True)
                End If
                If TypeOf e Is RebarInSystem Then
                    CType(e, RebarInSystem).SetUnobscuredInView(doc.ActiveView, True)
                End If
            Next

            tran.Commit()
        Catch ex As Exception
            MsgBox(ex.StackTrace, vbOKOnly, "提示")
            tran.RollBack()
        End Try

        ' If the tag-type step throws, RebarTagType stays Nothing and the 3D tag step is skipped
        ' entirely.
        Dim RebarTagType As ElementId = Nothing
        ''智能标记钢筋
        Try
            tran.Start()

            ' PublicClass.GetRebarTag runs inside a transaction, so it may create or modify the
            ' tag type it returns.
            RebarTagType = PublicClass.GetRebarTag(doc)

            tran.Commit()
        Catch ex As Exception
            MsgBox(ex.Message & vbLf & ex.StackTrace, vbOKOnly, "提示")
            tran.RollBack()
        End Try


        If Not RebarTagType Is Nothing Then
            '创建视图标记 更改为3D标记
            Try
                tran.Start()
                Dim idlst As New List(Of ElementId)
                For i = 0 To columnObjList.Count - 1
                    ' Each host appends the ids of the tags it creates to idlst, so all of them
                    ' can be retyped in one call below.
                    columnObjList(i).CreateRebar3DTag(doc, idlst)
                Next

                Element.ChangeTypeId(doc, idlst, RebarTagType)
                tran.Commit()
            Catch ex As Exception
                MsgBox(ex.Message & vbLf & ex.StackTrace, vbOKOnly, "提示")
                tran.RollBack()
            End Try
        End If

        ' The schedule is drawn in a separate plan view, whether or not tagging succeeded.
        DrawingTable(doc, columnObjList)
    End Sub

    ''' <summary>
    ''' Duplicates a plan view, hides everything in the copy and draws the rebar schedule there, so
    ''' that the table sits on a blank view.
    ''' </summary>
    Private Shared Sub DrawingTable(doc As Document, columnObjList As List(Of HostRebarDataClass))
        Dim newView As View = Nothing
        Dim tran As New Transaction(doc, "eventhing")
        Try
            tran.Start()
            Dim duplicateoption_ As Autodesk.Revit.DB.ViewDuplicateOption
            ' duplicateoption_ is never assigned, so the default value of the ViewDuplicateOption
            ' enum is what is passed to Duplicate.
            Dim colProPlan As List(Of Element) = (New Autodesk.Revit.DB.FilteredElementCollector(doc)).OfClass(GetType(ViewPlan)).ToElements
            For Each e As Element In colProPlan
                Try
                    ' Views that refuse duplication throw and are skipped; the first plan view
                    ' that can be duplicated is used.
                    newView = doc.GetElement(CType(e, View).Duplicate(duplicateoption_))
                    Exit For
                Catch ex As Exception

                End Try
            Next
            '隐藏其他图元
            Dim listelid As List(Of ElementId) = (New Autodesk.Revit.DB.FilteredElementCollector(doc, newView.Id)).ToElementIds
            ' If no plan view could be duplicated, newView is Nothing, the collector call throws,
            ' and the transaction is rolled back with a message.
            Dim Hidelist As New List(Of ElementId)
            For Each id In listelid
                Dim addhide = doc.GetElement(id)
                If addhide.CanBeHidden(newView) Then
                    Hidelist.Add(id)
                End If
            Next
            ' Every element that CanBeHidden in the copy is hidden, leaving only what cannot be
            ' hidden.
            newView.HideElements(Hidelist)
            tran.Commit()
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + ex.StackTrace, vbOKOnly, "提示")
            tran.RollBack()
        End Try

        '创建明细表
        Dim reabrInfo As New List(Of RebarDataClass)()
        ' islyj False means rows are numbered from the bars' own "钢筋编号" values and sorted by id
        ' within each host.
        reabrInfo.AddRange(BasePublicClass.GetReabrInfo(doc, columnObjList, False))
        BasePublicClass.DrawTable(reabrInfo, doc, newView)
    End Sub

    ''' <summary>
    ''' Returns the floors whose bounding boxes meet the rebar's bounding box in the active view. No
    ''' return type is declared, so the list is returned as Object and callers convert it.
    ''' </summary>
    Public Shared Function GetBanList(ByVal rebarEle As Element, ByVal doc As Document)
        ' The box comes from the active view, so the result depends on which view is current.
        Dim box = rebarEle.BoundingBox(doc.ActiveView)
        Dim floorIdList = (New FilteredElementCollector(doc)).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors).ToElementIds.ToList
        Dim eleList = RevitLib.RevitIntersectClass.GetElementByBox(doc, box, floorIdList)
        Return eleList

    End Function

    ''' <summary>
    ''' 计算钢筋的方向 是面筋还是 底筋
    ''' </summary>
    ''' <param name="r"></param>
    ''' <param name="doc"></param>
    ''' <param name="element"></param>
    ''' <returns></returns>
    Friend Shared Function JudgeBan(ByVal r As Rebar, ByVal doc As Document, element As Element) As String

        ' The result stays "" when neither branch assigns it, e.g. when no usable floor is found
        ' in the fallback.
        Dim bjString As String = ""

        ''整理钢筋

        Dim rebarLineList As List(Of Curve) = RevitLib.RevitVersionClass.GetCenterlineCurves(r, False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0)

        Dim opt As New Options()
        Dim LineList As New List(Of Curve)
        ' Only bound straight segments are kept. If the bar has none, LineList(0) throws before
        ' any classification happens.
        For Each rebarLine In rebarLineList
            If TypeOf rebarLine Is Line Then
                Dim cur As Line = rebarLine
                If cur.IsBound Then
                    LineList.Add(CType(rebarLine, Curve))
                End If
            End If
        Next

        ' -9000 is lower than any length, so the first line always becomes the current longest.
        Dim longLen As Double = -9000
        Dim longCurve As Curve = Nothing
        If TypeOf LineList(0) Is Line Then

            For i = 0 To LineList.Count - 1
                If LineList(i).Length > longLen Then
                    longLen = LineList(i).Length
                    longCurve = LineList(i)
                End If
            Next
            ' The normalized parameter 0.5 gives the midpoint of the longest straight leg, which
            ' is the point that gets classified.
            Dim midXyz = longCurve.Evaluate(0.5, True)

            ' Only the first face returned by each helper is used as the host's top or bottom
            ' face.
            Dim bottomFace = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, element)(0) ''底部面
            Dim topFace = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, element)(0) ''上部面
            Dim upPro = topFace.Project(midXyz)
            Dim downPro = bottomFace.Project(midXyz)
            ' Both projections must land on the faces. If either misses, the decision falls back
            ' to intersecting floors.
            If upPro IsNot Nothing And downPro IsNot Nothing Then
                Dim upLen As Double = Line.CreateBound(topFace.Project(midXyz).XYZPoint, midXyz).Length
                Dim downLen As Double = Line.CreateBound(bottomFace.Project(midXyz).XYZPoint, midXyz).Length
                ' Farther from the top than from the bottom means a bottom bar, e.g. 0.2 from the
                ' top and 0.05 from the bottom gives "底筋". Equal distances give "面筋".
                If upLen > downLen Then
                    bjString = "底筋"
                Else
                    bjString = "面筋"
                End If
            Else


                ' Fallback: the bar is compared against the first floor it overlaps that has
                ' nonzero volume.
                Dim floorEleList As List(Of Element) = BasePublicClass.GetBanList(r, doc)
                For Each ele In floorEleList
                    ' Floors with a "体积" value of 0 are skipped; floors that lack the parameter
                    ' are still used.
                    If ele.GetParameters("体积").Count > 0 Then
                        If ele.GetParameters("体积")(0).AsDouble = 0 Then
                            Continue For
                        End If
                    End If
                    Dim bottomFacePlan As PlanarFace = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, ele)(0) ''底部面
                    Dim topFacePlan As PlanarFace = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, ele)(0) ''上部面

                    ' A long line through the midpoint along the floor's top normal lets both face
                    ' origins be projected onto the same axis and compared by distance.
                    Dim linebj As Line = Line.CreateBound(midXyz + topFacePlan.FaceNormal * 1000, midXyz - topFacePlan.FaceNormal * 1000)
                    Dim longs = linebj.Project(topFacePlan.Origin).XYZPoint.DistanceTo(midXyz)
                    Dim dowbj = linebj.Project(bottomFacePlan.Origin).XYZPoint.DistanceTo(midXyz)

                    If longs > dowbj Then
                        bjString = "底筋"
                    Else
                        bjString = "面筋"
                    End If
                    ' Only the first usable floor decides the result.
                    Exit For
                Next
            End If
        End If
        Return bjString
    End Function

    ''' <summary>
    ''' Lays the schedule out on a grid in view units: 7 columns 13 wide (91 in total), a title band
    ''' and a header band 3 high, then one band of 3 per row, and fills it with text notes and shape
    ''' drawings. Everything happens in one transaction, so any exception removes the whole table.
    ''' </summary>
    Private Shared Sub DrawTable(ByVal reabrInfo As List(Of RebarDataClass), ByVal doc As Document, ByVal drawView As View)

        '两个文字类型  钢筋、文字注释
        Dim listNoteType = PublicClass.GetTableTextNoteType(doc)

        ' listNoteType is indexed 0 for the title, 1 for body cells, 2 for headers and 3 for the
        ' spec column, so it must hold at least four types.
        Dim trans As New Transaction(doc, "Create Table")
        Try
            trans.Start()
            Dim list_Title As New List(Of String)
            list_Title.Add("构件名称")
            list_Title.Add("钢筋编号")
            list_Title.Add("规格")
            list_Title.Add("钢筋简图(mm)")
            list_Title.Add("下料长度(mm)")
            list_Title.Add("根数")
            list_Title.Add("总重(Kg)")

            '关闭裁剪
            If drawView.GetParameters("裁剪视图") IsNot Nothing AndAlso drawView.GetParameters("裁剪视图").Count > 0 Then
                ' Cropping is switched off so that the table, drawn around the origin, is not
                ' clipped by the copied view's crop region.
                drawView.GetParameters("裁剪视图")(0).Set(0)
            End If
            If drawView.GetParameters("裁剪区域可见") IsNot Nothing AndAlso drawView.GetParameters("裁剪区域可见").Count > 0 Then
                drawView.GetParameters("裁剪区域可见")(0).Set(0)
            End If

            Dim startX As Double = 0
            Dim startY As Double = 0

            ' 13 units per column times 7 titles gives a table width of 91.
            Dim allLen As Integer = 13 * list_Title.Count '文字长度

            Dim ziduanLen As Integer = 3 '字段的长度

            Dim rowsHeight As Integer = 13 '每行字段的长度

            Dim row As Integer = reabrInfo.Count
            ' (row + 2) * 6 / 2 equals (row + 2) * 3, i.e. the title and header bands plus one
            ' band per row; 4 rows give a height of 18. The product is always even, so the
            ' division is exact.
            Dim allByFour As Integer = ((row + 2) * 6) / 2 '总大行数*每行6个字段的长度/2

            Dim p1 As New XYZ(startX, startY, 0)
            Dim p2 As New XYZ(startX + allLen, startY, 0)

            ' p3 and p4 mark the bottom of the title band at y = -3; column separators start here
            ' so that the title spans the full width.
            Dim p3 As New XYZ(startX, startY - ziduanLen, 0)
            Dim p4 As New XYZ(startX + allLen, startY - ziduanLen, 0)

            Dim p15 As New XYZ(startX + allLen, startY, 0)
            Dim p16 As New XYZ(startX + allLen, startY - allByFour, 0)

            Dim p13 As New XYZ(startX, startY, 0)
            Dim p14 As New XYZ(startX, startY - allByFour, 0)


            ''画竖线


            For i = 0 To list_Title.Count - 2
                ' Separators fall at x = 13, 26, …, 78, one fewer than the number of columns; the
                ' outer edges are drawn separately from p13 to p16.
                Dim p5 As New XYZ(startX + (rowsHeight * (i + 1)), startY - ziduanLen, 0)
                Dim p6 As New XYZ(startX + (rowsHeight * (i + 1)), startY - allByFour, 0)
                doc.Create.NewDetailCurve(drawView, Line.CreateBound(p5, p6))
            Next


            ' Bottom of the header band at y = -6.
            Dim p9 As New XYZ(startX, startY - (ziduanLen * 2), 0)
            Dim p10 As New XYZ(startX + allLen, startY - (ziduanLen * 2), 0)

            doc.Create.NewDetailCurve(drawView, Line.CreateBound(p9, p10))

            ''画内容横线 ''
            For i = 0 To row - 1
                ' Row i is closed at y = -3 * (i + 3), so the last row's line also lies at
                ' -allByFour and forms the table's bottom edge.
                Dim p11 As New XYZ(startX, startY - (ziduanLen * (i + 3)), 0)
                Dim p12 As New XYZ(startX + allLen, startY - (ziduanLen * (i + 3)), 0)
                doc.Create.NewDetailCurve(drawView, Line.CreateBound(p11, p12))
            Next

            ' Top edge, title-band line, right edge and left edge of the table.
            doc.Create.NewDetailCurve(drawView, Line.CreateBound(p1, p2))
            doc.Create.NewDetailCurve(drawView, Line.CreateBound(p3, p4))
            doc.Create.NewDetailCurve(drawView, Line.CreateBound(p15, p16))
            doc.Create.NewDetailCurve(drawView, Line.CreateBound(p13, p14))

            ''创建文字注释
            ''表名称
            Dim mainTitle As New XYZ(startX + (Math.Abs(allLen / 2)), startY - ziduanLen, 0)
            ' The title is centred at x = 45.5 on the title-band line; note width scales with text
            ' length at 0.007 per character.
            Dim text As String = "钢筋明细表"
            RevitLib.CreateDetailElement.NewTextNote(doc, drawView, listNoteType(0), mainTitle, Math.PI, text.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, text)
            ''创建文字注释
            For i = 0 To list_Title.Count - 1
                ' Headers are centred in their column at y = -5.4, inside the header band from -3
                ' to -6.
                Dim titlePoint As New XYZ(startX + (rowsHeight * i + rowsHeight / 2), startY - ziduanLen * 1.8, 0)
                Dim titleName As String = list_Title(i)
                RevitLib.CreateDetailElement.NewTextNote(doc, drawView, listNoteType(2), titlePoint, Math.PI, titleName.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, titleName)
            Next

            ' Defaults are used unless RebarTableStteingDic has the keys "imgqz", "Imglengdw" and
            ' "lengchange", matched with this exact case.
            Dim imgqz = "四舍五入"
            Dim imglengDw = "50毫米"
            Dim lengchange = "毫米单位"
            If PublicClass.RebarTableStteingDic.ContainsKey("imgqz") Then
                imgqz = PublicClass.RebarTableStteingDic("imgqz")
            End If
            If PublicClass.RebarTableStteingDic.ContainsKey("Imglengdw") Then
                imglengDw = PublicClass.RebarTableStteingDic("Imglengdw")
            End If
            If PublicClass.RebarTableStteingDic.ContainsKey("lengchange") Then
                lengchange = PublicClass.RebarTableStteingDic("lengchange")
            End If
            ' Takes the second TextNoteType in collector order and changes its background, leader
            ' offset and box visibility. This edits the type itself, so every note of that type
            ' changes, and the document needs at least two text note types.
            Dim notetype = CType((New FilteredElementCollector(doc)).OfClass(GetType(TextNoteType)).ToList()(1), TextNoteType)
            If notetype.get_Parameter(BuiltInParameter.TEXT_BACKGROUND) IsNot Nothing Then
                notetype.get_Parameter(BuiltInParameter.TEXT_BACKGROUND).Set(1)
            End If
            If notetype.get_Parameter(BuiltInParameter.LEADER_OFFSET_SHEET) IsNot Nothing Then
                notetype.get_Parameter(BuiltInParameter.LEADER_OFFSET_SHEET).Set(0.01)
            End If
            If notetype.get_Parameter(BuiltInParameter.TEXT_BOX_VISIBILITY) IsNot Nothing Then
                notetype.get_Parameter(BuiltInParameter.TEXT_BOX_VISIBILITY).Set(0)
            End If

            ' jtcc stays the string "0" unless the settings override it, and is passed to the
            ' shape drawer.
            Dim jtcc = "0"
            If PublicClass.RebarTableStteingDic.ContainsKey("jtcc") Then
                jtcc = PublicClass.RebarTableStteingDic("jtcc")
            End If

            Dim myy As Double = startY - ziduanLen * 2.8

            ' Row r occupies the band from y = -6 - 3r down to y = -9 - 3r.
            For rowIndex = 0 To reabrInfo.Count - 1

                Dim everCol As RebarDataClass = reabrInfo(rowIndex)


                ''创建每行的内容
                Dim REbarID = everCol.REbarID

                Dim locationView As ElementId = Nothing


                ' Only the group's first rebar is drawn as the shape sketch for the whole row.
                Dim rebarele = CType(doc.GetElement(everCol.RebarIdList(0)), Rebar)
                Dim gj As New DrawGJShapeClass

                Dim gujiebiaozhu = 2
                For i = 0 To list_Title.Count - 1

                    If list_Title(i).Contains("钢筋简图") Then
                        ' The sketch is anchored a third of the way into its column and halfway
                        ' down the row band, e.g. at y = -7.5 for row 0.
                        Dim newGjPoint As New XYZ(startX + (rowsHeight * i + rowsHeight / 3), startY - ziduanLen * 2 - ziduanLen / 2 - ziduanLen * rowIndex, 0)
                        gj.GetDrawbmp(rebarele, newGjPoint, doc, drawView, imgqz, imglengDw, lengchange, jtcc, notetype, gujiebiaozhu)


                    ElseIf list_Title(i).Contains("简图修订") Then
                        Dim mypoint As New XYZ(startX + (rowsHeight * i + rowsHeight / 3), startY - ziduanLen * 2 - ziduanLen * rowIndex + 2.2965879265091864, 0)

                        Dim mbrvar = New CadLib.MBRVar()
                        Dim t As LineShape() = Nothing
                        Dim tx As LineShape() = Nothing
                        Dim te3 As ArcShape() = Nothing
                        Dim te32 As ArcShape() = Nothing
                        Dim t33 As CadLib.PointDouble() = Nothing
                        Dim nameList As String() = Nothing
                        Dim shibi As Double = 1  '放大倍数
                        ImgPublicClass.GetBitMapInfo(everCol.ThNumber, False, 6500, 1300, mbrvar, t, tx, te3, te32, t33, nameList, shibi)

                        Dim ids As New List(Of ElementId)
                        Dim minx As Double = 0
                        Dim miny As Double = 0
                        If t IsNot Nothing Then
                            minx = t(0).Pt1.X
                            miny = t(0).Pt1.Y

                            For Each l In t
                                If minx > l.Pt1.X Then
                                    minx = l.Pt1.X
                                End If
                                If miny > l.Pt1.Y Then
                                    miny = l.Pt1.Y
                                End If
                                ids.Add(doc.Create.NewDetailCurve(drawView, Line.CreateBound(New XYZ((l.Pt1.X) / shibi / 304.8, l.Pt1.Y / shibi / 304.8, 0), New XYZ((l.pt2.X) / shibi / 304.8, l.pt2.Y / shibi / 304.8, 0))).Id)
                            Next
                        End If
                        If te3 IsNot Nothing Then
                            For Each l In te3
                                Dim xtarrAngle As Double = 360 - l.EndAngle
                                Dim startAngle As Double = 360 - l.startAngle
                                Dim o As CadLib.PointDouble = l.OriginPt
                                Dim orPoint As New XYZ(((o.X) / shibi / 304.8), ((o.Y) / shibi / 304.8), 0)

                                Dim newArc = Autodesk.Revit.DB.Arc.Create(orPoint, (l.Radius) / shibi / 304.8, xtarrAngle / 180 * Math.PI, startAngle / 180 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                                ids.Add(doc.Create.NewDetailCurve(drawView, newArc).Id)
                            Next
                        End If


                        If ids.Count > 0 Then
                            Dim dtbz As New DataSet
                            Dim selectSql = "select * from gj_dg_item_param where pid=?"

                            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
                            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(everCol.TableId, Nothing, Nothing, Nothing)
                            SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(selectSql, dtbz, "")
                            Dim d As New Dictionary(Of String, String)
                            For i1 = 0 To dtbz.Tables(0).Rows.Count - 1
                                Dim v As String = dtbz.Tables(0).Rows(i1)("value")
                                Dim n = dtbz.Tables(0).Rows(i1)("name").ToString
                                If Not d.ContainsKey(n) Then
                                    d.Add(n, v)
                                End If
                            Next
                            If t33 IsNot Nothing Then
                                For i1 = 0 To t33.Length - 1
                                    Dim p = t33(i1)
                                    Dim vv As Double = 0
                                    If d.ContainsKey(nameList(i1)) Then
                                        vv = d(nameList(i1))
                                    End If
                                    Dim pp As New XYZ(((p.X) / shibi / 304.8) + 1.0, ((p.Y) / shibi / 304.8) - 1.0, 0)
                                    Dim tt = RevitLib.CreateDetailElement.NewTextNote(doc, drawView, notetype, New XYZ(0, 0, 0), Math.PI, vv.ToString.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, vv)

                                    If tt Is Nothing Then
                                        Continue For
                                    End If
                                    ids.Add(tt.Id)
                                    ElementTransformUtils.MoveElement(doc, tt.Id, New XYZ(pp.X - 0, pp.Y - 0, 0))
                                Next
                            End If
                            ElementTransformUtils.MoveElements(doc, ids, New XYZ(mypoint.X - (minx / shibi / 304.8), mypoint.Y - (miny / shibi / 304.8), 0))
                        End If


                    ElseIf list_Title(i).Contains("规格") Then
                        ' Text baseline at y = -8.4 - 3r, e.g. -8.4 for row 0, between that row's
                        ' lines at -6 and -9.
                        Dim newGuigePoint As New XYZ(startX + (rowsHeight * i + rowsHeight / 2), startY - ziduanLen * 2.8 - ziduanLen * rowIndex, 0)
                        Dim guigeText As String = ""
                        guigeText = PublicClass.GetRebarValue(list_Title(i), everCol)
                        RevitLib.CreateDetailElement.NewTextNote(doc, drawView, listNoteType(3), newGuigePoint, Math.PI, guigeText.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, guigeText)

                    Else
                        Dim newPoint As New XYZ(startX + (rowsHeight * i + rowsHeight / 2), startY - ziduanLen * 2.8 - ziduanLen * rowIndex, 0)
                        Dim titleName As String = ""
                        titleName = PublicClass.GetRebarValue(list_Title(i), everCol)
                        ' The cut-length column always shows RebarLen, whatever GetRebarValue
                        ' returned for it.
                        If (list_Title(i).Contains("下料长度")) Then
                            titleName = everCol.RebarLen
                        End If
                        ' A Nothing value leaves the cell empty instead of creating a note.
                        If titleName Is Nothing Then
                            Continue For
                        End If
                        RevitLib.CreateDetailElement.NewTextNote(doc, drawView, listNoteType(1), newPoint, Math.PI, titleName.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, titleName)
                    End If
                Next
            Next

            ' Committing here keeps all lines and notes; any earlier exception rolls back every
            ' element drawn in this call.
            trans.Commit()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace, vbOKOnly, "提示")
            trans.RollBack()
        End Try
    End Sub

    '''' <summary>
    ''''获取明细表内容
    '''' </summary>
    '''' <param name="doc"></param>
    '''' <param name="columnObjList"></param>
    '''' <returns></returns>
    Public Shared Function GetReabrInfo(ByVal doc As Document, columnObjList As List(Of HostRebarDataClass), ByVal islyj As Boolean) As List(Of RebarDataClass)
        ' An empty host list returns at once, without reading the database.
        If columnObjList.Count = 0 Then
            Return New List(Of RebarDataClass)
        End If
        Dim reabrInfo As New List(Of RebarDataClass)
        Try

            '规程归类、中文、英文、缩写
            Dim gj As RebarEngine.Data.GjbzDataArray = RebarEngine.RebarDbUtility.GetGjbzDataArray()

            '根据名字取字段信息

            Dim dataColName = gj.ToCollection()

            ' One shape drawer is reused for every bitmap built below.
            Dim DrawGjgz As New DrawGJShapeClass
            Dim gjTypeCol = New Dictionary(Of String, String)
            PublicClass.LoadGJTypeCol(gjTypeCol)
            Dim rebarIndex As Integer = 1

            Dim imgqz = "四舍五入"
            Dim imglengDw = "50毫米"
            Dim lengchange = "毫米单位"


            ' All pub_Rebar_Info rows are cached by their rebarId text; when a rebarId appears
            ' twice, the first row wins.
            Dim d As New Dictionary(Of String, DataRow)
            Dim sql As String = "select * from  pub_Rebar_Info"
            Dim da As New DataSet
            SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, da, "")
            If da IsNot Nothing AndAlso da.Tables.Count > 0 Then
                For Each row As DataRow In da.Tables(0).Rows
                    If Not d.ContainsKey(row("rebarId").ToString) Then
                        d.Add(row("rebarId").ToString, row)
                    End If
                Next
            End If
            ' Same settings keys and defaults as DrawTable, so the bitmaps and the table shapes
            ' are built with matching rounding and units.
            If PublicClass.RebarTableStteingDic.ContainsKey("imgqz") Then
                imgqz = PublicClass.RebarTableStteingDic("imgqz")
            End If
            If PublicClass.RebarTableStteingDic.ContainsKey("Imglengdw") Then
                imglengDw = PublicClass.RebarTableStteingDic("Imglengdw")
            End If
            If PublicClass.RebarTableStteingDic.ContainsKey("lengchange") Then
                lengchange = PublicClass.RebarTableStteingDic("lengchange")
            End If

            Dim jtcc = 0
            If PublicClass.RebarTableStteingDic.ContainsKey("jtcc") Then
                jtcc = PublicClass.RebarTableStteingDic("jtcc")
            End If

            '循环每一个host图元
            For Each host As HostRebarDataClass In columnObjList

                ' Rows are collected per host, so sorting and Index numbering restart for every
                ' host.
                Dim rebarInfoList As New List(Of RebarDataClass)

                '获取钢筋类型分类
                Dim classDic = host.GetReabrNumberDic

                Dim rebarHadleDic As New Dictionary(Of String, ElementId)
                Dim rebarInfoDic As New Dictionary(Of String, RebarData)
                '复制对实例属性
                Dim lineNum As Integer = 1
                ' Three counters, each starting at 1 per host: lineNum for vertical/y classes,
                ' lineNum1 for horizontal/x classes and lineNum2 for all others.
                Dim lineNum1 As Integer = 1
                Dim lineNum2 As Integer = 1
                ' Each entry of the dictionary returned by GetReabrNumberDic is one rebar group
                ' and becomes one schedule row.
                For Each kvp As KeyValuePair(Of String, List(Of ElementId)) In classDic

                    ' The group's first rebar stands for the whole group: class name, type,
                    ' length, diameter and shape all come from it.
                    Dim rehandleId = kvp.Value(0)

                    Dim className = host.GetRebarClassName(rehandleId)
                    Dim r As Rebar = CType(doc.GetElement(rehandleId), Rebar)
                    Dim reNum = 0
                    ' The row count sums "数量" over every rebar in the group, e.g. sets of 5 and 8
                    ' give 13. Ids that are not Rebar are skipped.
                    For Each idd In kvp.Value
                        Dim reb = CType(doc.GetElement(idd), Rebar)
                        If reb Is Nothing Then
                            Continue For
                        End If
                        ' Every counted rebar must have a "数量" parameter, or indexing the empty
                        ' result throws and ends the whole build.
                        reNum = reNum + reb.GetParameters("数量")(0).AsInteger
                    Next
                    Dim reData = New RebarData
                    reData.RebarIdList = kvp.Value
                    reData.gs = reNum
                    reData.ys = className
                    ' A group whose first id is not a Rebar produces no row, although its count
                    ' was already summed.
                    If r Is Nothing Then
                        Continue For
                    End If
                    reData.host = host.hostId.ToString()
                    Dim hostele = doc.GetElement(host.hostId)
                    reData.fatherName = hostele.Name
                    ' The host's "类别" and "标记" values are copied to the row; a "标记" that returns
                    ' Nothing leaves tagName unchanged.
                    For Each par As Parameter In hostele.Parameters
                        If par.Definition.Name = "类别" Then
                            reData.lb = par.AsValueString()
                        ElseIf par.Definition.Name = "标记" Then
                            If par.AsString() IsNot Nothing Then
                                reData.tagName = par.AsString
                            End If
                        End If

                    Next


                    Dim ele As Element = doc.GetElement(rehandleId)
                    Dim typeid As ElementId = ele.GetTypeId
                    Dim ss As String = doc.GetElement(typeid).Name
                    reData.RebarType = ss
                    ' Length in millimetres from "钢筋长度"; the total multiplies it by the bar count,
                    ' e.g. 1200 × 13 = 15600.
                    reData.OriginalLengh = GetRebarLength(r)
                    reData.TotalLen = reData.OriginalLengh * reNum

                    Dim gjNum As String = ""
                    For Each par As Parameter In ele.Parameters

                        If par.Definition.Name = "钢筋直径" Then
                            ' The diameter is converted from feet to millimetres, rounded to 3
                            ' places and stored as text.
                            Dim ddd As String = Math.Round(par.AsDouble * 304.8, 3, MidpointRounding.AwayFromZero)
                            reData.zj = ddd
                        ElseIf par.Definition.Name = "钢筋编号" Then
                            gjNum = par.AsString()
                        End If
                    Next

                    '不是编号的选项的时候 则编号从1开始
                    If islyj Then
                        ' Example with classes in the order vertical, horizontal, vertical: y001,
                        ' x001, y002. Classes that match neither get no prefix, e.g. "001".
                        Dim Num As Integer = lineNum
                        Dim NumXY As String = ""
                        ' The y test runs first, so a class name containing both "x" and "y" after
                        ' lowercasing is numbered as y.
                        If className.Contains("垂直") OrElse className.ToLower.Contains("y") Then
                            NumXY = "y"
                            lineNum = lineNum + 1
                        ElseIf className.Contains("水平") OrElse className.ToLower.Contains("x") Then
                            NumXY = "x"
                            Num = lineNum1
                            lineNum1 = lineNum1 + 1
                        Else
                            Num = lineNum2
                            lineNum2 = lineNum2 + 1
                        End If

                        ' "#000" pads to three digits, so 7 becomes "007" and 1234 stays "1234".
                        gjNum = NumXY & Num.ToString("#000")
                    End If

                    '埋的内容
                    Dim sjlen As String = reData.OriginalLengh
                    Dim AllLen = reData.TotalLen
                    Dim BARNAME = reData.RebarType
                    Dim lb = reData.lb
                    Dim fatherName = reData.fatherName
                    Dim hostName = reData.host
                    Dim tagName = reData.tagName

                    Dim reListLine As New List(Of Double)
                    ' GetDrawbmp fills reListLine with segment lengths, which GetRebarTag then
                    ' matches to centerline curves by index.
                    Dim img As Bitmap = DirectCast(DrawGjgz.GetDrawbmp(ele, imgqz, imglengDw, lengchange, jtcc, doc, className, 200, 60, reListLine), Bitmap)
                    Dim lengll = GetRebarTag(ele, reListLine)

                    Dim dRow As DataRow = Nothing
                    ' The first rebar in the group that already has a stored record supplies id,
                    ' th and bz for the row.
                    For i = 0 To reData.RebarIdList.Count - 1
                        If d.ContainsKey(reData.RebarIdList(i).ToString) Then
                            dRow = d(reData.RebarIdList(i).ToString)
                            Exit For
                        End If
                    Next

                    Dim th As Integer = 0
                    Dim bz As String = ""
                    Dim id As Integer = 0
                    ' Groups with no stored record get a new pub_Rebar_Info row keyed by the first
                    ' rebar's integer id, with th left at 0 and bz empty.
                    If dRow Is Nothing Then
                        id = SqlDbOperating.DBOperationClass.GetTableNextID("pub_Rebar_Info")
                        ' Values in order: new id, rebar id, the literal '0', the new id as text,
                        ' and bz.
                        sql = "insert into pub_Rebar_Info values(?,?,'0',?,?)"
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(reData.RebarIdList(0).IntegerValue.ToString, Nothing, Nothing, Nothing)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id.ToString, Nothing, Nothing, Nothing)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(bz, Nothing, Nothing, Nothing)
                        SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
                    Else
                        ' Stored values are read as text and converted implicitly to Integer for
                        ' th and id.
                        th = dRow("th").ToString
                        id = dRow("id").ToString
                        bz = dRow("bz").ToString
                    End If

                    ' rebarIndex keeps counting across all hosts, unlike Index, which is
                    ' reassigned per host below.
                    rebarInfoList.Add(
                        New RebarDataClass(lengll, doc, lb, fatherName,
                                           gjNum, BARNAME, img,
                                           sjlen, reNum, AllLen, className, hostName,
                                           gjTypeCol, rebarIndex, tagName,
                                           reData, id, th, bz))

                    rebarIndex = rebarIndex + 1
                Next

                ' When islyj is False, rows are bubble-sorted by REbarID in ascending numeric
                ' order. A non-numeric REbarID makes CInt throw, which ends the whole build in the
                ' outer Catch.
                If Not islyj Then
                    For ii = 0 To rebarInfoList.Count - 1
                        For iii = 0 To rebarInfoList.Count - 2
                            If Not CInt(rebarInfoList(iii).REbarID) < CInt(rebarInfoList(iii + 1).REbarID) Then
                                Dim le As RebarDataClass = rebarInfoList(iii)
                                rebarInfoList(iii) = rebarInfoList(iii + 1)
                                rebarInfoList(iii + 1) = le
                            End If
                        Next
                    Next

                End If


                ' After sorting, Index is renumbered 1, 2, 3 … inside each host.
                Dim index As Integer = 1
                For Each row As RebarDataClass In rebarInfoList
                    row.Index = index
                    index = index + 1
                Next
                reabrInfo.AddRange(rebarInfoList)
            Next

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace, Title:="提示")
        End Try
        ' After an exception the rows of hosts finished before the fault are still returned.
        Return reabrInfo
    End Function

    ''' <summary>
    ''' Returns millimetres from "钢筋长度", or 0 when the parameter is missing; e.g. 3.937 ft gives
    ''' about 1200 mm.
    ''' </summary>
    Public Shared Function GetRebarLength(ByVal Rebar As Rebar) As Double
        Dim value As Double = 0
        Dim para As Parameter = Rebar.LookupParameter("钢筋长度")
        If Not para Is Nothing Then
            value = para.AsDouble * 304.8
            Return value
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    '''获取钢筋长度
    ''' </summary>
    ''' <param name="rebar"></param>
    Private Shared Function GetRebarLineList(ByVal Rebar As Rebar, ByVal jtcc As String) As List(Of Double)
        ' Projects the centerline into the XY frame, builds CAD blocks from it and lets GetPsInfo
        ' split the shape into segment lengths. Segments flagged isMere are then folded into their
        ' neighbours and reported as 0.
        Dim reCurveList = BasePublicClass.GetRebarCurve(Rebar, FuncIxreVik.PubModule.doc, FuncIxreVik.PubModule.doc.ActiveView)
        Dim rebarDataList As New List(Of CadLib.GraphicsBlock)

        ' The curves are mapped onto the view frame given by the X and Y axes before being
        ' converted to blocks.
        Dim repointList As List(Of Curve) = RevitExtension.PublicBLL.ConvertCurvesToTargetView(reCurveList, New XYZ(1, 0, 0), New XYZ(0, 1, 0))

        For i = 0 To repointList.Count - 1
            Dim block As CadLib.GraphicsBlock = Nothing
            GetLineOrArc(repointList(i), block)
            If block IsNot Nothing Then
                rebarDataList.Add(block)
            End If
        Next
        Dim ListMore As New List(Of rebarLengthData)
        Dim ptlist1 As New List(Of CadLib.PointDouble)
        Dim ptlengthlist As New List(Of Double)

        Dim bjparameter As Parameter = Rebar.LookupParameter("钢筋归类")
        Dim bj As String = ""
        If bjparameter IsNot Nothing Then
            bj = bjparameter.AsString
        End If
        ' The "txcc" setting, when present, overrides the jtcc argument.
        If PublicClass.RebarTableStteingDic.ContainsKey("txcc") Then
            jtcc = PublicClass.RebarTableStteingDic("txcc")
        End If
        ' "0" selects the False mode of GetPsInfo; any other value selects True.
        If jtcc = "0" Then
            DrawGJShapeClass.GetPsInfo(Rebar, rebarDataList, ptlist1, ptlengthlist, ListMore, False)
        Else
            DrawGJShapeClass.GetPsInfo(Rebar, rebarDataList, ptlist1, ptlengthlist, ListMore, True)
        End If
        Dim rerList As New List(Of Double)

        ' Merging needs more than two entries. Example [100, 20 mere, 300]: index 0 becomes 120
        ' and index 2 becomes 320, giving [120, 0, 320], so both neighbours absorb the short
        ' piece.
        If ListMore.Count > 2 Then
            For i = 0 To ListMore.Count - 1
                Dim li = ListMore(i)
                If li.isMere Then
                    ListMore(i - 1).length = ListMore(i - 1).length + li.length
                    Dim li2 = ListMore(i + 1)
                    If li2.isMere Then
                        ListMore(i - 1).length = ListMore(i - 1).length + li2.length
                        ListMore(i + 2).length = ListMore(i + 2).length + li.length
                    Else
                        ListMore(i + 1).length = ListMore(i + 1).length + li.length
                    End If
                End If
            Next
        End If

        ' Merged pieces are reported as 0, which GetRebarTag skips, so they get no letter in the
        ' label.
        For i = 0 To ListMore.Count - 1
            If ListMore(i).isMere Then
                rerList.Add(0)
            Else
                rerList.Add(ListMore(i).length)
            End If
        Next
        Return rerList
    End Function

    ''' <summary>
    ''' Turns one Revit curve into a CAD block in millimetres. Arcs keep their centre, radius and
    ''' end angles in degrees, and lines keep their two endpoints. Any other curve type leaves
    ''' reLine as passed, and the caller then drops it.
    ''' </summary>
    Private Shared Sub GetLineOrArc(ByVal crv As Curve, ByRef reLine As CadLib.GraphicsBlock)
        If TypeOf crv Is Arc Then
            Dim arcTemp = CType(crv, Arc)
            ' The arc's end parameters are read as radians and converted to degrees for the block.
            Dim originAngle = CType(arcTemp, Curve).GetEndParameter(0)
            originAngle = originAngle / Math.PI * 180
            Dim terminateAngle = CType(arcTemp, Curve).GetEndParameter(1)
            terminateAngle = terminateAngle / Math.PI * 180

            Dim p1 = RevitCXConversionLib.TransformGraphy.XYToPointDouble(arcTemp.Center)
            Dim r = arcTemp.Radius * 304.8

            reLine = GraphicsMathLib.LayerObjectClass.ConstructGraphy(p1, r, originAngle, terminateAngle)
        ElseIf TypeOf crv Is Line Then
            ' Line endpoints are converted to CAD points by XYToPointDouble.
            Dim p1 = RevitCXConversionLib.TransformGraphy.XYToPointDouble(crv.GetEndPoint(0))
            Dim p2 = RevitCXConversionLib.TransformGraphy.XYToPointDouble(crv.GetEndPoint(1))
            reLine = GraphicsMathLib.LayerObjectClass.ConstructGraphy(p1, p2)
        End If
    End Sub

    ''' <summary>
    ''' Batch entry point. A dialog picks source views and their elements; for each view a named
    ''' copy is tagged and scheduled and, if chosen, placed on drawing sheets. The target name is
    ''' the source view's name plus the dialog's suffix text.
    ''' </summary>
    Public Shared Sub BathLogo(ByVal doc As Document, ByVal uidoc As UIDocument, ByVal typeIdList As List(Of Integer), ByVal ComponentType As String)

        ' ShowDialog blocks until the dialog closes; its result dictionary maps a source view id
        ' to the elements chosen for it.
        Dim LogoFrm As New LogoFrm
        LogoFrm.doc = doc
        LogoFrm.TypeIdList = typeIdList
        LogoFrm.ComponentType = ComponentType
        LogoFrm.ShowDialog()
        ''返回的视图与对应的信息的字典
        Dim ViewAndInfoDic = LogoFrm.ResultLevelNameDic
        ' RadioButton1 decides whether drawing sheets are created after tagging.
        Dim isYdd = LogoFrm.RadioButton1.Checked

        Dim deleTagName As New List(Of ElementId)
        Dim defineViewName As New List(Of String)

        '获取所有的3D视图
        Dim viewAll = (New FilteredElementCollector(doc)).OfClass(GetType(Autodesk.Revit.DB.View3D)).ToElements.ToList
        ' Names such as a source view "1F" with suffix "-钢筋" give "1F-钢筋"; existing 3D views with
        ' these names count as earlier results.
        Dim listViewName As New List(Of String)
        Dim AllSelectEles As New List(Of Element)
        For Each kvp In ViewAndInfoDic
            listViewName.Add(doc.GetElement(kvp.Key).Name & LogoFrm.TxtViewName.Text.ToString)
            AllSelectEles.AddRange(kvp.Value)
        Next

        '寻找之前是否创建过
        For Each v In viewAll
            ' Existing views are matched by exact name only.
            If listViewName.Contains(v.Name) Then
                deleTagName.Add(v.Id)
                defineViewName.Add(v.Name)
            End If
        Next

        Dim IsShowView As Boolean = False


        ''删除之前创建的
        If deleTagName.Count > 0 Then


            ' Answering No keeps defineViewName filled, so those views are skipped below rather
            ' than recreated.
            If MsgBox("存在同名称的视图，是否替换？", vbYesNo, "提示") = vbYes Then

                Dim tran As New Transaction(doc, "EvenThing")
                ' Iterating backwards over viewAll while deleting by id.
                For i = viewAll.Count - 1 To 0 Step -1
                    If listViewName.Contains(viewAll(i).Name) Then

                        ' Before deleting the active view, the UI switches to the first other 3D
                        ' view whose CropBox is not Nothing.
                        If viewAll(i).Id = doc.ActiveView.Id Then
                            Dim eleList = viewAll.Where(Function(E) E.Id <> doc.ActiveView.Id)
                            For Each v As View In eleList.ToList
                                If v.CropBox Is Nothing Then
                                    Continue For
                                End If
                                uidoc.ActiveView = v
                                Exit For
                            Next
                        End If
                        ' Each deletion commits in its own transaction.
                        tran.Start()
                        doc.Delete(viewAll(i).Id)
                        tran.Commit()
                    End If
                Next

                ' After replacement nothing is skipped, so every selected view is regenerated.
                defineViewName.Clear()

            End If
        End If


        ' Unlike PoleTag, rebar is grouped for every host in the document, not only for selected
        ' ones.
        Dim allRebarIdList = (New FilteredElementCollector(doc)).OfClass(GetType(Rebar)).ToElementIds()

        '1、记录钢筋所在的构件id  及该构件上的钢筋对象

        Dim hostid_rebar_Dic As New Dictionary(Of ElementId, List(Of Rebar))
        ' The same ElementId key collects all rebar sharing a host; the lookup below misses hosts
        ' without rebar.
        For Each id In allRebarIdList
            Dim ele = doc.GetElement(id)
            Dim rEle = CType(doc.GetElement(id), Rebar)
            Dim hostid = rEle.GetHostId
            If Not hostid_rebar_Dic.ContainsKey(hostid) Then
                hostid_rebar_Dic.Add(hostid, New List(Of Rebar))
            End If
            hostid_rebar_Dic(hostid).Add(ele)
        Next

        ' An empty title block choice in the dialog is filled in later from settings or the "A2"
        ' default.
        Dim FamilyType As String = LogoFrm.CmbTk.Text

        For Each kvp In ViewAndInfoDic

            ' View ids taken before CreateIntag; the later difference shows which views the call
            ' created.
            Dim viewIdsList = (New FilteredElementCollector(doc)).OfClass(GetType(View)).OfCategory(BuiltInCategory.OST_Views).ToElementIds()


            Dim hostRebarDataList As New List(Of HostRebarDataClass)

            Dim thisViewEles As New List(Of ElementId)
            For Each E In kvp.Value
                ' Hosts without rebar still get a data object with an empty rebar list, so they
                ' are isolated and shown.
                If ComponentType = "柱" Then
                    If hostid_rebar_Dic.ContainsKey(E.Id) Then

                        Dim col As New ColumnClass(doc, E.Id, hostid_rebar_Dic(E.Id))
                        hostRebarDataList.Add(col)
                    Else
                        Dim col As New ColumnClass(doc, E.Id, New List(Of Autodesk.Revit.DB.Structure.Rebar))
                        hostRebarDataList.Add(col)
                    End If

                ElseIf ComponentType = "墙" Then
                    If hostid_rebar_Dic.ContainsKey(E.Id) Then
                        Dim wall As New WallClass(doc, E.Id, hostid_rebar_Dic(E.Id))
                        hostRebarDataList.Add(wall)
                    Else
                        Dim wall As New WallClass(doc, E.Id, New List(Of Autodesk.Revit.DB.Structure.Rebar))
                        hostRebarDataList.Add(wall)
                    End If

                ElseIf ComponentType = "梁" Then
                    If hostid_rebar_Dic.ContainsKey(E.Id) Then
                        Dim beam As New BeamClass(doc, E.Id, hostid_rebar_Dic(E.Id))
                        hostRebarDataList.Add(beam)
                    Else
                        Dim beam As New BeamClass(doc, E.Id, New List(Of Autodesk.Revit.DB.Structure.Rebar))
                        hostRebarDataList.Add(beam)
                    End If


                ElseIf ComponentType = "板" Then
                    If hostid_rebar_Dic.ContainsKey(E.Id) Then
                        Dim beam As New BoardClass(doc, E.Id, hostid_rebar_Dic(E.Id))
                        hostRebarDataList.Add(beam)
                    Else
                        Dim beam As New BoardClass(doc, E.Id, New List(Of Autodesk.Revit.DB.Structure.Rebar))
                        hostRebarDataList.Add(beam)
                    End If
                End If

                ' Every element id is recorded, whether or not a data object was built for it.
                thisViewEles.Add(E.Id)
            Next

            Dim viewele = doc.GetElement(kvp.Key)
            Dim scale As Integer = 0
            ' A numeric scale text such as "50" gives 50; empty or non-numeric text leaves 0.
            If LogoFrm.CmbScale.Text.ToString <> "" Then
                If IsNumeric(LogoFrm.CmbScale.Text.ToString) Then
                    scale = CInt(LogoFrm.CmbScale.Text.ToString)
                End If
            End If

            ' Views the user chose not to replace are skipped entirely, including sheet creation.
            If Not defineViewName.Contains(viewele.Name & LogoFrm.TxtViewName.Text.ToString) Then
                CreateIntag(doc, uidoc, hostRebarDataList, viewele.Name & LogoFrm.TxtViewName.Text.ToString, scale)
                '确保创建视图标记圈
                Dim viewlist = (New FilteredElementCollector(doc)).OfClass(GetType(View)).OfCategory(BuiltInCategory.OST_Views).ToElementIds()
                ' Removing the ids that existed before leaves only the views created during
                ' CreateIntag.
                For Each id In viewIdsList
                    If viewlist.Contains(id) Then
                        viewlist.Remove(id)
                    End If
                Next

                ' Sheets are built only for the newly created views and only when RadioButton1 is
                ' checked.
                If isYdd Then
                    ' The fallback order is the dialog value, then "图纸框大小" from the "出图设置" type,
                    ' then "A2". Once set, FamilyType is kept for the remaining views.
                    If FamilyType = "" Then
                        Dim ListType As List(Of Element) = RevitLib.GetRevitElementClass.GetElementType(doc, "出图设置")
                        If ListType.Count > 0 Then
                            FamilyType = RevitLib.RevitDBOClass.GetPropertyValue(ListType(0), "图纸框大小", doc)
                        End If
                        If FamilyType = "" Then
                            FamilyType = "A2"
                        End If
                    End If
                    Call DesinDrawing.CreateDraw(doc, viewlist, FamilyType)
                End If
            End If


        Next
    End Sub

    ''' <summary>
    ''' Returns the centerline curves of the bar at position 0 with the same flags and multiplanar
    ''' option JudgeBan uses; doc and view do not affect the result.
    ''' </summary>
    Public Shared Function GetRebarCurve(ByVal ele As Rebar, ByVal doc As Document, ByVal view As View) As List(Of Curve)
        Dim rebarLineList As New List(Of Curve)
        rebarLineList = RevitLib.RevitVersionClass.GetCenterlineCurves(ele, False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0)
        Return rebarLineList
    End Function

    ''' <summary>
    ''' Fills listLen with per-segment lengths from GetRebarLineList, then formats each value with
    ''' the rounding, unit step and unit settings.
    ''' </summary>
    Public Shared Sub GetRebarLength(ByVal Rebar As Rebar, ByVal imgqz As String, ByVal imglengDw As String, ByVal lengchange As String, ByVal jtcc As String, ByRef listLen As List(Of Double))
        Dim rebarDataList As New List(Of CadLib.GraphicsBlock)
        '获取信息
        listLen = GetRebarLineList(Rebar, jtcc)
        ' The single-value fallback reads "总钢筋长度" in internal units before formatting.
        If listLen Is Nothing Then
            listLen = New List(Of Double)
            listLen.Add(Rebar.LookupParameter("总钢筋长度").AsDouble)
        End If

        ' Each length is replaced in place by the value PublicClass.GetLengthValue derives from
        ' the three settings.
        For i = 0 To listLen.Count - 1
            listLen(i) = PublicClass.GetLengthValue(listLen(i), imgqz, imglengDw, lengchange)
        Next

    End Sub


    ''' <summary>
    ''' Maps the steel grade in a rebar type name to a one-letter code, e.g. "12 HRB400" gives "C"
    ''' and "12 HRB400E" gives "I".
    ''' </summary>
    Public Shared Sub SelectBH(ByRef gjbj As String, ByVal RebarType As String)
        ' The grade is taken as the second space-separated token, so extra tokens after it are
        ' ignored.
        Dim bhList = RebarType.Split(" "c).ToList
        ' A name with no space yields "A"; an unknown grade yields "未知".
        If bhList.Count() < 2 Then
            gjbj = "A"
            Return
        End If
        Select Case bhList(1)
            Case "HPB235", "HPB300"
                gjbj = "A"
            Case "HRB335"
                gjbj = "B"
            Case "HRB335E"
                gjbj = "Q"
            Case "HRBF335"
                gjbj = "F"
            Case "HRBF335E"
                gjbj = "H"
            Case "HRB400"
                gjbj = "C"
            Case "HRB400E"
                gjbj = "I"
            Case "HRBF400"
                gjbj = "J"
            Case "HRBF400E"
                gjbj = "K"
            Case "RRB400"
                gjbj = "L"
            Case "HRB500"
                gjbj = "E"
            Case "HRBF500"
                gjbj = "M"
            Case "HRBF500E"
                gjbj = "O"
            Case Else
                gjbj = "未知"
        End Select
    End Sub

    ''' <summary>
    ''' Two lines count as parallel when their directions are 0 or π apart, so opposite orientation
    ''' also matches. Two arcs count when they share a centre. Curves of different runtime types, or
    ''' of other types, return False.
    ''' </summary>
    Public Shared Function IsParallelLine(ByVal curve1 As Curve, ByVal curve2 As Curve) As Boolean
        Dim typeName1 = curve1.GetType.ToString
        Dim typeName2 = curve2.GetType.ToString
        ' Types are compared by their full type name, so a Line and an Arc never match.
        If typeName1 <> typeName2 Then
            Return False
        Else
            If TypeOf curve1 Is Line Then
                Dim l1 = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
                Dim l2 = curve2.GetEndPoint(1) - curve2.GetEndPoint(0)
                ' Angle checks go through double_equals, so nearly parallel directions within its
                ' tolerance also count.
                If double_equals(l1.AngleTo(l2), 0) OrElse double_equals(l1.AngleTo(l2), Math.PI) Then
                    Return True
                End If
            ElseIf TypeOf curve1 Is Arc Then
                Dim a1 As Arc = curve1
                Dim a2 As Arc = curve2
                ' Arcs are compared only by centre, so any two concentric arcs match whatever
                ' their radius.
                If RevitLib.RevitClass.IsSameXYZ(a1.Center, a2.Center) Then
                    Return True
                End If
            End If
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns a one-unit line starting at TXYZ along the arc's tangent there, with direction
    ''' radial × normal. TXYZ must differ from the centre, or the radial vector cannot be
    ''' normalized.
    ''' </summary>
    Public Shared Function GetTangent(ByVal Arc As Arc, ByVal TXYZ As XYZ) As Line
        Dim tempXYZ0 As XYZ = Arc.Center
        Dim temporyXYZ As XYZ = TXYZ.Subtract(tempXYZ0).Normalize
        ' The cross product of the unit radial and the arc normal is perpendicular to both, i.e.
        ' tangent in the arc's plane.
        Dim tempCross As XYZ = temporyXYZ.CrossProduct(Arc.Normal)
        Return Line.CreateBound(TXYZ, TXYZ + tempCross)
    End Function
    ''' <summary>
    ''' Places dimension chains across an ordered list of line-based elements, grouping runs of
    ''' equal spacing into one dimension whose text reads "count x spacing = total". Every exception
    ''' is swallowed, so dimensions created before a failure stay and nothing is reported.
    ''' </summary>
    Public Shared Sub taglooprebar(ByVal doc As Document, ByVal curveins As Curve, ByVal listline As List(Of Element), ByVal dimensType As Autodesk.Revit.DB.DimensionType)
        ' The placeholder 10 values are always replaced by pdupdown with 0 or 1, which become
        ' endpoint indices.
        Dim numup As Integer = 10
        Dim numdown As Integer = 10
        Dim lenn As Double = 0.0
        Dim num As Integer = 0

        Try
            '计算是标在上面还是下面
            pdupdown(doc, curveins.GetEndPoint(0), curveins.GetEndPoint(1), numup, numdown)


            ' ls stays 0 for the first pair and afterwards records whether this element's chosen
            ' endpoint differs from the previous one's.
            Dim ls As Integer = 0
            If (listline.Count >= 1) Then

                ' All positions use the endpoint chosen by numup, so the dimension line follows
                ' the ends on one side of the elements.
                Dim firstLineStartPoint As XYZ = CType(listline.ToList()(0).Location, LocationCurve).Curve.GetEndPoint(numup)
                Dim secondLineEndPoint As XYZ = Nothing

                ' With one element both points coincide, and the reference line then runs one unit
                ' along the view's up direction.
                If listline.Count = 1 Then
                    secondLineEndPoint = CType(listline.ToList()(0).Location, LocationCurve).Curve.GetEndPoint(numup)
                End If
                If listline.Count > 1 Then
                    secondLineEndPoint = CType(listline.ToList()(listline.Count - 2).Location, LocationCurve).Curve.GetEndPoint(numup)
                End If

                Dim maxref As Line = Line.CreateBound(firstLineStartPoint, secondLineEndPoint + doc.ActiveView.UpDirection)

                ' When the points differ, the dimension line runs from the first element's
                ' endpoint to the second-to-last element's endpoint.
                If firstLineStartPoint.DistanceTo(secondLineEndPoint) > 0 Then
                    maxref = Line.CreateBound(CType(listline.ToList()(0).Location, LocationCurve).Curve.GetEndPoint(numup), CType(listline.ToList()(listline.Count - 2).Location, LocationCurve).Curve.GetEndPoint(numup))
                End If
                Dim il = 0
                ' kkk walks pairs (kkk, kkk + 1); il marks where the current equal-spacing run
                ' began.
                For kkk As Integer = 0 To listline.Count - 2
                    Dim distance As Double = 0.0
                    If kkk < listline.Count - 1 Then
                        Dim startcurve = CType(listline.ToList()(kkk).Location, LocationCurve).Curve
                        Dim endcurve = CType(listline.ToList()(kkk + 1).Location, LocationCurve).Curve
                        ' Spacing is the distance from the next element's midpoint to the current
                        ' element's curve.
                        distance = startcurve.Project(endcurve.Evaluate(0.5, True)).Distance
                    End If

                    ' Endpoints within 0.001 of each other are treated as aligned and mark a run
                    ' break via ls = 0.
                    If kkk > 0 Then
                        If DrawDimensionsProlife.IsSameXyz(CType(listline.ToList()(kkk).Location, LocationCurve).Curve.GetEndPoint(numup), CType(listline.ToList()(kkk - 1).Location, LocationCurve).Curve.GetEndPoint(numup), 0.001) Then
                            ls = 0
                        Else
                            ls = 1
                        End If
                    End If
                    ' A dimension is emitted when the spacing rounded to millimetres changes after
                    ' an offset endpoint, or at the final pair with a nonzero spacing.
                    If (ls <> 0 AndAlso (Math.Round(lenn * 304.8, 0) <> (Math.Round(distance * 304.8, 0)))) = True Or (kkk + 1 = listline.Count - 1) And distance <> 0 Then
                        num = kkk
                        Dim referenceArray As New ReferenceArray()
                        Dim ddf As New Reference(listline.ToList()(num))
                        Dim zitf As New Reference(listline.ToList()(il))
                        referenceArray.Append(ddf)
                        referenceArray.Append(zitf)
                        Dim newDim As Autodesk.Revit.DB.Dimension = Nothing
                        newDim = doc.Create.NewDimension(doc.ActiveView, maxref, referenceArray, dimensType)

                        ' The dimension type is reconfigured after each dimension; the values are
                        ' in internal units, and every dimension of that type is affected.
                        SetDimensType(doc, dimensType, 0.0032808398950131233, 0.0013123359580052493, 0.0026246719160104987, "Arial", 0.001968503937007874, 0.0006561679790026247, 0.5, 0.0, 0.000984251968503937)

                        ' A run of one interval keeps Revit's measured text.
                        If (num - il) = 1 Then
                        Else
                            ' ValueString is converted to a number implicitly, e.g. 600 over 3
                            ' intervals gives "3x200=600".
                            newDim.ValueOverride = ((num - il) & "x") + (Math.Round(newDim.ValueString / (num - il))).ToString() + "=" + ((Math.Round(newDim.ValueString / (num - il)) * (num - il)).ToString())
                        End If
                        ' The next run starts at the element where this one ended, and lenn
                        ' records the spacing to compare against.
                        il = kkk

                        lenn = distance
                    Else
                        ' Aligned endpoints restart the run at kkk; otherwise only the reference
                        ' spacing is updated.
                        If ls = 0 Then
                            il = kkk
                            lenn = distance
                        Else
                            lenn = distance
                        End If

                    End If
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the dimension type's parameters by display name. Each named parameter except the
    ''' width factor must exist, because GetParameters(...)(0) throws on an empty result.
    ''' </summary>
    Public Shared Sub SetDimensType(ByVal doc As Document, ByVal dimensType As Autodesk.Revit.DB.DimensionType, ByVal Extension_line_length As Double, ByVal Extension_lines_extension As Double, ByVal Text_size As Double, ByVal Text_font As String, ByVal snap_distance As Double, ByVal Text_offset As Double, ByVal Width_factor As Double, ByVal Color As Double, ByVal Mark_size As Double)
        dimensType.GetParameters("尺寸界线长度")(0).Set(Extension_line_length)
        dimensType.GetParameters("尺寸界线延伸")(0).Set(Extension_lines_extension)
        dimensType.GetParameters("文字大小")(0).Set(Text_size)
        dimensType.GetParameters("文字字体")(0).Set(Text_font)
        dimensType.GetParameters("尺寸标注线捕捉距离")(0).Set(snap_distance)
        dimensType.GetParameters("文字偏移")(0).Set(Text_offset)
        ' The width factor is looked up under two alternative names and set as text; if neither
        ' exists, it is left unchanged.
        If dimensType.LookupParameter("宽度系数") IsNot Nothing Then
            dimensType.GetParameters("宽度系数")(0).SetValueString(Width_factor)
        ElseIf dimensType.LookupParameter("宽度因子") IsNot Nothing Then
            dimensType.GetParameters("宽度因子")(0).SetValueString(Width_factor)
        End If
        dimensType.GetParameters("颜色")(0).Set(Color)
        ' "记号" holds the id of the tick mark element, whose "记号尺寸" is then set. That element may
        ' be shared by other dimension types.
        Dim mark As Element = doc.GetElement(dimensType.GetParameters("记号")(0).AsElementId)
        mark.GetParameters("记号尺寸")(0).Set(Mark_size)
    End Sub
    ''' <summary>
    ''' Picks which endpoint index (0 or 1) lies on the upper side of the segment in the active
    ''' view, returning it in numup and the other index in numdown.
    ''' </summary>
    Public Shared Sub pdupdown(ByVal doc As Document, ByVal xyz0 As XYZ, ByVal xyz1 As XYZ, ByRef numup As Integer, ByRef numdown As Integer)
        ' An unbounded line through xyz0 along the view's up direction; projecting xyz1 onto it
        ' tells whether xyz1 lies above or below.
        Dim maxref As Line = Line.CreateBound(xyz0 + doc.ActiveView.UpDirection, xyz0 - doc.ActiveView.UpDirection)
        maxref.MakeUnbound()
        Dim pt As XYZ = maxref.Project(xyz1).XYZPoint
        Dim segment As Line = Line.CreateBound(xyz0, xyz1)
        Dim linenew As Line = Line.CreateBound(xyz0 + doc.ActiveView.RightDirection, xyz0 - doc.ActiveView.RightDirection)
        ' For a segment horizontal in the view, the end at index 0 is "up" when the segment points
        ' along RightDirection, e.g. a line drawn left to right gives numup 0.
        If (IsParallelLine(segment, linenew)) Then
            If (DrawDimensionsProlife.IsSameXyz(xyz1.Subtract(xyz0).Normalize, doc.ActiveView.RightDirection, 0.001)) Then
                numup = 0
                numdown = 1
            Else
                numup = 1
                numdown = 0
            End If

        Else
            ' For other segments, a projection above xyz0 makes index 1 (xyz1) the upper end; a
            ' segment drawn upward gives numup 1.
            If (DrawDimensionsProlife.IsSameXyz(pt.Subtract(xyz0).Normalize, doc.ActiveView.UpDirection, 0.001)) Then
                numdown = 0
                numup = 1
            Else
                numdown = 1
                numup = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns a unit vector perpendicular to the line in the view plane: the view's up direction
    ''' for horizontal lines, otherwise the side facing away from RightDirection.
    ''' </summary>
    Public Shared Function liverticalne(ByVal doc As Document, ByVal cur As Curve) As XYZ
        Dim xn As XYZ
        ' IsParallelLine needs a Line here; any other curve type fails the type comparison and
        ' takes the Else branch.
        If (IsParallelLine(cur, Line.CreateBound(doc.ActiveView.RightDirection, doc.ActiveView.RightDirection * -1))) Then
            xn = doc.ActiveView.UpDirection

        Else
            ' The line is shifted one unit along RightDirection, so the offset from the shifted
            ' line to the midpoint is perpendicular and points back toward the opposite side.
            Dim linenew As Line = cur.CreateTransformed(Autodesk.Revit.DB.Transform.CreateTranslation(doc.ActiveView.RightDirection))

            xn = cur.Evaluate(0.5, True).Subtract(linenew.Project(cur.Evaluate(0.5, True)).XYZPoint).Normalize
        End If
        Return xn
    End Function

    ''' <summary>
    ''' Classifies a bar by its centre's distances to the bottom and top faces. The nearer face
    ''' decides the side, but only within the threshold; beyond it the bar is "侧面筋". A failed
    ''' projection counts as distance 0. No return type is declared, so the String is returned as
    ''' Object.
    ''' </summary>
    Public Shared Function JudgeType(ByVal centerXyz As XYZ, ByVal downf As Face, ByVal upf As Face)
        Dim typestring As String


        ' 95 divided by the same 304.8 millimetre factor used elsewhere, about 0.3117 internal
        ' units.
        Dim mast As Double = 95 / 304.8

        Dim uplen As Double = 0
        If (upf.Project(centerXyz) IsNot Nothing) AndAlso (upf.Project(centerXyz).XYZPoint IsNot Nothing) Then
            uplen = Line.CreateBound(upf.Project(centerXyz).XYZPoint, centerXyz).Length
        End If

        Dim dowmLen As Double = 0
        If (downf.Project(centerXyz) IsNot Nothing) AndAlso (downf.Project(centerXyz).XYZPoint IsNot Nothing) Then
            dowmLen = Line.CreateBound(downf.Project(centerXyz).XYZPoint, centerXyz).Length
        End If

        ' Example: bottom 0.1 and top 1.0 give "底筋". If both projections fail, both distances are
        ' 0 and the top branch gives "面筋".
        If (dowmLen < uplen) Then
            If mast - dowmLen > 0 Then
                typestring = "底筋"
            Else
                typestring = "侧面筋"
            End If
        Else
            If mast - uplen > 0 Then
                typestring = "面筋"
            Else
                typestring = "侧面筋"
            End If
        End If
        Return typestring
    End Function

    ''' <summary>
    ''' Creates one tag for the host, retypes it and moves its head to the centre of the host's
    ''' bounding box in the active view. Nothing is created when scale is True.
    ''' </summary>
    Public Shared Sub CreateInsTag(doc As Document, Hostid As ElementId, scale As Boolean, tagTypeId As ElementId)
        Dim e = doc.GetElement(Hostid)
        Dim hostBox As BoundingBoxXYZ = e.BoundingBox(doc.ActiveView)

        Dim XX As Double = ((hostBox.Max.X + hostBox.Min.X) / 2)
        Dim YY As Double = ((hostBox.Max.Y + hostBox.Min.Y) / 2)
        Dim ZZ As Double = ((hostBox.Max.Z + hostBox.Min.Z) / 2)
        ' The tag is created at the origin and then moved, so its final head position comes only
        ' from the bounding box centre.
        If (scale = False) Then
            Dim createrIndependentTag As IndependentTag = RevitLib.RevitVersionClass.IndependentTagCreate(doc, doc.ActiveView, doc.GetElement(Hostid), New XYZ(0, 0, 0))
            createrIndependentTag.ChangeTypeId(tagTypeId)
            createrIndependentTag.TagHeadPosition = New XYZ(XX, YY, ZZ)
        End If

    End Sub

    ''' <summary>
    ''' Groups rebar by host and builds one data object per element of list that carries rebar, in
    ''' list order. When isSelect is True only selected hosts count; when False, selectIdList is
    ''' never read because AndAlso short-circuits.
    ''' </summary>
    Public Shared Function GetClassNameListEles(ByVal doc As Document, ByVal key As String, ByVal list As List(Of Element), ByVal selectIdList As HashSet(Of ElementId), ByVal isSelect As Boolean) As List(Of HostRebarDataClass)
        ''开始填写信息
        '1、记录钢筋所在的构件id  及该构件上的钢筋对象


        Dim hostid_rebar_Dic As New Dictionary(Of ElementId, List(Of Rebar))
        ' Every rebar in the document is scanned; the selection filter applies to its host id.
        Dim rebarIdList = (New FilteredElementCollector(doc)).OfClass(GetType(Rebar)).ToElementIds()

        For Each id In rebarIdList
            Dim ele = doc.GetElement(id)
            Dim rEle = CType(doc.GetElement(id), Rebar)
            Dim hostid = rEle.GetHostId
            ' Rebar hosted outside the selection is dropped before grouping when selection mode is
            ' on.
            If isSelect AndAlso (Not selectIdList.Contains(hostid)) Then
                Continue For

            End If
            If Not hostid_rebar_Dic.ContainsKey(hostid) Then
                hostid_rebar_Dic.Add(hostid, New List(Of Rebar))
            End If
            hostid_rebar_Dic(hostid).Add(rEle)
        Next


        Dim hostRductDataList As New List(Of HostRebarDataClass)
        '记录构件id  及该构件上的钢筋对象

        '2、遍历host图元
        For index = 0 To list.Count - 1

            ' Elements are taken in the caller's order, so the returned list follows it.
            Dim ele As Element = list(index)
            If isSelect AndAlso (Not selectIdList.Contains(ele.Id)) Then
                Continue For
            End If
            ' Hosts without rebar are left out, unlike in BathLogo, which creates empty objects
            ' for them.
            If hostid_rebar_Dic.ContainsKey(ele.Id) Then
                Dim rebarList = hostid_rebar_Dic(ele.Id)
                '大类分类 区分柱墙梁对象
                If key = "柱" Then
                    hostRductDataList.Add(New ColumnClass(doc, ele.Id, rebarList))
                ElseIf key = "墙" Then
                    hostRductDataList.Add(New WallClass(doc, ele.Id, rebarList))
                ElseIf key = "梁" Then
                    hostRductDataList.Add(New BeamClass(doc, ele.Id, rebarList))
                ElseIf key = "板" Then
                    hostRductDataList.Add(New BoardClass(doc, ele.Id, rebarList))
                ElseIf key = "其它" Then
                    ' The "其它" kind is built as a ColumnClass as well; any other key produces no
                    ' object.
                    hostRductDataList.Add(New ColumnClass(doc, ele.Id, rebarList))
                End If

            End If
        Next
        ' An empty list results when no listed element has rebar or when key matches none of the
        ' five kinds.
        Return hostRductDataList
    End Function
End Class
