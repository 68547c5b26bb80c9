' Joins the geometry of Revit elements of the selected component classes with the elements they
' intersect on a level. ConnectFloorCPT walks the selected class names. For each one,
' ConnectByClassName gathers that class's elements, adding wall, column, opening, beam or floor
' classes for some kinds, runs the shared intersection pass and passes the list to Connect.
' Connect loads the database rules into the shared floorParam and turns each class into a list of
' type marks through the two spreadsheet lookups. It then groups each element's intersecting
' neighbours by type mark and joins the matching ones. The constructor fills both lookups, so it
' must run before any connection is made.
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.RebarModify
Imports CPTCalc.PubModule
Imports Elevation
Imports CPTCalc.GetCPTItem
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports RevitLib.RevitDBOClass
Imports CPTCalc.TransitionParamClass
Imports NPOI.XSSF.UserModel
Imports CPTCalc.BaseGraphy
Imports QUAVADOR
Imports SqlDbOperating
Imports CptLib

Imports LockClass
Imports RevitLib
Imports CPTCalc.AutoConnectionForm

Public Class ConnectClass

    ''' <summary>
    ''' Boxes for the level being calculated; ConnectFloorCPT rebuilds this for each class name, and
    ''' ConnectByClassName passes it to the intersection pass.
    ''' </summary>
    Public listBox As List(Of Intersect.CustomBox)
    ''' <summary>
    ''' Holds the user-defined rule collections; ConnectByClassName hands this same instance to each
    ''' calculation object, so rules that Connect loads here are visible to that object.
    ''' </summary>
    Dim floorParam As New FloorParamClass
    ''' <summary>
    ''' Class name to rule value, read from the .xlsx lookup; Connect makes no joins for a class
    ''' that is absent here.
    ''' </summary>
    Dim dirConnectItem As New Dictionary(Of String, String)
    ''' <summary>
    ''' Reinforcement item to a semicolon-separated list of type marks, read from the .xls lookup.
    ''' </summary>
    Dim dirReduceCptType As New Dictionary(Of String, String)
    ''' <summary>
    ''' Type mark to the elements that intersect the element being processed; GetAllInterElems
    ''' replaces it for each element, so it is Nothing until the first call.
    ''' </summary>
    Dim dicInterElems As Dictionary(Of String, Collection)
    Dim judge As New Judgement

    Sub New()

        ' Both lookups are read once per instance. A missing workbook makes the FileStream throw,
        ' and a key repeated in column 0 makes Dictionary.Add throw, so construction fails in
        ' either case.
        GetConnectItem()
        GetReduceCptType()

    End Sub

    ''' <summary>
    ''' Loads the quantity rule table into floorParam.userDefineRuleItemQD, keyed by calcClassname
    ''' followed by interClassname. A row lacking either name is skipped and an existing key is
    ''' kept, so the repeated calls from Connect add no duplicates.
    ''' </summary>
    Private Sub GetUserDefineCalcRuleItemQD()

        Dim dt As System.Data.DataSet = Nothing
        Dim sql As String = ""

        sql = "Select * from " & g_ModelRule
        g_db.SqlParameters.Clear()

        ' QueryInterfacePara fills dt; a False result leaves both the collection and IsQDDERule
        ' untouched.
        If g_db.QueryInterfacePara(sql, dt, g_ProviderType) Then

            If dt Is Nothing OrElse dt.Tables(0).Rows.Count = 0 Then

                dt.Dispose()
                dt = Nothing
                Exit Sub

            End If

            For Each row As System.Data.DataRow In dt.Tables(0).Rows

                If Not IsDBNull(row("calcClassname")) AndAlso row("calcClassname") <> "" Then
                    If Not IsDBNull(row("interClassname")) AndAlso row("interClassname") <> "" Then
                        ' The key joins the two names, e.g. calcClassname "A" and interClassname
                        ' "B" give "AB", which is also the key passed to Add below.
                        If Not floorParam.userDefineRuleItemQD.Contains(row("calcClassname") + row("interClassname")) Then
                            Dim modelclacRule = New ModelCalcRule()

                            ' Each column is copied only when it is present and not DBNull, so
                            ' missing values keep the ModelCalcRule defaults.
                            If Not row("id") Is Nothing AndAlso Not IsDBNull(row("id")) Then
                                modelclacRule.id = row("id")
                            End If
                            If Not row("pid") Is Nothing AndAlso Not IsDBNull(row("pid")) Then
                                modelclacRule.pid = row("pid")
                            End If
                            If Not row("formula") Is Nothing AndAlso Not IsDBNull(row("formula")) Then
                                modelclacRule.formula = row("formula")
                            End If
                            If Not row("description") Is Nothing AndAlso Not IsDBNull(row("description")) Then
                                modelclacRule.description = row("description")
                            End If
                            If Not row("calcClassname") Is Nothing AndAlso Not IsDBNull(row("calcClassname")) Then
                                modelclacRule.typename = row("calcClassname")
                            End If
                            If Not row("interClassname") Is Nothing AndAlso Not IsDBNull(row("interClassname")) Then
                                modelclacRule.countItem = row("interClassname")
                            End If

                            If Not row("method") Is Nothing AndAlso Not IsDBNull(row("method")) Then
                                modelclacRule.method = row("method")
                            End If

                            floorParam.userDefineRuleItemQD.Add(modelclacRule, CStr(row("calcClassname") + row("interClassname")))
                        End If
                    End If
                End If
            Next
            ' Reached only when the table had rows; an empty table exits above and leaves the flag
            ' unchanged.
            IsQDDERule = True
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads the connection rule table into floorParam.userDefineRuleItem in the same way as
    ''' GetUserDefineCalcRuleItemQD, but without setting IsQDDERule.
    ''' </summary>
    Private Sub GetUserDefineCalcRuleItem()

        Dim dt As System.Data.DataSet = Nothing
        Dim sql As String = ""

        sql = "Select * from " & g_ConnectRule
        g_db.SqlParameters.Clear()

        If g_db.QueryInterfacePara(sql, dt, g_ProviderType) Then

            If dt Is Nothing OrElse dt.Tables(0).Rows.Count = 0 Then

                dt.Dispose()
                dt = Nothing
                Exit Sub

            End If

            For Each row As System.Data.DataRow In dt.Tables(0).Rows

                If Not IsDBNull(row("calcClassname")) AndAlso row("calcClassname") <> "" Then
                    If Not IsDBNull(row("interClassname")) AndAlso row("interClassname") <> "" Then
                        If Not floorParam.userDefineRuleItem.Contains(row("calcClassname") + row("interClassname")) Then
                            Dim modelclacRule = New ModelCalcRule()

                            If Not row("id") Is Nothing AndAlso Not IsDBNull(row("id")) Then
                                modelclacRule.id = row("id")
                            End If
                            If Not row("pid") Is Nothing AndAlso Not IsDBNull(row("pid")) Then
                                modelclacRule.pid = row("pid")
                            End If
                            If Not row("formula") Is Nothing AndAlso Not IsDBNull(row("formula")) Then
                                modelclacRule.formula = row("formula")
                            End If
                            If Not row("description") Is Nothing AndAlso Not IsDBNull(row("description")) Then
                                modelclacRule.description = row("description")
                            End If
                            If Not row("calcClassname") Is Nothing AndAlso Not IsDBNull(row("calcClassname")) Then
                                modelclacRule.typename = row("calcClassname")
                            End If
                            If Not row("interClassname") Is Nothing AndAlso Not IsDBNull(row("interClassname")) Then
                                modelclacRule.countItem = row("interClassname")
                            End If

                            If Not row("method") Is Nothing AndAlso Not IsDBNull(row("method")) Then
                                modelclacRule.method = row("method")
                            End If

                            floorParam.userDefineRuleItem.Add(modelclacRule, CStr(row("calcClassname") + row("interClassname")))
                        End If
                    End If
                End If
            Next
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Row 0 is treated as a header. Rows missing either of the first two cells are skipped, and
    ''' cells are read through ToString, so a numeric cell is keyed by its text.
    ''' </summary>
    Private Sub GetConnectItem()
        Dim NPOIFilePath As String = RevitLib.SysPath & "Resources\连接项与过滤构件链表.xlsx"
        Using fs = New FileStream(NPOIFilePath, FileMode.Open)

        ' The .xlsx format needs XSSFWorkbook, while GetReduceCptType reads an .xls file and so
        ' uses HSSFWorkbook.
        Dim workBook As IWorkbook = New XSSFWorkbook(fs)
        Dim sheet = workBook.GetSheet("对照表")
        For i As Integer = 0 To sheet.LastRowNum
            If i <> 0 Then
                Dim row = sheet.GetRow(i)
                If row Is Nothing Then Continue For
                If row.GetCell(0) Is Nothing OrElse row.GetCell(1) Is Nothing Then Continue For
                Dim myKey = row.GetCell(0).ToString()
                Dim myValue = row.GetCell(1).ToString()
                dirConnectItem.Add(myKey, myValue)
            End If
        Next
        End Using

    End Sub

    ''' <summary>
    ''' Fills dirReduceCptType from the .xls workbook with the same header and empty-cell rules;
    ''' Connect later splits each value on ';'.
    ''' </summary>
    Private Sub GetReduceCptType()

        Dim NPOIFilePath As String = RevitLib.SysPath & "Resources\配筋项与过滤构件链表.xls"
        Using fs = New FileStream(NPOIFilePath, FileMode.Open)

        Dim workBook As IWorkbook = New HSSFWorkbook(fs)
        Dim sheet = workBook.GetSheet("对照表")
        For i As Integer = 0 To sheet.LastRowNum
            If i <> 0 Then
                Dim row = sheet.GetRow(i)
                If row Is Nothing Then Continue For
                If row.GetCell(0) Is Nothing OrElse row.GetCell(1) Is Nothing Then Continue For
                Dim myKey = row.GetCell(0).ToString()
                Dim myValue = row.GetCell(1).ToString()
                dirReduceCptType.Add(myKey, myValue)
            End If
        Next
        End Using

    End Sub

    ''' <summary>
    ''' For each element of classname, GetUserDefineRule turns the class's lookup value into
    ''' reduceCptType items. Each item maps through dirReduceCptType to type marks, and the
    ''' element's neighbours under each mark, filtered by FilterIntersectElement, are joined to it.
    ''' Every join adds one to calcComponentCount.
    ''' </summary>
    Private Sub Connect(ByVal listElems As List(Of Element), CurObj As BaseGraphy, ByVal classname As String)

        ' The rules are reloaded on each call so that floorParam, which CurObj shares, holds them
        ' before GetUserDefineRule runs; keys that are already present are kept.
        GetUserDefineCalcRuleItem()
        GetUserDefineCalcRuleItemQD()
        Dim colInterConnect = New Collection

        Try

            '生成要钢筋连接的元素
            For Each beAddElem In listElems

                If beAddElem Is Nothing Then Continue For
                Dim elemClaName = ElevationLib.MemoryProperDataClass.GetComponentClassName(beAddElem, m_doc)
                ' ConnectByClassName may add elements of other classes; they are skipped here and
                ' only take part in the intersection pass, though they still count in the progress
                ' fraction below.
                If elemClaName = classname Then
                    Dim secondCpts As ArrayList = Nothing
                    Dim reduceCptType As ArrayList = Nothing

                    Dim dirKeys = dirConnectItem.Keys

                    If dirKeys.Contains(classname) Then

                        CurObj.GetUserDefineRule(classname, dirConnectItem(classname), secondCpts, reduceCptType)
                        '收集由碰撞关系生成的要布置构件
                        GetAllInterElems(m_doc, beAddElem)

                        For Each reduceItem In reduceCptType
                            Dim keyElemName As String
                            If dirReduceCptType.Keys.Contains(CStr(reduceItem)) Then
                                ' A value such as "A;B" yields the marks A and B, and each is
                                ' looked up separately.
                                Dim strLst = dirReduceCptType(CStr(reduceItem)).Split(";")

                                For Each item In strLst
                                    keyElemName = item
                                    '过滤碰撞件
                                    If dicInterElems.Keys.Contains(keyElemName) Then
                                        ' The filtered result replaces colInterConnect. When a
                                        ' mark has no neighbours, colInterConnect is still empty
                                        ' from the Clear below (or from its creation), so the next
                                        ' check skips the mark.
                                        colInterConnect = CurObj.FilterIntersectElement(beAddElem, dicInterElems(keyElemName), False)

                                    End If
                                    If colInterConnect.Count = 0 Then Continue For
                                    For Each collem In colInterConnect
                                        ' The neighbour goes first, so JoinTwoElement makes it the
                                        ' cutting element and beAddElem the cut one.
                                        JoinTwoElement(collem, beAddElem)
                                        calcComponentCount += 1
                                    Next
                                    colInterConnect.Clear()

                                    ' Progress is the element's index over the list size, e.g.
                                    ' index 3 of 12 gives 3 / 12 * 100 = 25.
                                    Pro.SetProgressCPT(vbTab & vbTab & "计算 " & beAddElem.Name, listElems.IndexOf(beAddElem) / listElems.Count * 100)
                                Next
                            End If
                        Next

                    End If
                End If

            Next

        Catch ex As Exception
            ' Any failure ends the loop for this whole class and is shown in a message box.
            MessageBox.Show("出现错误：" & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Runs ConnectByClassName for each selected class on one level and updates the progress
    ''' window. Closing the window stops the run before the next class, and an exception ends the
    ''' loop with nothing reported.
    ''' </summary>
    Friend Sub ConnectFloorCPT(ByVal FloorNum As Integer, ByVal calcLevelId As ElementId, ByVal strfloor As String)

        Dim curValue As Double

        Try
            For Each classname As String In s_selectedClassNames
                ' E.g. the second of four class names gives 1 / 4 * 100 = 25.
                curValue = s_selectedClassNames.IndexOf(classname) / s_selectedClassNames.Count * 100

                If Pro.IsDisposed Then Exit For

                ' Rebuilt before each class because ConnectByClassName reads listBox.
                listBox = Intersect.GetLevelCustomBox(m_doc, calcLevelId, listProjectLevel, PubModule.V3D, Nothing, 0)

                Pro.SetProgress("计算 " & strfloor & " 构件 " & classname & " ...", curValue)

                ConnectByClassName(m_doc, classname, calcLevelId)

            Next

            Pro.SetProgress("计算 " & strfloor & " 构件 ", 100)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Gathers the class's elements for the level, takes the calculation object from GetCPTClass,
    ''' runs the shared intersection pass and then Connect, reporting progress at 0 and 100 around
    ''' Connect.
    ''' </summary>
    Private Sub ConnectByClassName(ByVal m_doc As Document, ByVal ClassName As String, ByVal calcLevelId As ElementId, Optional ByVal caption As String = Nothing)

        Dim listElems As List(Of Element) = GetFloorElementsByClassname(m_doc, ClassName, calcLevelId, caption)

        If listElems Is Nothing Then Exit Sub
        Dim curObj = New BaseGraphy

        GetCPTClass(ClassName, curObj)

        If curObj Is Nothing Then Exit Sub

        ' Assigning the reference shares this instance's rule collections with curObj.
        curObj.floorParam = floorParam

        Dim isLineDecorate = judge.IsLineDecorate(ClassName)
        Dim isAreaDecorate = judge.IsAreaDecorate(ClassName)
        Dim isTP = judge.IsTP(ClassName)
        Dim isBasics As Boolean = judge.IsBasics(ClassName)
        Dim isLDM = judge.IsLDM(ClassName)           '是否是楼地面构件
        ' For these kinds, the walls, columns, doors and windows, holes, niches and beams of the
        ' same level are appended to listElems, so the intersection pass sees them.
        If isTP Then

            If Not listElems Is Nothing AndAlso listElems.Count > 0 Then

                Dim connectLst As New Collection

                connectLst.Add(GetCptType.CoreTubeWall, GetCptType.CoreTubeWall)
                connectLst.Add(GetCptType.LongShearWall, GetCptType.LongShearWall)
                connectLst.Add(GetCptType.ReinforcedCol, GetCptType.ReinforcedCol)
                connectLst.Add(GetCptType.FillWall, GetCptType.FillWall)
                connectLst.Add(GetCptType.DoorWindow, GetCptType.DoorWindow)
                connectLst.Add(GetCptType.WallHole, GetCptType.WallHole)
                connectLst.Add(GetCptType.WallNiche, GetCptType.WallNiche)
                connectLst.Add(GetCptType.Girder, GetCptType.Girder)
                connectLst.Add(GetCptType.Beam, GetCptType.Beam)
                connectLst.Add(GetCptType.SecondBeam, GetCptType.SecondBeam)
                connectLst.Add(GetCptType.filletBeam, GetCptType.filletBeam)

                For Each str As String In connectLst
                    Dim joinLst = GetFloorElementsByClassname(m_doc, str, calcLevelId)
                    If joinLst Is Nothing OrElse joinLst.Count = 0 Then
                        Continue For
                    Else
                        listElems.AddRange(joinLst)
                    End If
                Next
            End If

        ElseIf isLDM Then
            ' Floor-finish classes are intersected with walls, columns and floors from the same
            ' level.
            Dim connectLst As New Collection

            connectLst.Add(GetCptType.CoreTubeWall, GetCptType.CoreTubeWall)
            connectLst.Add(GetCptType.LongShearWall, GetCptType.LongShearWall)
            connectLst.Add(GetCptType.ReinforcedCol, GetCptType.ReinforcedCol)
            connectLst.Add(GetCptType.Floor, GetCptType.Floor)

            For Each str As String In connectLst
                Dim joinLst = GetFloorElementsByClassname(m_doc, str, calcLevelId)
                If joinLst Is Nothing OrElse joinLst.Count = 0 Then
                    Continue For
                Else
                    listElems.AddRange(joinLst)
                End If
            Next
        End If

        ' Shared intersection pass over the gathered list, with the kind flags computed above.
        Intersect.GetAllInterElems(listBox, PubModule.V3D, m_doc, listElems, colIntersetElems, isLineDecorate, isAreaDecorate, isBasics, isTP)

        Pro.SetProgressCPT(vbTab & vbTab & "计算 " & curObj.curValue.cptClass, 0)

        Connect(listElems, curObj, ClassName)

        Pro.SetProgressCPT(vbTab & vbTab & "计算 " & curObj.curValue.cptClass, 100)

    End Sub

    ''' <summary>
    ''' Returns the elements of classname for a level, taken from colLevelClassnameElem, which is
    ''' keyed by level id text and then by class name. Column and beam classes are read from the
    ''' next level up, and also from the given level when that level is the lowest floor. Top beam
    ''' classes are read from the next level when that level is the highest floor, and also from the
    ''' given level. In Visual Basic, comparing a String to Nothing with = also matches "", so an
    ''' empty caption filters nothing.
    ''' </summary>
    Private Function GetFloorElementsByClassname(ByVal m_doc As Document, ByVal classname As String, ByVal levelid As ElementId, Optional ByVal caption As String = Nothing) As List(Of Element)
        Dim lstElems = New List(Of Element)
        If Not colLevelClassnameElem Is Nothing AndAlso colLevelClassnameElem.Count > 0 Then

            Dim curLevelid = levelid
            ' Example: level L2 with next level L3 reads L3's bucket, plus L2's bucket when L2 is
            ' the lowest floor.
            If classname = GetCptType.Column OrElse classname = GetCptType.Girder OrElse classname = GetCptType.Beam OrElse classname = GetCptType.SecondBeam OrElse classname = GetCptType.filletBeam OrElse classname = GetCptType.TiebeamLintel OrElse classname = GetCptType.CoupleColumn Then
                Dim nextLevel = GetNextLevel(m_doc, m_doc.GetElement(levelid), listProjectLevel)
                If Not nextLevel Is Nothing Then
                    curLevelid = nextLevel.Id
                End If

                ' The id comparison stops the same bucket from being read twice when there is no
                ' next level and curLevelid is still levelid.
                If Not curLevelid.IntegerValue = levelid.IntegerValue AndAlso IsLowestFloorElevation(m_doc, listProjectFloorLevel, listProjectLevel, levelid) AndAlso colLevelClassnameElem.Contains(levelid.IntegerValue) Then
                    ' CStr is needed because an Integer index on a Collection selects by position,
                    ' not by key.
                    Dim colLevelelem As Collection = colLevelClassnameElem(CStr(levelid.IntegerValue))
                    If Not colLevelelem Is Nothing AndAlso colLevelelem.Count > 0 AndAlso colLevelelem.Contains(classname) Then
                        Dim classnameElems As Collection = colLevelelem(classname)
                        If Not classnameElems Is Nothing AndAlso classnameElems.Count > 0 Then
                            For Each obj In classnameElems
                                If caption = Nothing OrElse caption = GetPropertyValue(m_doc.GetElement(CType(obj, Element).GetTypeId()), "类型标记", m_doc) Then
                                    lstElems.Add(obj)
                                End If

                            Next
                        End If
                    End If
                End If

            End If

            If classname = GetCptType.TopTBL OrElse classname = GetCptType.TopFrmGirderLong OrElse classname = GetCptType.TopFrmGirderCross OrElse classname = GetCptType.TopFrmBeam Then
                Dim nextLevel = GetNextLevel(m_doc, m_doc.GetElement(levelid), listProjectLevel)
                ' Requires a distinct next level that is the highest floor; otherwise this branch
                ' leaves curLevelid as it was.
                If Not nextLevel Is Nothing AndAlso Not nextLevel.Id.IntegerValue = levelid.IntegerValue AndAlso IsHighestFloorElevation(m_doc, listProjectFloorLevel, listProjectLevel, nextLevel.Id) Then
                    curLevelid = nextLevel.Id
                    If colLevelClassnameElem.Contains(levelid.IntegerValue) Then
                        Dim colLevelelem As Collection = colLevelClassnameElem(CStr(levelid.IntegerValue))
                        If Not colLevelelem Is Nothing AndAlso colLevelelem.Count > 0 AndAlso colLevelelem.Contains(classname) Then
                            Dim classnameElems As Collection = colLevelelem(classname)
                            If Not classnameElems Is Nothing AndAlso classnameElems.Count > 0 Then
                                For Each obj In classnameElems

                                    If caption = Nothing OrElse caption = GetPropertyValue(m_doc.GetElement(CType(obj, Element).GetTypeId()), "类型标记", m_doc) Then
                                        lstElems.Add(obj)
                                    End If

                                Next
                            End If
                        End If
                    End If
                End If
            End If

            ' Reads the bucket for curLevelid: the next level for the classes handled above, and
            ' the given level for the rest.
            If colLevelClassnameElem.Contains(curLevelid.IntegerValue) Then
                Dim colLevelelem As Collection = colLevelClassnameElem(CStr(curLevelid.IntegerValue))
                If Not colLevelelem Is Nothing AndAlso colLevelelem.Count > 0 AndAlso colLevelelem.Contains(classname) Then
                    Dim classnameElems As Collection = colLevelelem(classname)
                    If Not classnameElems Is Nothing AndAlso classnameElems.Count > 0 Then
                        For Each obj In classnameElems

                            If caption = Nothing OrElse caption = GetPropertyValue(m_doc.GetElement(CType(obj, Element).GetTypeId()), "类型标记", m_doc) Then
                                lstElems.Add(obj)
                            End If

                        Next
                    End If
                End If
            End If
        Else
            ' Without the cache, elements come straight from the model for the given level, and
            ' caption is not applied.
            lstElems = RevitLib.GetRevitElementClass.GetElementByClassName(m_doc, classname, m_doc.GetElement(levelid))
        End If

        Return lstElems
    End Function

    ''' <summary>
    ''' Replaces dicInterElems with this element's neighbours from
    ''' Intersect.GetAllIntersectElemInBox, grouped by their "类型标记" value, and leaves the element
    ''' itself out by id. The query and the type lookups use Func.PubModule.doc, not the m_doc
    ''' argument.
    ''' </summary>
    Protected Sub GetAllInterElems(ByVal m_doc As Document, ByVal element As Element)
        dicInterElems = New Dictionary(Of String, Collection)
        Dim ElementList As List(Of Element) = Intersect.GetAllIntersectElemInBox(Func.PubModule.doc, element, False, False, False)
        If Not ElementList Is Nothing Then
            Dim elemClassName = GetPropertyValue(Func.PubModule.doc.GetElement(element.GetTypeId), "类型标记", Func.PubModule.doc)
            For Each element2 As Element In ElementList
                If Not element2.Id.IntegerValue = element.Id.IntegerValue Then
                    Dim collemClassName As String = GetPropertyValue(Func.PubModule.doc.GetElement(element2.GetTypeId), "类型标记", Func.PubModule.doc)
                    If (collemClassName <> "" OrElse Not collemClassName Is Nothing) Then
                        ' A group is created the first time a mark appears.
                        If Not dicInterElems.ContainsKey(collemClassName) Then
                            dicInterElems.Add(collemClassName, New Collection)
                        End If
                        dicInterElems(collemClassName).Add(element2)
                    End If

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Joins the geometry of two elements and makes firstElement the cutting one, unless either
    ''' element is a door or a window. Failures are logged for both elements and are not rethrown.
    ''' </summary>
    Private Sub JoinTwoElement(ByVal firstElement As Element, ByVal secondElement As Element, Optional ByVal isOutWall As Boolean = False)
        ' Category ids are compared as integers against the built-in door and window categories.
        Dim lst As Integer() = {BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows}
        If Not (lst.Contains(firstElement.Category.Id.IntegerValue) Or lst.Contains(secondElement.Category.Id.IntegerValue)) Then
            Try
                ' Both ends of both walls are blocked from auto-joining while the geometry join is
                ' made, and they are allowed again in the Finally block, also when a later step
                ' throws.
                If firstElement.Category.Id.IntegerValue = BuiltInCategory.OST_Walls AndAlso secondElement.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                    WallUtils.DisallowWallJoinAtEnd(CType(firstElement, Wall), 1)
                    WallUtils.DisallowWallJoinAtEnd(CType(secondElement, Wall), 1)
                    WallUtils.DisallowWallJoinAtEnd(CType(firstElement, Wall), 0)
                    WallUtils.DisallowWallJoinAtEnd(CType(secondElement, Wall), 0)
                End If
                ' An existing join is kept; only its order is adjusted below.
                If JoinGeometryUtils.AreElementsJoined(m_doc, firstElement, secondElement) = False Then
                    JoinGeometryUtils.JoinGeometry(m_doc, firstElement, secondElement)
                End If
                ' With isOutWall the method returns here, so the join order is not switched.
                If isOutWall Then Exit Sub
                ' After this step, the first element cuts the second.
                If JoinGeometryUtils.IsCuttingElementInJoin(m_doc, firstElement, secondElement) = False Then
                    JoinGeometryUtils.SwitchJoinOrder(m_doc, firstElement, secondElement)
                End If
                ' For two framing members, joins are allowed again at both ends after the geometry
                ' join.
                If firstElement.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming AndAlso secondElement.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                    StructuralFramingUtils.AllowJoinAtEnd(CType(firstElement, FamilyInstance), 1)
                    StructuralFramingUtils.AllowJoinAtEnd(CType(secondElement, FamilyInstance), 1)
                    StructuralFramingUtils.AllowJoinAtEnd(CType(firstElement, FamilyInstance), 0)
                    StructuralFramingUtils.AllowJoinAtEnd(CType(secondElement, FamilyInstance), 0)
                End If
            Catch ex As Exception
                CalcLogClass.ErrorLog(firstElement)
                CalcLogClass.ErrorLog(secondElement)

            Finally
                ' Runs even after the isOutWall exit; the inner Try logs both elements if
                ' re-allowing the joins fails, so that failure does not escape.
                If firstElement.Category.Id.IntegerValue = BuiltInCategory.OST_Walls AndAlso secondElement.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                    Try
                        WallUtils.AllowWallJoinAtEnd(CType(firstElement, Wall), 1)
                        WallUtils.AllowWallJoinAtEnd(CType(secondElement, Wall), 1)
                        WallUtils.AllowWallJoinAtEnd(CType(firstElement, Wall), 0)
                        WallUtils.AllowWallJoinAtEnd(CType(secondElement, Wall), 0)
                    Catch ex As Exception
                        CalcLogClass.ErrorLog(firstElement)
                        CalcLogClass.ErrorLog(secondElement)
                    End Try
                End If
            End Try
        End If
    End Sub

End Class
