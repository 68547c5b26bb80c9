' Numbers structural elements level by level and places or refreshes tag annotations for them,
' alongside two small rebar helpers. The public CreateLogo shows TagFrm, indexes existing tags
' carrying the "板标记" entity by the element they tag, and resolves one tag type per element class.
' It then groups the elements of each chosen class by level and hands each level to the private
' CreateLogo, which orders element centres from AddPtDb through OrderPt and writes the "标记"
' parameter. CreatIndependentTag relies on the same "板标记" entity and on those mark values, either
' replacing an element's existing tags or skipping elements whose mark is empty. CalcLengConfig
' fills the shared RebarTableStteingDic from the database and seeds a default row on first use.
Imports Autodesk.Revit.DB
Imports CadLib
Imports Func
Imports RevitLib
Imports SqlDbOperating
Partial Public Class PublicClass
    Public Shared ThreeDViewData As New ThreeDViewData


    ''' <summary>
    ''' Maps setting names to values for the rebar table; only CalcLengConfig fills it, and it is
    ''' shared by every caller in the process.
    ''' </summary>
    Public Shared RebarTableStteingDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Reports a hoop when the host's "样式" parameter reads "镫筋/箍筋". Otherwise it falls back to the
    ''' "构件类型" property, so a host with neither marker returns False.
    ''' </summary>
    Public Shared Function GetIsHoop(ByVal Host As Element) As Boolean
        Dim IsHoop As Boolean = False
        Dim stylePara As Parameter = Host.LookupParameter("样式")
        If stylePara IsNot Nothing AndAlso stylePara.AsValueString = "镫筋/箍筋" Then
            IsHoop = True
        Else
            If RevitDBOClass.GetPropertyValue(Host, "构件类型", FuncIxreVik.PubModule.doc) = "箍筋" Then
                IsHoop = True
            End If
        End If
        Return IsHoop
    End Function
    ''' <summary>
    ''' Loads the first row of RebarTableStteing into RebarTableStteingDic, keyed by column name.
    ''' When the table is missing or empty, it inserts a default row and builds the dictionary from
    ''' the same defaults.
    ''' </summary>
    Public Shared Sub CalcLengConfig()
        Dim xxSurfaceNumDs As New DataSet
        Dim sql As String = "select * from RebarTableStteing"
        g_db.QueryInterfacePara(sql, xxSurfaceNumDs, "")
        '如果没有数据，则新建一个
        If xxSurfaceNumDs Is Nothing OrElse xxSurfaceNumDs.Tables.Count = 0 OrElse xxSurfaceNumDs.Tables(0).Rows.Count = 0 Then
            Dim insertColumName As String = "序号,构件名称,钢筋编号,规格,钢筋简图(mm),图形参数,下料长度(mm),根数"
            ' The inserted row holds six values, while the dictionary below also gets "jtcc" and
            ' "xlcc" set to "0", which exist only in memory.
            sql = "insert into RebarTableStteing values('序号,构件名称,钢筋编号,规格,钢筋简图(mm),图形参数,下料长度(mm),根数','毫米单位','1毫米','四舍五入','1毫米','四舍五入')"
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            ' A fresh dictionary replaces any earlier contents, so every one of the eight Add
            ' calls below is on a new key and cannot throw.
            RebarTableStteingDic = New Dictionary(Of String, String)
            RebarTableStteingDic.Add("visibleColumn", "序号,构件名称,钢筋编号,规格,钢筋简图(mm),图形参数,下料长度(mm),根数")
            RebarTableStteingDic.Add("lengchange", "毫米单位")
            RebarTableStteingDic.Add("Imglengdw", "1毫米")
            RebarTableStteingDic.Add("imgqz", "四舍五入")
            RebarTableStteingDic.Add("xlLengdw", "1毫米")
            RebarTableStteingDic.Add("xlqz", "四舍五入")
            RebarTableStteingDic.Add("jtcc", "0")
            RebarTableStteingDic.Add("xlcc", "0")
        Else
            Dim row As DataRow = xxSurfaceNumDs.Tables(0).Rows(0)
            For i As Integer = 0 To row.ItemArray.Length - 1
                Dim cellname As String = xxSurfaceNumDs.Tables(0).Columns(i).ColumnName
                ' Keys already present keep their earlier value, so a second call does not refresh
                ' settings that changed in the table since the first.
                If RebarTableStteingDic.ContainsKey(cellname) = False Then
                    RebarTableStteingDic.Add(cellname, row(i).ToString)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates one tag per element in insEleList and marks it with the "板标记" entity so the public
    ''' CreateLogo can find it on a later run. Isyx chooses between a leaderless tag centred on the
    ''' element and a tag offset beside it.
    ''' </summary>
    Public Shared Sub CreatIndependentTag(ByVal doc As Document, ByVal insEleList As List(Of Element), ByVal ActiveView As View, ByVal floorTagDic As Dictionary(Of ElementId, List(Of ElementId)), ByVal tagTypeId As ElementId, Isyx As Boolean)
        '创建独立标记
        For Each instops As Element In insEleList
            ' An element that already has tags loses them and is tagged again without its mark
            ' being checked; only untagged elements must have a non-empty "标记" to be tagged.
            If floorTagDic.ContainsKey(instops.Id) Then
                doc.Delete(floorTagDic(instops.Id))
            Else
                Dim CanTag As Boolean = True
                For Each para As Parameter In instops.Parameters
                    If para.Definition.Name = "标记" Then
                        If (para.AsString = "") Then
                            CanTag = False
                        End If
                    End If
                Next
                If CanTag = False Then
                    Continue For
                End If

            End If
            '创建独立标记
            Dim newIndepTag As IndependentTag = RevitLib.RevitVersionClass.IndependentTagCreate(doc, ActiveView, instops, New XYZ(0, 0, 0))
            ' The tag type is changed before the head position is read, so the move below starts
            ' from the head of the final type.
            newIndepTag.ChangeTypeId(tagTypeId)
            Dim headpot As XYZ = newIndepTag.TagHeadPosition
            Dim newPot As XYZ = New XYZ(headpot.X, headpot.Y, 0)
            Dim bigbox As BoundingBoxXYZ = instops.BoundingBox(doc.ActiveView)
            ' The target is the centre of the element's bounding box in the active view, flattened
            ' to z = 0 like the head point, so the move stays in plan.
            Dim Insx As Double = (bigbox.Min.X + bigbox.Max.X) / 2
            Dim Insy As Double = (bigbox.Min.Y + bigbox.Max.Y) / 2
            Dim Insz As Double = 0
            Dim InsPoint As XYZ = New XYZ(Insx, Insy, Insz)
            Dim distance As XYZ = InsPoint - newPot
            ' Attaching the "板标记" entity is what lets GetElementIdByClassName in CreateLogo
            ' collect this tag and map it back to its element.
            RevitLib.RevitDBOClass.AddProperty(newIndepTag, RevitLib.RevitDBOClass.GetEntity("板标记", doc, Nothing, ""))
            ' Without a leader, the "引线" parameter is set to 0 when present, and the tag is moved
            ' by the head-to-centre vector so its head lands on the centre.
            If Isyx = False Then
                Dim ioParaList As IList(Of Parameter) = newIndepTag.GetParameters("引线")
                If ioParaList IsNot Nothing AndAlso ioParaList.Count > 0 Then
                    ioParaList(0).Set(0)
                End If
                ElementTransformUtils.MoveElement(doc, newIndepTag.Id, distance)
            Else
                If instops.Location IsNot Nothing AndAlso TypeOf instops.Location Is LocationCurve Then
                    If TypeOf (TryCast(instops.Location, LocationCurve).Curve) Is Line Then
                        Dim line As Line = TryCast(TryCast(instops.Location, LocationCurve).Curve, Line)
                        ' For a line from (0,0) to (10,0), the direction is (-1,0,0) and its cross
                        ' product with Z is (0,1,0), so the head goes 2 internal units to one side
                        ' of the centre.
                        Dim secondvctor As XYZ = (line.GetEndPoint(0) - line.GetEndPoint(1)).Normalize
                        Dim fourthvctor As XYZ = secondvctor.CrossProduct(XYZ.BasisZ)
                        newIndepTag.TagHeadPosition = InsPoint + fourthvctor * 2
                    Else
                        ' Non-line curves, and elements with no curve location, get a fixed offset
                        ' of 2 along +Y.
                        newIndepTag.TagHeadPosition = InsPoint + New XYZ(0, 2, 0)
                    End If
                Else
                    newIndepTag.TagHeadPosition = InsPoint + New XYZ(0, 2, 0)
                End If

            End If

        Next
    End Sub

    ''' <summary>
    ''' Entry point for numbering. It returns unless the dialog ends with OK, then works through
    ''' each level and class ticked in frm.CheckDic, with a marquee progress bar shown meanwhile.
    ''' </summary>
    Public Shared Sub CreateLogo(ByVal doc As Document, uidoc As Autodesk.Revit.UI.UIDocument)
        Dim frm As New TagFrm
        frm.doc = doc
        If frm.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
            Return
        End If

        ' Builds a lookup from each tagged element to all of its existing "板标记" tags. Elements
        ' with several tags collect every tag id in one list.
        Dim floorTagIdList As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, "板标记")
        Dim floorTagDic As New Dictionary(Of ElementId, List(Of ElementId))
        For Each taid As ElementId In floorTagIdList
            Dim ele As Element = doc.GetElement(taid)
            Dim floorTag As IndependentTag = Nothing
            If TypeOf ele Is IndependentTag Then
                floorTag = ele
            Else
                Continue For
            End If
            Dim LoacalId As ElementId = RevitVersionClass.TaggedLoaclElementid(floorTag)
            If floorTagDic.ContainsKey(LoacalId) = False Then
                floorTagDic.Add(LoacalId, New List(Of ElementId))
            End If
            floorTagDic(LoacalId).Add(taid)
        Next
        Dim tran = New Transaction(doc, "EvenThing")
        Dim tagTypeId As ElementId = Nothing
        Dim floorTagTypeId As ElementId = Nothing
        Dim columnTagTypeId As ElementId = Nothing
        Dim wallTagTypeId As ElementId = Nothing
        Dim LjtagTypeId As ElementId = Nothing
        Dim OtherTagTypeId As ElementId = Nothing
        Try
            ' Each class uses the first symbol of its tag family. If any lookup throws, the
            ' rollback leaves that type and the ones after it as Nothing, and those classes are
            ' skipped at the tagTypeId check.
            tran.Start()
            Dim fmyt As Family = CreateDetailElement.GetFamily(doc, "楼板编号标记")
            Dim famsymbs As List(Of Element) = RevitVersionClass.GetFamilySymbols(fmyt)
            For Each fams As Element In famsymbs
                floorTagTypeId = fams.Id
                Exit For
            Next
            fmyt = CreateDetailElement.GetFamily(doc, "柱编号标记")
            famsymbs = RevitVersionClass.GetFamilySymbols(fmyt)
            For Each fams As Element In famsymbs
                columnTagTypeId = fams.Id
                Exit For
            Next
            fmyt = CreateDetailElement.GetFamily(doc, "墙编号标记")
            famsymbs = RevitVersionClass.GetFamilySymbols(fmyt)
            For Each fams As Element In famsymbs
                wallTagTypeId = fams.Id
                Exit For
            Next
            fmyt = CreateDetailElement.GetFamily(doc, "梁编号标记")
            famsymbs = RevitVersionClass.GetFamilySymbols(fmyt)
            For Each fams As Element In famsymbs
                LjtagTypeId = fams.Id
                Exit For
            Next
            fmyt = CreateDetailElement.GetFamily(doc, "其它族类型标记")
            famsymbs = RevitVersionClass.GetFamilySymbols(fmyt)
            For Each fams As Element In famsymbs
                OtherTagTypeId = fams.Id
                Exit For
            Next
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try

        '创建标记
        Dim step1 As New Func.MarqueeProgressClass
        step1.StartProgress("正在生成标记，请稍候...")
        Dim notFloorIdList As New HashSet(Of ElementId)
        ' Caches the per-class level grouping, so a class ticked for several levels is grouped
        ' only once.
        Dim LevelclassEle As New Dictionary(Of String, Dictionary(Of ElementId, List(Of Element)))
        Dim levelClassView As New Dictionary(Of String, View)
        ' Each key of CheckDic is a level id and its value lists the class words ("板", "柱", "墙",
        ' "梁", "其它") to number on that level.
        For Each item As KeyValuePair(Of ElementId, List(Of String)) In frm.CheckDic
            For Each classita As String In item.Value
                Dim eleList As New List(Of Element)
                If classita = "板" Then
                    eleList = (New FilteredElementCollector(doc)).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors).ToElements
                    tagTypeId = floorTagTypeId
                ElseIf classita = "柱" Then
                    eleList = (New FilteredElementCollector(doc)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns).ToElements
                    eleList.AddRange((New FilteredElementCollector(doc)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements)
                    tagTypeId = columnTagTypeId
                ElseIf classita = "墙" Then
                    eleList = (New FilteredElementCollector(doc)).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls).ToElements
                    tagTypeId = wallTagTypeId
                ElseIf classita = "梁" Then
                    eleList = (New FilteredElementCollector(doc)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements
                    tagTypeId = LjtagTypeId
                ElseIf classita = "其它" Then
                    eleList = (New FilteredElementCollector(doc)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructConnections).ToElements
                    eleList.AddRange((New FilteredElementCollector(doc)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_GenericModel).ToElements)
                    eleList.AddRange((New FilteredElementCollector(doc)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFoundation).ToElements)
                    tagTypeId = OtherTagTypeId
                End If
                Dim ses As Integer = 0
                Dim levelFloorDic As New Dictionary(Of ElementId, List(Of Element))
                Try
                    If LevelclassEle.ContainsKey(classita) Then
                        levelFloorDic = LevelclassEle(classita)
                    Else
                        For Each es As Element In eleList
                            ' Elements for which no level is found are left out of the grouping
                            ' and are never numbered.
                            Dim lele As Level = RevitFloorClass.GetElemLevel(doc, es)
                            If lele Is Nothing Then
                                Continue For
                            End If
                            ses += 1
                            Dim oo As Element = doc.GetElement(es.GetTypeId)
                            If classita = "板" Then
                                Dim isci25 As Boolean = False
                                For Each pads As Parameter In oo.Parameters
                                    If pads.Definition.Name = "默认的厚度" Then
                                        Dim oooo As Double = pads.AsDouble
                                        ' Thickness is stored in feet and converted to
                                        ' millimetres. For example, 0.25 ft gives 76.2 mm, so the
                                        ' floor is not over 80 and is listed in notFloorIdList,
                                        ' while 0.2625 ft gives 80.01 mm and is numbered.
                                        If Math.Round(pads.AsDouble * 304.8, 3, MidpointRounding.AwayFromZero) > 80 Then
                                            isci25 = True
                                        End If
                                        Exit For
                                    End If
                                Next
                                ' A floor type without "默认的厚度" also leaves isci25 False, so such
                                ' floors get their mark cleared too.
                                If isci25 = False Then
                                    notFloorIdList.Add(es.Id)
                                End If
                            End If
                            If levelFloorDic.ContainsKey(lele.Id) = False Then
                                levelFloorDic.Add(lele.Id, New List(Of Element))
                            End If
                            levelFloorDic(lele.Id).Add(es)
                        Next
                        LevelclassEle.Add(classita, levelFloorDic)
                    End If
                Catch ex As Exception
                    ' Any failure ends the progress bar, shows the message and stops the whole
                    ' run; levels already committed by the private CreateLogo keep their marks.
                    step1.EndProgress()
                    MsgBox(ex.Message.ToString, , "错误提示")
                    Exit Sub
                End Try
                If tagTypeId Is Nothing Then
                Else
                    Try
                        ' Numbers one level of this class. The private method returns at once when
                        ' the level has no elements of the class.
                        CreateLogo(doc, classita, levelFloorDic, notFloorIdList, floorTagDic, tagTypeId, item.Key, levelClassView)
                    Catch ex As Exception
                        step1.EndProgress()
                        MsgBox(ex.Message.ToString, , "错误提示")
                        Exit Sub
                    End Try
                End If
            Next

        Next
        step1.EndProgress()


        MsgBox("标记生成成功，请到revit【属性】窗口中" & Chr(34) & "标记" & Chr(34) & "属性查看", , "提示")
    End Sub

    ''' <summary>
    ''' Writes sequential values into the "标记" parameter of every element of one class on one level,
    ''' inside its own transaction. Numbering follows the order OrderPt gives the element centres,
    ''' and the format is taken from Prj_TagInformation.
    ''' </summary>
    Private Shared Sub CreateLogo(ByVal doc As Document, ByVal className As String, ByVal levelFloorDic As Dictionary(Of ElementId, List(Of Element)), notFloorIdList As HashSet(Of ElementId), floorTagDic As Dictionary(Of ElementId, List(Of ElementId)), ByVal tagTypeId As ElementId, ByVal levelId As ElementId, ByRef levelClassView As Dictionary(Of String, View))
        Dim tran = New Transaction(doc, "EvenThing")
        ' A level with no elements of this class has nothing to number, so the method exits before
        ' touching the database.
        If levelFloorDic.ContainsKey(levelId) = False Then
            Exit Sub
        End If
        Dim insEleList As New List(Of ElementId)
        '获取项目配置
        Dim sql As String = "select *from Prj_TagInformation"
        Dim dataSet As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' The configuration rows are read by position: row 4 holds the numbering kind and row 5
        ' the number format.
        g_db.QueryInterfacePara(sql, dataSet, Nothing)

        Try
            tran.Start()
            '创建一个Array
            Dim arrlist As New ArrayList
            For Each eles As Element In levelFloorDic(levelId)
                insEleList.Add(eles.Id)
                ' Elements without a bounding box in the active view produce no point, so they are
                ' never numbered.
                AddPtDb(doc, eles, arrlist)
            Next
            '将结果排序
            OrderPt(dataSet, arrlist)
            ' The counter is shared by all elements of this class on the level and starts at 1
            ' again on each call.
            Dim startIndex As Integer = 1
            For Each item As Object In arrlist
                Dim pointEle As PointDouble = CType(item, PointDouble)
                Dim x As XYZ
                ' AddPtDb stored the centres in millimetres; dividing by 304.8 turns them back
                ' into feet.
                Dim pointx As Double = pointEle.X / 304.8
                Dim pointy As Double = pointEle.Y / 304.8
                x = New XYZ(pointx, pointy, 0)

                ' The flag holds the element id that AddPtDb saved, which maps the sorted point
                ' back to its element.
                Dim classEle As Element = doc.GetElement(New ElementId(pointEle.flag))
                Dim classNumIndex As Integer = 0
                ' Finds the 1-based position of this level among the grouping's keys. With keys
                ' L1, L2 and L3 and levelId L2, the index is 2, so the "1-1" format writes "2-5"
                ' for the fifth element.
                For Each ss As ElementId In levelFloorDic.Keys
                    classNumIndex += 1
                    If ss = levelId Then
                        Exit For
                    End If
                Next
                ' Thin floors get an empty mark and do not advance startIndex, so the numbered
                ' floors stay contiguous.
                If notFloorIdList.Contains(classEle.Id) Then
                    For Each pars As Parameter In classEle.Parameters
                        If pars.Definition.Name = "标记" Then
                            pars.Set("")
                            Exit For
                        End If
                    Next
                Else
                    Dim taKind As String = Nothing
                    ' With no configuration rows, the kind defaults to "0" and the plain "1"
                    ' format is used at the next check.
                    If dataSet.Tables(0).Rows.Count = 0 Then
                        taKind = "0"
                    Else
                        taKind = dataSet.Tables(0).Rows(4)("prjvalue")
                    End If
                    If taKind = "0" Then
                        ' In format "1" the fifth element gets "5", in "(1)" it gets "(5)", and in
                        ' "1-1" it gets the level index, a dash and then 5. Any other format value
                        ' writes nothing but still advances the counter.
                        If dataSet.Tables(0).Rows.Count = 0 OrElse dataSet.Tables(0).Rows(5)("prjvalue") = "1" Then
                            For Each pars As Parameter In classEle.Parameters
                                If pars.Definition.Name = "标记" Then
                                    pars.Set(startIndex.ToString)
                                    Exit For
                                End If
                            Next
                        ElseIf dataSet.Tables(0).Rows(5)("prjvalue") = "(1)" Then
                            For Each pars As Parameter In classEle.Parameters
                                If pars.Definition.Name = "标记" Then
                                    pars.Set("(" + startIndex.ToString + ")")
                                    Exit For
                                End If
                            Next

                        ElseIf dataSet.Tables(0).Rows(5)("prjvalue") = "1-1" Then
                            For Each pars As Parameter In classEle.Parameters
                                If pars.Definition.Name = "标记" Then
                                    pars.Set(classNumIndex.ToString + "-" + startIndex.ToString)
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' For any other kind, the number is prefixed with a class word taken from
                        ' the element's category, such as "梁3". Categories outside the four listed
                        ' get the bare number, because a Nothing string concatenates as empty.
                        For Each pars As Parameter In classEle.Parameters
                            Dim eleclass As String = Nothing
                            If classEle.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                                eleclass = "梁"
                            ElseIf classEle.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns Or classEle.Category.Id.IntegerValue = BuiltInCategory.OST_Columns Then
                                eleclass = "柱"
                            ElseIf classEle.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                                eleclass = "墙"
                            ElseIf classEle.Category.Id.IntegerValue = BuiltInCategory.OST_Floors Then
                                eleclass = "板"

                            End If
                            If pars.Definition.Name = "标记" Then
                                pars.Set(eleclass + startIndex.ToString)
                                Exit For
                            End If
                        Next

                    End If

                    startIndex += 1
                End If
            Next
            tran.Commit()
        Catch ex As Exception
            ' The rollback undoes every mark written on this level, and the rethrow lets the
            ' caller end the progress bar and report the error.
            tran.RollBack()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Adds the plan centre of the element's active-view bounding box, in millimetres, to arrList
    ''' for sorting.
    ''' </summary>
    Private Shared Sub AddPtDb(ByVal doc As Document, ByVal ele As Element, ByRef arrList As ArrayList)
        Dim bigbox As BoundingBoxXYZ = ele.BoundingBox(doc.ActiveView)
        If bigbox Is Nothing Then
            Exit Sub
        End If
        Dim insx As Double = (bigbox.Max.X + bigbox.Min.X) / 2
        Dim insy As Double = (bigbox.Max.Y + bigbox.Min.Y) / 2
        Dim insz As Double = 0
        Dim InsPoint As XYZ = New XYZ(insx, insy, insz)
        Dim pointEle As New PointDouble(InsPoint.X * 304.8, InsPoint.Y * 304.8)
        ' Storing the id's integer value lets the private CreateLogo find the element again after
        ' sorting.
        pointEle.flag = ele.Id.IntegerValue
        arrList.Add(pointEle)
    End Sub

End Class
