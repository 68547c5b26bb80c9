Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports CadLib
Imports CxGeometryLib
Imports DataStructureLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RebarEngine
Imports RebarFunc
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports SqlDbOperating

Partial Public Class PlanDrawPublicClass
    ''' <summary>
    ''' Sorts one column's rebar entries by cjCaption.isjj: 1 goes to jjDic, 2 to bbDic, 3 to hbDic,
    ''' and anything else to jqDic. Each dictionary counts how many entries share an info text. A
    ''' ByRef output is written only when its dictionary ends up non-empty, so otherwise the
    ''' caller's initial value stays.
    ''' </summary>
    Public Shared Sub GetPoleGjInfo(orderCjDic As Dictionary(Of Integer, RebarEngine.CJinfo), ByRef jjValue As String, ByRef bbValue As String, ByRef hbValue As String, ByRef allValue As String)
        Dim jjDic As New Dictionary(Of String, Integer)
        '边筋
        Dim bbDic As New Dictionary(Of String, Integer)
        '角筋
        Dim hbDic As New Dictionary(Of String, Integer)
        '腹筋
        Dim jqDic As New Dictionary(Of String, Integer)
        '角腹筋
        Dim jjNum As Integer = 0
        For Each keyDx In orderCjDic
            If keyDx.Value.cjCaption.isjj = 1 Then
                If jjDic.ContainsKey(keyDx.Value.cjCaption.info) Then
                    jjDic(keyDx.Value.cjCaption.info) += 1
                Else
                    jjDic.Add(keyDx.Value.cjCaption.info, 1)
                End If
                ' jjNum counts only entries with isjj = 1, not those folded into jjDic later, so
                ' the "exactly 4" test below sees the raw count.
                jjNum += 1
            ElseIf keyDx.Value.cjCaption.isjj = 2 Then
                If bbDic.ContainsKey(keyDx.Value.cjCaption.info) Then
                    bbDic(keyDx.Value.cjCaption.info) += 1
                Else
                    bbDic.Add(keyDx.Value.cjCaption.info, 1)
                End If
            ElseIf keyDx.Value.cjCaption.isjj = 3 Then
                If hbDic.ContainsKey(keyDx.Value.cjCaption.info) Then
                    hbDic(keyDx.Value.cjCaption.info) += 1
                Else
                    hbDic.Add(keyDx.Value.cjCaption.info, 1)
                End If
            Else
                If jqDic.ContainsKey(keyDx.Value.cjCaption.info) Then
                    jqDic(keyDx.Value.cjCaption.info) += 1
                Else
                    jqDic.Add(keyDx.Value.cjCaption.info, 1)
                End If
            End If
        Next
        ' isAdd records that a bb or hb group was folded into jjDic. Any such fold forces the full
        ' collapse below.
        Dim isAdd As Boolean = False
        ' A bb group with more than one info text cannot be written as one halved value, so all of
        ' it moves into jjDic with full counts.
        If bbDic.Count > 1 Then
            For Each key In bbDic
                If Not jjDic.ContainsKey(key.Key) Then
                    jjDic.Add(key.Key, key.Value)
                Else
                    jjDic(key.Key) += key.Value
                End If
            Next
            isAdd = True
            bbDic.Clear()
        ElseIf bbDic.Count = 1 Then
            ' A single bb text with an odd count would print as a fraction after GetCjValue halves
            ' it (3 gives 1.5), so it is folded into jjDic. An even count stays for bbValue.
            If bbDic.FirstOrDefault().Value Mod 2 <> 0 Then
                If Not jjDic.ContainsKey(bbDic.FirstOrDefault().Key) Then
                    jjDic.Add(bbDic.FirstOrDefault().Key, bbDic.FirstOrDefault().Value)
                Else
                    jjDic(bbDic.FirstOrDefault().Key) += bbDic.FirstOrDefault().Value
                End If
                bbDic.Clear()
                isAdd = True
            End If

        End If
        ' The bbDic rule applies here too: several texts, or one text with an odd count, are
        ' folded into jjDic.
        If hbDic.Count > 1 Then
            For Each key In hbDic
                If Not jjDic.ContainsKey(key.Key) Then
                    jjDic.Add(key.Key, key.Value)
                Else
                    jjDic(key.Key) += key.Value
                End If
            Next
            isAdd = True
            hbDic.Clear()
        ElseIf hbDic.Count = 1 Then
            If hbDic.FirstOrDefault().Value Mod 2 <> 0 Then
                If Not jjDic.ContainsKey(hbDic.FirstOrDefault().Key) Then
                    jjDic.Add(hbDic.FirstOrDefault().Key, hbDic.FirstOrDefault().Value)
                Else
                    jjDic(hbDic.FirstOrDefault().Key) += hbDic.FirstOrDefault().Value
                End If
                isAdd = True
                hbDic.Clear()
            End If
        End If

        ' Everything is merged into jqDic and reported only through allValue unless all three
        ' hold: jqDic is empty, nothing was folded, and jjNum is exactly 4. So jjValue, bbValue
        ' and hbValue are only set in that case, and bbDic and hbDic then each hold at most one
        ' text with an even count.
        If jqDic.Count > 0 OrElse isAdd OrElse jjNum <> 4 Then
            For Each kvp As KeyValuePair(Of String, Integer) In jjDic
                If Not jqDic.ContainsKey(kvp.Key) Then
                    jqDic.Add(kvp.Key, kvp.Value)
                Else
                    jqDic(kvp.Key) += kvp.Value
                End If
            Next
            jjDic.Clear()
            For Each kvp As KeyValuePair(Of String, Integer) In hbDic
                If Not jqDic.ContainsKey(kvp.Key) Then
                    jqDic.Add(kvp.Key, kvp.Value)
                Else
                    jqDic(kvp.Key) += kvp.Value
                End If
            Next
            hbDic.Clear()
            For Each kvp As KeyValuePair(Of String, Integer) In bbDic
                If Not jqDic.ContainsKey(kvp.Key) Then
                    jqDic.Add(kvp.Key, kvp.Value)
                Else
                    jqDic(kvp.Key) += kvp.Value
                End If
            Next
            bbDic.Clear()
        End If

        ' Example of that case: jjDic {"C25": 4}, bbDic {"C20": 4} and hbDic {"C20": 2} give
        ' jjValue "4C25", bbValue "2C20" and hbValue "1C20".
        If jjDic.Count > 0 Then
            jjValue = GetCjValue(jjDic, True)
        End If
        If bbDic.Count > 0 Then
            bbValue = GetCjValue(bbDic, False)
        End If
        If hbDic.Count > 0 Then
            hbValue = GetCjValue(hbDic, False)
        End If
        If jqDic.Count > 0 Then
            allValue = GetCjValue(jqDic, True)
        End If
    End Sub

    ''' <summary>
    ''' 获取跟随整体的钢筋
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="level"></param>
    ''' <param name="typename"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFloorClassRabarData(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, level As Autodesk.Revit.DB.Level, typename As String) As Dictionary(Of ElementId, Collection)
        '根据标高和类型获取钢筋
        Dim eleList As List(Of Element) = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, typename, level).Select(Function(r) doc.GetElement(r)).ToList
        ' Only distinct type ids are kept, so the result has one entry per type on this level, not
        ' one per instance.
        Dim typeIdList As New HashSet(Of ElementId)
        '类型id
        For i As Integer = 0 To eleList.Count - 1
            If typeIdList.Contains(eleList(i).GetTypeId) = False Then
                typeIdList.Add(eleList(i).GetTypeId)
            End If
        Next
        ' Keys are type ids. Callers that call doc.GetElement on a key get the type element, and
        ' their per-floor dictionaries are keyed by type id too.
        Dim reDic As New Dictionary(Of ElementId, Collection)
        For Each id In typeIdList
            Dim obj As Element = doc.GetElement(id)
            Dim col As New Collection
            '遍历拆分，获取编号，然后判断
            Dim insId As Integer = RebarDbClass.GetPudid(obj.Id.ToString, level.Id.IntegerValue)
            ' The property collection is looked up through an id built from the type id and the
            ' level id, so one type can carry different properties on different floors.
            col = RebarDbClass.GetNewProperCol(doc, Nothing, insId, 0, level.Id.IntegerValue)
            If reDic.ContainsKey(obj.Id) = False Then
                reDic.Add(obj.Id, col)
            End If
        Next
        Return reDic
    End Function

    ''' <summary>
    ''' Adds one inner dictionary per "柱墙图" floor, keyed by column type id. The floor key is added
    ''' with Add, so this must run before GetWallInfoData fills the same dictionary; the reverse
    ''' order throws on the duplicate floor key.
    ''' </summary>
    Public Shared Sub GetPoleInfoData(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByRef rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass)), drawNameSettingDic As Dictionary(Of String, List(Of DrawNameClass)))
        Dim poleClassName As New List(Of String)
        poleClassName.Add("框架柱")
        poleClassName.Add("墙柱")
        Dim listFloorId As New List(Of ElementId)
        '根据配置文件，获取所有的图层id
        For Each keyDx In drawNameSettingDic.Keys
            If keyDx <> "柱墙图" Then
                Continue For
            End If
            Dim drawNameStettings = drawNameSettingDic(keyDx)
            For Each dns In drawNameStettings
                Dim floorList = dns.ListId.Distinct.ToList
                listFloorId.AddRange(floorList)
            Next
        Next
        For i As Integer = 0 To listFloorId.Count - 1
            Dim rebarClassIdDic As New Dictionary(Of ElementId, PoleInfoClass)
            Dim level = doc.GetElement(listFloorId(i))
            For Each className In poleClassName
                Dim levelPole As Dictionary(Of ElementId, Collection) = GetFloorClassRabarData(doc, app, level, className)
                If levelPole.Count = 0 Then
                    Continue For
                End If
                '获取
                For Each kvp As KeyValuePair(Of ElementId, Collection) In levelPole
                    Dim pole As Element = doc.GetElement(kvp.Key)
                    Dim col As Collection = kvp.Value
                    ' Only rectangular sections ("矩形") are handled. Other sections get no entry at
                    ' all, not an empty one.
                    If col.Contains("JMXZ") = False Then
                        Continue For
                    End If
                    If col.Item("JMXZ") <> "矩形" Then
                        Continue For
                    End If
                    ' A missing "JMBJ" defaults to "矩形", which is not "是", so such columns take
                    ' the stored-property branch below.
                    Dim jmbj As String = "矩形"
                    If col.Contains("JMBJ") Then
                        jmbj = col.Item("JMBJ")
                    End If
                    Dim gjValue As String = ""
                    Dim jjValue As String = ""
                    Dim bbValue As String = ""
                    Dim hbValue As String = ""
                    Dim allValue As String = ""
                    Dim HxqGjValue As String = ""
                    Dim gjTypeValue As String = ""
                    ' With "是", the values are rebuilt from the column's limb graphics instead of
                    ' read from stored properties. That path needs the "pid" key; without it the
                    ' column gets no entry.
                    If jmbj = "是" Then

                        Dim pubPoleId As Integer = 0  '公共型id
                        If col.Contains("pid") <> True Then '有些程序漏洞
                            Continue For
                        End If
                        pubPoleId = col.Item("pid")
                        Dim limbGraphClass As New LimbGraphClass 'rebarFunc引用dll
                        limbGraphClass.init(20) '初始化距离为20
                        '获取所有的实例化轮廓
                        Dim backBackPublicGraphy As GraphicsBlock = Nothing
                        Dim backPublicGraphy() As GraphicsBlock = Nothing   '背景图
                        Dim orderCjDic As New Dictionary(Of Integer, CJinfo) '所有实例化轮廓
                        Dim instanceFzDic As New Dictionary(Of Integer, List(Of HoopRebarInfo))  '所有实例化的分组键为组键,値为筋
                        Dim insMaxIndex As Integer = 0  '当前实例化的最大x
                        limbGraphClass.GetPoleLimbGraphy(pole, pubPoleId, 1, backBackPublicGraphy, backPublicGraphy, orderCjDic, instanceFzDic)
                        ' jjValue, bbValue, hbValue and allValue follow GetPoleGjInfo's grouping
                        ' rules. gjValue and HxqGjValue are built from the hoop groups below.
                        GetPoleGjInfo(orderCjDic, jjValue, bbValue, hbValue, allValue)
                        Dim gjSet As New HashSet(Of String)
                        Dim gjzsSet As New HashSet(Of String)
                        ' Hoops with ishxg = 0 go into gjValue and all others into HxqGjValue.
                        ' Each info text appears once, joined by "+".
                        For Each fzKvp In instanceFzDic
                            For Each rssbarInfo In fzKvp.Value
                                If rssbarInfo.ishxg = 0 Then
                                    If Not gjSet.Contains(rssbarInfo.info) Then
                                        gjSet.Add(rssbarInfo.info)
                                    End If
                                Else
                                    If Not gjzsSet.Contains(rssbarInfo.info) Then
                                        gjzsSet.Add(rssbarInfo.info)
                                    End If
                                End If
                            Next
                        Next
                        For Each gj In gjSet
                            gjValue &= gj & "+"
                        Next
                        gjValue = gjValue.TrimEnd("+")
                        For Each gjzs In gjzsSet
                            HxqGjValue &= gjzs & "+"
                        Next
                        HxqGjValue = HxqGjValue.TrimEnd("+")
                    Else
                        If col.Contains("Link1_zxgj") Then
                            allValue = col.Item("Link1_zxgj").ToString
                        End If
                        If col.Contains("Link1_jj") Then
                            jjValue = col.Item("Link1_jj").ToString
                        End If
                        If col.Contains("Link1_bcgj") Then
                            bbValue = col.Item("Link1_bcgj").ToString
                        End If
                        If col.Contains("Link1_hcgj") Then
                            hbValue = col.Item("Link1_hcgj").ToString
                        End If
                        If col.Contains("gj") Then
                            gjValue = col.Item("gj").ToString
                        End If
                        If col.Contains("gjzs") Then
                            gjTypeValue = col.Item("gjzs")
                        End If
                        ' A numeric limb value is an id and is turned into its display name
                        ' through the database. Non-numeric text is kept as stored.
                        If IsNumeric(gjTypeValue) Then
                            gjTypeValue = SqlRebarData.GetzsNamebyhexzsid(CInt(gjTypeValue))
                        End If

                        ' HxqGjValue is set only when both keys exist. The limb name is added in
                        ' parentheses only when hxqzs is non-empty.
                        If col.Contains("hxqpj") And col.Contains("hxqzs") Then
                            If col.Item("hxqzs") <> "" Then
                                Dim hxqzs = col.Item("hxqzs")
                                If IsNumeric(hxqzs) Then
                                    hxqzs = SqlRebarData.GetzsNamebyhexzsid(CInt(hxqzs))
                                End If
                                HxqGjValue = col.Item("hxqpj") & "(" & hxqzs & ")"
                            Else
                                HxqGjValue = col.Item("hxqpj")
                            End If
                        End If
                    End If

                    ' The wall and beam fields are passed as empty strings.
                    Dim poleInfo As New PoleInfoClass(gjValue, jjValue, bbValue, hbValue, allValue, "", "", "", "", "", "", HxqGjValue, gjTypeValue)
                    ' Add throws if the same type id comes up twice for one floor.
                    rebarClassIdDic.Add(pole.Id, poleInfo)
                Next
            Next
            rebarFloorInfoDic.Add(level.Id, rebarClassIdDic)
        Next
    End Sub

    ''' <summary>
    ''' 获取该图层的墙身信息
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetWallInfoData(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByRef rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass)), drawNameSettingDic As Dictionary(Of String, List(Of DrawNameClass)))
        ' Adds wall entries to the inner dictionaries of "柱墙图" floors. A missing floor entry is
        ' created instead of throwing, so this can run after GetPoleInfoData on the same
        ' dictionary.
        Dim poleClassName As New List(Of String) From {"砼内墙", "砼外墙"}
        Dim listFloorId As New List(Of ElementId)
        '根据配置文件，获取所有的图层id
        For Each keyDx In drawNameSettingDic.Keys
            If keyDx <> "柱墙图" Then
                Continue For
            End If
            Dim drawNameStettings = drawNameSettingDic(keyDx)
            For Each dns In drawNameStettings
                Dim floorList = dns.ListId.Distinct.ToList
                listFloorId.AddRange(floorList)
            Next
        Next
        For i As Integer = 0 To listFloorId.Count - 1
            Dim level = doc.GetElement(listFloorId(i))
            If rebarFloorInfoDic.ContainsKey(level.Id) = False Then
                rebarFloorInfoDic.Add(level.Id, New Dictionary(Of ElementId, PoleInfoClass))
            End If
            For Each className In poleClassName
                Dim levelWall As Dictionary(Of ElementId, Collection) = GetFloorClassRabarData(doc, app, level, className)
                If levelWall.Count = 0 Then
                    Continue For
                End If
                '获取
                For Each kvp As KeyValuePair(Of ElementId, Collection) In levelWall
                    Dim wall As Element = doc.GetElement(kvp.Key)
                    Dim spfbStr As String = ""
                    Dim czfbStr As String = ""
                    Dim qtjjStr As String = ""
                    Dim col As Collection = kvp.Value
                    If col.Contains("spfb") Then
                        spfbStr = col.Item("spfb").ToString
                    End If
                    If col.Contains("czfb") Then
                        czfbStr = col.Item("czfb").ToString
                    End If
                    If col.Contains("qtljj") Then
                        qtjjStr = col.Item("qtljj").ToString
                    End If
                    ' Only the spfb, czfb and qtljj texts are carried. Constructor arguments are
                    ' positional and share slots with the column and beam data, so their order
                    ' must match the constructor.
                    Dim poleInfo As New PoleInfoClass("", "", "", "", "", spfbStr, czfbStr, qtjjStr, "", "", "", "", "")
                    ' Add throws if a wall type id is already present for the floor.
                    rebarFloorInfoDic(level.Id).Add(wall.Id, poleInfo)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Link beams on "梁图" floors follow the same pattern. Add is used for the floor key, so the
    ''' dictionary must not already hold those floors.
    ''' </summary>
    Public Shared Sub GetGriderInfoData(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByRef rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass)), drawNameSettingDic As Dictionary(Of String, List(Of DrawNameClass)))
        Dim poleClassName As New List(Of String)
        poleClassName.Add("连梁")
        Dim listFloorId As New List(Of ElementId)
        '根据配置文件，获取所有的图层id
        For Each keyDx In drawNameSettingDic.Keys
            If keyDx <> "梁图" Then
                Continue For
            End If
            Dim drawNameStettings = drawNameSettingDic(keyDx)
            For Each dns In drawNameStettings
                Dim floorList = dns.ListId.Distinct.ToList
                listFloorId.AddRange(floorList)
            Next
        Next
        For i As Integer = 0 To listFloorId.Count - 1
            Dim rebarClassIdDic As New Dictionary(Of ElementId, PoleInfoClass)
            Dim level = doc.GetElement(listFloorId(i))
            For Each className In poleClassName
                Dim levelGrid As Dictionary(Of ElementId, Collection) = GetFloorClassRabarData(doc, app, level, className)
                If levelGrid.Count = 0 Then
                    Continue For
                End If
                '获取
                For Each kvp As KeyValuePair(Of ElementId, Collection) In levelGrid
                    Dim grider As Element = doc.GetElement(kvp.Key)
                    Dim sbtcjStr As String = ""
                    Dim xbtcjStr As String = ""
                    Dim lgjStr As String = ""
                    Dim yjStr As String = ""
                    Dim ljjStr As String = ""
                    Dim zsStr As String = ""
                    Dim col As Collection = kvp.Value
                    If col.Contains("sbtcj") Then
                        sbtcjStr = col.Item("sbtcj").ToString
                    End If
                    If col.Contains("xbtcj") Then
                        xbtcjStr = col.Item("xbtcj").ToString
                    End If
                    If col.Contains("lgj") Then
                        lgjStr = col.Item("lgj").ToString
                    End If
                    If col.Contains("yj") Then
                        yjStr = col.Item("yj").ToString
                    End If
                    If col.Contains("ljj") Then
                        ljjStr = col.Item("ljj").ToString
                    End If
                    If col.Contains("gjzs") Then
                        zsStr = col.Item("gjzs")
                    End If

                    ' Arguments are positional, as for walls and columns, so their order must
                    ' match the constructor.
                    Dim poleInfo As New PoleInfoClass(lgjStr, "", "", "", "", "", "", ljjStr, sbtcjStr, xbtcjStr, yjStr, "", zsStr)
                    rebarClassIdDic.Add(grider.Id, poleInfo)
                Next
            Next
            rebarFloorInfoDic.Add(level.Id, rebarClassIdDic)
        Next
    End Sub

    ''' <summary>
    ''' 获取所有的构件钢筋
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllPoleBmp(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, Optional listNameClass As List(Of DrawNameClass) = Nothing) As Dictionary(Of ElementId, Dictionary(Of String, Dictionary(Of ElementId, Collection)))

        ' For each floor id in the given drawing groups, returns the column property collections
        ' grouped by class name. Floors without any column are left out. Add throws if one floor
        ' id appears twice in listNameClass.
        Dim floorList = RevitDBOClass.GetRevitFloor(doc)
        Dim poleClassName As New List(Of String) From {"框架柱", "墙柱"}
        Dim revitDic As New Dictionary(Of ElementId, Dictionary(Of String, Dictionary(Of ElementId, Collection)))
        For Each drawNameClass In listNameClass
            For Each l In drawNameClass.ListId
                Dim level = doc.GetElement(l)
                Dim rebarClassCollection As New Dictionary(Of String, Dictionary(Of ElementId, Collection))
                For Each classname In poleClassName
                    Dim levelPole As Dictionary(Of ElementId, Collection) = GetFloorClassRabarData(doc, app, level, classname)
                    If levelPole.Count = 0 Then
                        Continue For
                    End If
                    rebarClassCollection.Add(classname, levelPole)
                Next
                If rebarClassCollection.Count = 0 Then
                    Continue For
                End If
                revitDic.Add(l, rebarClassCollection)
            Next
        Next
        Return revitDic
    End Function

    ''' <summary>
    ''' Places support, top, bottom and central notes on beams. Beams already covered by an earlier
    ''' chain (listEleList) are skipped, so each continuous beam is annotated once. pubIdList and
    ''' newColLIst persist across the loop: property collections are cached per instance id, and
    ''' only the first chain with a given id gets the full central note, while later ones get the
    ''' simplified note. A failure on one beam is swallowed so the rest continue.
    ''' </summary>
    Public Shared Sub GetBeamData(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, drawingView As ViewPlan, elelist As List(Of ElementId))
        Dim leftSymbol As FamilySymbol = Nothing
        Dim rightSymbol As FamilySymbol = Nothing
        Dim upSymbol As FamilySymbol = Nothing
        Dim downSymbol As FamilySymbol = Nothing
        Dim jzzsSymbol As FamilySymbol = Nothing
        Dim jzzsSymbolSimplify As FamilySymbol = Nothing '简易的
        GetBeamSymbol(leftSymbol, rightSymbol, upSymbol, downSymbol, jzzsSymbol, jzzsSymbolSimplify)

        Dim hasGetId As New List(Of ElementId)
        Dim pubIdList As New HashSet(Of Integer)
        Dim newColLIst As New Dictionary(Of Integer, Collection) '记录该钢筋所计算的构件id为键，当前钢筋属性表为值
        For Each eId In elelist
            Dim obj = doc.GetElement(eId)
            If hasGetId.Contains(obj.Id) Then
                Continue For
            End If
            Dim colGride As New Collection
            Try
                RebarGriderClass.GetGriderKsCol(doc, app, obj, colGride)
            Catch ex As Exception
            End Try
            Dim backG = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, obj)
            Dim listEleList As New List(Of ElementId)
            RebarGriderClass.GetObjEleList(colGride, listEleList)
            hasGetId.AddRange(listEleList)
            Try
                SetAddPFSR(doc, app, colGride, leftSymbol, rightSymbol, upSymbol, downSymbol, jzzsSymbol,
                          drawingView, jzzsSymbolSimplify, pubIdList, newColLIst)  '还会旋转左支座
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Loads each annotation family and takes its first type. A family loaded without types is
    ''' deleted and loaded once more. Types are activated because Revit requires an active symbol
    ''' before placing instances.
    ''' </summary>
    Private Shared Sub GetBeamSymbol(ByRef leftSymbol As FamilySymbol, ByRef rightSymbol As FamilySymbol, ByRef upSymbol As FamilySymbol, ByRef downSymbol As FamilySymbol, ByRef jzzsSymbol As FamilySymbol, ByRef jzzsSymbolSimplify As FamilySymbol)
        '左支座
        Dim family = CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "左支座钢筋注释")
        Dim subss = RevitVersionClass.GetFamilySymbols(family)
        If subss.Count = 0 Then
            FuncIxreVik.PubModule.doc.Delete(family.Id)
            family = (CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "左支座钢筋注释"))
            subss = RevitVersionClass.GetFamilySymbols(family)
        End If
        leftSymbol = subss(0)
        If leftSymbol.IsActive = False Then
            leftSymbol.Activate()
        End If
        '右支座
        If rightSymbol Is Nothing OrElse rightSymbol.IsValidObject = False Then
            Dim familyr = CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "右支座钢筋注释")
            Dim subsr = RevitVersionClass.GetFamilySymbols(familyr)
            If subsr.Count = 0 Then
                FuncIxreVik.PubModule.doc.Delete(familyr.Id)
                familyr = (CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "右支座钢筋注释"))
                subsr = RevitVersionClass.GetFamilySymbols(familyr)
            End If
            rightSymbol = subsr(0)
            If rightSymbol.IsActive = False Then
                rightSymbol.Activate()
            End If
        End If
        '上部
        If upSymbol Is Nothing OrElse upSymbol.IsValidObject = False Then
            Dim familyu = CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "注释钢筋-上部钢筋")
            Dim subsu = RevitVersionClass.GetFamilySymbols(familyu)
            If subsu.Count = 0 Then
                FuncIxreVik.PubModule.doc.Delete(familyu.Id)
                familyu = (CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "注释钢筋-上部钢筋"))
                subsu = RevitVersionClass.GetFamilySymbols(familyu)
            End If
            upSymbol = subsu(0)
            If upSymbol.IsActive = False Then
                upSymbol.Activate()
            End If
        End If
        '下部
        If downSymbol Is Nothing OrElse downSymbol.IsValidObject = False Then
            Dim familyd = CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "注释钢筋-下部钢筋")
            Dim subsd = RevitVersionClass.GetFamilySymbols(familyd)
            If subsd.Count = 0 Then
                FuncIxreVik.PubModule.doc.Delete(familyd.Id)
                familyd = (CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "注释钢筋-下部钢筋"))
                subsd = RevitVersionClass.GetFamilySymbols(familyd)
            End If
            downSymbol = subsd(0)
            If downSymbol.IsActive = False Then
                downSymbol.Activate()
            End If
        End If
        '梁集中标注
        If jzzsSymbol Is Nothing OrElse jzzsSymbol.IsValidObject = False Then
            Dim familyd = CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "梁平法集中标注")
            Dim subsd = RevitVersionClass.GetFamilySymbols(familyd)
            If subsd.Count = 0 Then
                FuncIxreVik.PubModule.doc.Delete(familyd.Id)
                familyd = (CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "梁平法集中标注"))
                subsd = RevitVersionClass.GetFamilySymbols(familyd)
            End If
            ' The central-note family must provide types named "上部" and "上部简化".
            For Each et In subsd
                If et.Name = "上部简化" Then
                    jzzsSymbolSimplify = et
                ElseIf et.Name = "上部" Then
                    jzzsSymbol = et
                End If
            Next
            If jzzsSymbol.IsActive = False Or jzzsSymbolSimplify.IsActive = False Then
                jzzsSymbol.Activate()
                jzzsSymbolSimplify.Activate()
            End If

        End If
    End Sub

    ''' <summary>
    ''' 获取梁起终点标高偏移
    ''' </summary>
    ''' <param name="ele"></param>
    ''' <param name="drawingView"></param>
    ''' <param name="offsetvalue"></param>
    ''' <remarks></remarks>
    Private Shared Sub SetLCj(ele As Element, drawingView As ViewPlan, ByRef offsetvalue As String)
        ' Start and end offsets are divided by 1000 and formatted with three decimals. The one
        ' with the larger magnitude is used, and zero gives "". Example: start "-50" and end "0"
        ' give "(-0.050)". If the two differ by 1 or more after the division, offsetvalue is left
        ' unchanged.
        Dim sp As Double = CDbl(ele.GetParameters("起点标高偏移")(0).AsValueString) / 1000
        Dim ep As Double = CDbl(ele.GetParameters("终点标高偏移")(0).AsValueString) / 1000
        If Math.Abs(sp - ep) < 1 And Not Math.Abs(ep) < 0 Then
            Dim absSp As Double = Math.Abs(sp)
            Dim absEp As Double = Math.Abs(ep)
            If absSp > absEp Then
                offsetvalue = "(" & sp.ToString("F3") & ")"
            Else
                offsetvalue = "(" & ep.ToString("F3") & ")"
            End If
            If offsetvalue = "(0.000)" Then
                offsetvalue = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Places the notes for one beam chain. col holds the spans as NewGriderInfo, indexed from 1.
    ''' listGir(i - 1) holds the note texts for span i, so both must have the same order and count.
    ''' </summary>
    Public Shared Sub SetAddPFSR(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, col As Collection, LeftSymbol As FamilySymbol, RightSymbol As FamilySymbol,
                                 UpSymbol As FamilySymbol, DownSymbol As FamilySymbol, jzzsSymbol As FamilySymbol, drawingView As ViewPlan, jzzsSymbolSimplify As FamilySymbol,
                                 ByRef pubIdList As HashSet(Of Integer), ByRef newColLIst As Dictionary(Of Integer, Collection))
        '获取属性
        If col.Count = 0 Then
            Exit Sub
        End If
        Dim colValues As New Collection
        Dim planLevel = RevitFloorClass.GetElemFloorLevel(doc, CType(col(1), NewGriderInfo).Obj.element)
        Dim levelId = planLevel.Id.IntegerValue
        Dim insId = DBOperationClass.GetInsIdByRevitId(DBOperationClass.GetpubIdByRevitId(doc, CType(col(1), NewGriderInfo).Obj.element.GetTypeId.IntegerValue), levelId)
        ' Property collections are cached by instance id across calls through newColLIst.
        If newColLIst.ContainsKey(insId) Then
            colValues = newColLIst(insId)
        Else
            colValues = RebarFunc.RebarDbClass.GetNewProperCol(doc, CType(col(1), NewGriderInfo).Obj.element, insId, CType(col(1), NewGriderInfo).Obj.element.Id.IntegerValue, levelId)
            newColLIst.Add(insId, colValues)
        End If

        Dim IsSimpleGj As Integer = 0
        If colValues.Contains("JMBJ") AndAlso colValues.Item("JMBJ").ToString = "是" Then
            IsSimpleGj = 1
        End If
        Dim listGir As ArrayList = GirderFKModelClass.GetGriderKsAdd(col, CType(col(1), NewGriderInfo).Obj.element, IsSimpleGj)
        Dim newgrid As NewGriderInfo = CType(col(1), NewGriderInfo)
        Dim className As String = RevitDBOClass.GetPropertyValue(newgrid.Obj.element, "构件类型", doc)
        Dim backG = Graphics2DLib.Graphics2D.GetLocationGraphy(doc, app, newgrid.Obj.element)

        Dim backstartPoint As New PointDouble
        Dim backendPoint As New PointDouble
        backG.GetBegEndPoint(backstartPoint, backendPoint)
        Dim cenPoint As New PointDouble
        Dim rightPoint As New PointDouble
        Cx2DGeometry.GetLocationLeftAndRight(backstartPoint, backendPoint, cenPoint, rightPoint)
        Dim angle As Double = ComponentMath.GetLineAngle(cenPoint, rightPoint)
        Dim firstVaule As Double = 0
        ' GetGirderKSCol sets ObjLength and rightObj on each span, and the distance sums below
        ' depend on them, so it must run first.
        col = GetGirderKSCol(col)
        Dim girderface As Collection = Nothing
        Dim upfaces As Collection = Nothing, downfaces As Collection = Nothing
        RebarPublicClass.GetUpDownFace(doc, app, newgrid, upfaces, downfaces)
        Dim centerGJ As String = ""  '梁箍筋值
        Dim centerZS As String = ""  '梁箍筋肢数
        ' This is read before pubIdList.Add below. The first chain with this instance id therefore
        ' gets the full central note, and later chains get the simplified one.
        Dim isBigRebar As Boolean = pubIdList.Contains(insId)
        Dim girderSize As String = ""    '梁尺寸
        Dim isLcj As Boolean = True
        SetJzbz(col, colValues, className, app, upfaces, jzzsSymbol, newgrid.Obj.element, centerGJ, drawingView, jzzsSymbolSimplify, centerZS, isBigRebar, girderSize, isLcj)   '获取集中标注
        pubIdList.Add(insId)
        Dim floor As Double = 0
        Dim floorWidth As Double = 0
        ElevationLib.MemoryProperDataClass.GetGriderHeight(doc, CType(col(1), NewGriderInfo).Obj.element, floorWidth, floor, Nothing)
        Dim Count = col.Count
        For i As Integer = 1 To Count
            Dim Ginfo As NewGriderInfo = CType(col(i), NewGriderInfo)
            Dim lcjValue As String = ""
            Dim hValue As Double = 0
            Dim wValue As Double = 0
            ElevationLib.MemoryProperDataClass.GetGriderHeight(doc, Ginfo.Obj.element, wValue, hValue, Nothing)
            ' The span size text is cleared when it equals the chain's most common size
            ' (girderSize), so only differing spans get a size note. GetJZBZSize formats the same
            ' two GetGriderHeight outputs in the same order, so the strings compare like for like.
            lcjValue = CInt(hValue) & "x" & CInt(wValue)
            If lcjValue = girderSize Then
                lcjValue = ""
            End If
            Dim ksinfo As GirderFKModel = listGir(i - 1)

            Dim limbNum As String = ksinfo.LimbNum
            ' An empty limb count falls back to the chain's centre value. "2", "4" and "6" are
            ' kept as text; any other value is treated as an id and looked up.
            If limbNum = "" Then
                limbNum = centerZS
            Else
                If limbNum.Equals("2") = False And limbNum.Equals("4") = False And limbNum.Equals("6") = False Then
                    limbNum = SqlRebarData.GetzsNamebyhexzsid(CInt(limbNum)).ToString
                End If
            End If
            Dim listPT As List(Of XYZ) = upfaces.Item(1)  '获取梁的相对坐标
            ' templen is the distance to the start of span i: the earlier spans plus their right
            ' supports. Example: spans of 3000 and 4000 with a 300 support after the first give
            ' templen 3300 for span 2.
            Dim templen As Double = 0
            For y As Integer = 1 To i - 1   '跨号
                Dim gridinfo = CType(col(y), NewGriderInfo)
                templen += gridinfo.ObjLength
                If gridinfo.rightObj IsNot Nothing Then
                    templen += gridinfo.rightObj.lineObj.CalcLen
                End If
            Next
            ' longlenth runs through span i, and its own right support is subtracted below. With
            ' the numbers above, span 2 gives 7300, and its middle sits at 7300 - 4000 / 2 = 5300.
            Dim longlenth As Double = 0
            For y As Integer = 1 To i   '该输入左中右的全长
                Dim gridinfo = CType(col(y), NewGriderInfo)
                longlenth += gridinfo.ObjLength
                If gridinfo.rightObj IsNot Nothing Then
                    longlenth += gridinfo.rightObj.lineObj.CalcLen
                End If
            Next

            Dim newgrid2 As NewGriderInfo = CType(col(i), NewGriderInfo)
            Dim osLenth As Double = 0
            ElevationLib.MemoryProperDataClass.GetGriderHeight(doc, newgrid2.Obj.element, 0, osLenth, Nothing)   '设置高程
            Dim spfhValue As Double = 0
            If spfhValue > 0 Then   '获取上偏反
                firstVaule += spfhValue
            End If

            Dim leftVaule As XYZ = RebarGeometry.GetExtenPt(listPT(0), listPT(3), templen + firstVaule + 60)  '左边点
            Dim rightVaule As XYZ = RebarGeometry.GetExtenPt(listPT(1), listPT(2), templen + firstVaule + 60)   '右边点
            If className = "基础梁" Then
                leftVaule = RebarGeometry.GetExtenPt(leftVaule, rightVaule, -400)  '左边点
            Else
                leftVaule = RebarGeometry.GetExtenPt(rightVaule, leftVaule, -60)  '左边点
            End If

            Dim lc As LocationCurve = CType(newgrid.Obj.element.Location, LocationCurve)
            Dim earP_Angle As Double = lc.Curve.GetEndPoint(0).AngleTo(lc.Curve.GetEndPoint(1))
            Dim stPtAngle As Double = lc.Curve.GetEndPoint(1).AngleTo(lc.Curve.GetEndPoint(0))
            If newgrid2.rightObj IsNot Nothing Then
                longlenth -= newgrid2.rightObj.lineObj.CalcLen
            End If
            Dim rightLeft As XYZ = RebarGeometry.GetExtenPt(listPT(0), listPT(3), longlenth + firstVaule - 60)  '右边线左侧点用于绘制右支座钢筋注释
            rightVaule = RebarGeometry.GetExtenPt(listPT(1), listPT(2), longlenth + firstVaule - 60)

            If className = "基础梁" Then
                rightLeft = RebarGeometry.GetExtenPt(rightLeft, rightVaule, -400)
            Else
                rightLeft = RebarGeometry.GetExtenPt(rightVaule, rightLeft, -60)
            End If

            Dim midleft As XYZ = RebarGeometry.GetExtenPt(listPT(0), listPT(3), longlenth - newgrid2.ObjLength / 2) '中间点用于绘制上部钢筋
            rightVaule = RebarGeometry.GetExtenPt(listPT(1), listPT(2), longlenth - newgrid2.ObjLength / 2)
            If className = "基础梁" Then
                midleft = RebarGeometry.GetExtenPt(midleft, rightVaule, -400)
            Else
                midleft = RebarGeometry.GetExtenPt(rightVaule, midleft, -60)
            End If

            Dim midright As XYZ = RebarGeometry.GetExtenPt(listPT(0), listPT(3), longlenth - newgrid2.ObjLength / 2) '中间点用于绘制下部钢筋
            rightVaule = RebarGeometry.GetExtenPt(listPT(1), listPT(2), longlenth - newgrid2.ObjLength / 2)
            If className = "基础梁" Then
                midright = RebarGeometry.GetExtenPt(rightVaule, midright, -400)
            Else
                midright = RebarGeometry.GetExtenPt(midright, rightVaule, -80)
            End If

            Dim saveZsPt As XYZ = Nothing
            If className = "基础梁" Then
                saveZsPt = RebarGeometry.GetExtenPt(midright, rightVaule, -380)
            Else
                saveZsPt = RebarGeometry.GetExtenPt(midright, rightVaule, -390)
            End If

            Dim savePt As XYZ = Nothing

            If className = "基础梁" Then
                savePt = RebarGeometry.GetExtenPt(midright, rightVaule, -760)
            Else
                savePt = RebarGeometry.GetExtenPt(midright, rightVaule, -760)
            End If

            Dim familyInst As FamilyInstance = Nothing
            Dim offsetValue As String = ""
            SetLCj(Ginfo.Obj.element, drawingView, offsetValue)
            ' A support note is placed only where the span has that support and the support's
            ' steel text is non-empty.
            If newgrid2.leftObj IsNot Nothing AndAlso ksinfo.Leftsteel <> "" Then
                familyInst = doc.Create.NewFamilyInstance(leftVaule, LeftSymbol, drawingView)
                familyInst.GetParameters("信息")(0).Set(ksinfo.Leftsteel)
                rotateFamilyinstance(leftVaule, familyInst, angle)
            End If
            If newgrid2.rightObj IsNot Nothing AndAlso ksinfo.Rightsteel <> "" Then
                familyInst = doc.Create.NewFamilyInstance(rightLeft, RightSymbol, drawingView)
                familyInst.GetParameters("信息")(0).Set(ksinfo.Rightsteel)
                rotateFamilyinstance(rightLeft, familyInst, angle)
            End If
            ' A differing section size takes precedence: the top note then shows the size and not
            ' the centre steel.
            If ksinfo.Centersteel <> "" OrElse lcjValue <> "" Then
                familyInst = doc.Create.NewFamilyInstance(midleft, UpSymbol, drawingView)
                If lcjValue <> "" Then
                    familyInst.GetParameters("截面尺寸")(0).Set(lcjValue)
                Else
                    familyInst.GetParameters("信息")(0).Set(ksinfo.Centersteel)
                End If
                rotateFamilyinstance(midleft, familyInst, angle)
            End If
            If ksinfo.Bottomsteel <> "" OrElse offsetValue <> "0.000" Then
                ' The lower note needs bottom steel or an elevation difference. The difference is
                ' written only while isLcj is True, i.e. when GetLcjValue did not move a common
                ' value into the central note.
                If ksinfo.Bottomsteel <> "" OrElse offsetValue <> "" Then
                    familyInst = doc.Create.NewFamilyInstance(midright, DownSymbol, drawingView)
                    familyInst.GetParameters("下部钢筋")(0).Set(ksinfo.Bottomsteel)
                    familyInst.GetParameters("侧面钢筋")(0).Set(ksinfo.Sidesteel)
                    If isLcj Then
                        If offsetValue <> "" Then
                            familyInst.GetParameters("顶面高差")(0).Set(offsetValue)
                        End If
                    End If
                    Dim hoopStr As String = ksinfo.Hooppj & "(" & limbNum & ")"
                    ' The hoop text is repeated on a span only when it differs from the central
                    ' note's hoop text.
                    If ksinfo.Hooppj <> "" And hoopStr <> centerGJ Then
                        familyInst.GetParameters("箍筋")(0).Set(hoopStr)
                    Else
                        familyInst.GetParameters("箍筋")(0).Set("")
                    End If
                    rotateFamilyinstance(midright, familyInst, angle)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rotates about a vertical axis through xzy1 by 180 - angle degrees. Example: angle 0 turns
    ''' the element 180°, and angle 90 turns it 90°.
    ''' </summary>
    Private Shared Sub rotateFamilyinstance(xzy1 As XYZ, beam1 As Element, angle As Double)
        Dim p1 As New XYZ(xzy1.X, xzy1.Y, xzy1.Z + 10)
        Dim p2 As New XYZ(xzy1.X, xzy1.Y, xzy1.Z - 10)
        Dim a1 As Line = Line.CreateBound(p1, p2)
        ElementTransformUtils.RotateElement(FuncIxreVik.PubModule.doc, beam1.Id, a1, (180 - angle) * Math.PI / 180)
    End Sub

    ''' <summary>
    ''' 获取集中标注的值和插入点
    ''' </summary>
    ''' <param name="col"></param>
    ''' <param name="colValues"></param>
    ''' <param name="className"></param>
    ''' <param name="app"></param>
    ''' <param name="upfaces"></param>
    ''' <param name="jzzsSymbol"></param>
    ''' <param name="g_element"></param>
    ''' <param name="gjValue"></param>
    ''' <param name="drawingView"></param>
    ''' <param name="jzzsSymbolSimplify"></param>
    ''' <param name="gjzs"></param>
    ''' <remarks></remarks>
    Private Shared Sub SetJzbz(col As Collection, colValues As Collection, className As String, app As Autodesk.Revit.ApplicationServices.Application,
                               upfaces As Collection, jzzsSymbol As FamilySymbol, g_element As Element, ByRef gjValue As String,
                               drawingView As ViewPlan, jzzsSymbolSimplify As FamilySymbol, ByRef gjzs As String,
                               IsRebar As Boolean, ByRef girderSize As String, ByRef isLcj As Boolean)
        ' Works out the most common size and the common elevation difference first. Only span 1
        ' creates a note; later spans with the previous span's name are skipped. gjValue and gjzs
        ' are taken from colValues and do not depend on the span.
        Dim newgrid As NewGriderInfo = CType(col(1), NewGriderInfo)
        Dim girderface As Collection = Nothing
        RebarFunc.RebarPublicClass.GetUpDownFace(FuncIxreVik.PubModule.doc, app, newgrid, upfaces, girderface)
        Dim innerdata = Graphics2DLib.Graphics2D.GetLocationGraphy(FuncIxreVik.PubModule.doc, RebarFunc.PubModule.m_app, newgrid.Obj.element)
        Dim startPoint As New PointDouble
        Dim endPoint As New PointDouble
        innerdata.GetBegEndPoint(startPoint, endPoint)  '获取起始点
        Dim cenPoint As New PointDouble
        Dim rightPoint As New PointDouble
        Cx2DGeometry.GetLocationLeftAndRight(startPoint, endPoint, cenPoint, rightPoint)
        Dim angle As Double = ComponentMath.GetLineAngle(cenPoint, rightPoint)
        Dim totalLenth As Double = 0
        Dim lcjStr As String = ""
        '获取集中标注
        GetJZBZSize(col, girderSize)
        GetLcjValue(col, lcjStr, isLcj, drawingView)
        Dim Count = col.Count
        For i As Integer = 1 To Count
            Dim gridinfo As NewGriderInfo = col(i)
            totalLenth += gridinfo.Obj.lineObj.CalcLen
            If gridinfo.rightObj IsNot Nothing Then '添加右边长度
                totalLenth += gridinfo.rightObj.lineObj.CalcLen
            End If
            If gridinfo.ObjCol.Count <> 0 Then
                For Each obj In gridinfo.ObjCol
                    Dim ilnfo As NewGriderInfo = CType(obj, NewGriderInfo)
                    If Not obj Is col(i) Then
                        totalLenth += ilnfo.Obj.lineObj.CalcLen
                    End If
                Next
            End If


            If i = 1 Then

            Else
                If gridinfo.Obj.element.Name = CType(col(i - 1), NewGriderInfo).Obj.element.Name Then '直接创建的连续不创建集中标注
                    Continue For
                End If
            End If
            Dim pointList As List(Of XYZ) = upfaces(1)  '获取梁的相对坐标
            '创建集中标注键值对
            Dim resultPt As XYZ = Nothing
            Dim lcjEle As Element = Nothing
            Dim fistName As String = ""
            fistName = CType(col(i), NewGriderInfo).Obj.element.Name
            Dim jjValue As String = ""
            Dim countIndex As Integer = 0
            ' countIndex counts the non-empty texts among sbtcj, xbtcj, yj and lgj. The full
            ' note's leader is 600 mm plus 250 mm per text. Example: all four present give 1600 mm
            ' ≈ 5.25 ft.
            If colValues.Contains("sbtcj") Then
                Dim sbSideValue As String = colValues.Item("sbtcj").ToString
                jjValue = sbSideValue
                If sbSideValue.Equals("") = False Then
                    countIndex += 1
                End If
            End If
            Dim xbjjValue As String = ""
            If colValues.Contains("xbtcj") Then
                Dim xbSideValue As String = colValues.Item("xbtcj").ToString
                xbjjValue = xbSideValue
                If xbSideValue.Equals("") = False Then
                    countIndex += 1
                End If
            End If

            Dim gicNumValue As String = ""
            Dim yjValue As String = ""
            If colValues.Contains("yj") Then
                Dim yjSdeValue As String = colValues.Item("yj").ToString
                yjValue = yjSdeValue
                If yjSdeValue.Equals("") = False Then
                    countIndex += 1
                End If
            End If
            If colValues.Contains("gjzs") Then
                gjzs = colValues.Item("gjzs").ToString
                ' The span rule applies here too: "2", "4" and "6" stay as text, and other values
                ' are looked up by id.
                If gjzs.Equals("2") = False And gjzs.Equals("4") = False And gjzs.Equals("6") = False Then
                    gjzs = SqlRebarData.GetzsNamebyhexzsid(CInt(gjzs))
                End If
            End If
            If colValues.Contains("lgj") Then
                gicNumValue = colValues.Item("lgj").ToString
                If gjzs <> "" Then
                    gjValue = gicNumValue & "(" & gjzs & ")"
                Else
                    gjValue = gicNumValue
                End If

                If gicNumValue.Equals("") = False Then
                    countIndex += 1
                End If
            End If

            If i = 1 Then
                Dim cc As Curve = GeometryGraphy.GetLocationCurve(gridinfo.Obj.element)
                Dim sqlStr As String = "select * from pub_cpt_class_select "
                Dim da As DataSet = Nothing
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
                SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, da, Nothing)
                ' isSimplifyBeam takes the value from the last row returned.
                Dim isSimplifyBeam As Integer = 0
                If Not da Is Nothing AndAlso da.Tables.Count > 0 AndAlso da.Tables(0).Rows.Count > 0 Then
                    For Each r As DataRow In da.Tables(0).Rows()
                        isSimplifyBeam = r("isSimplifyBeam")
                    Next
                End If
                Dim llen As Double = cc.Length
                ' The parameter is half the span's drawing length divided by the curve length, so
                ' the note sits at the middle of the first span. Example: a 6000 mm span on a 30
                ' ft beam curve gives 6000 / 2 / 304.8 / 30 ≈ 0.33. For straight beams, a value
                ' over 1 is replaced by 0.5.
                If TypeOf gridinfo.Obj.lineObj Is ArcBlock Then
                    Dim lenth As Double = gridinfo.Obj.lineObj.CalcLen / 2 / 304.8 / llen
                    resultPt = cc.Evaluate(lenth, True)
                Else
                    Dim lenth As Double = gridinfo.Obj.lineObj.CalcLen / 2 / 304.8 / llen
                    If lenth > 1 Then
                        resultPt = cc.Evaluate(0.5, True)
                    Else
                        resultPt = cc.Evaluate(lenth, True)
                    End If

                End If
                ' Z is the view level's elevation, not the beam's height.
                resultPt = New XYZ(resultPt.X, resultPt.Y, drawingView.GenLevel.Elevation)
                Dim Height As Double
                Dim lcjresultPt As XYZ
                Dim lcjLine As Line
                Dim ZsLine As Line
                If className = "基础梁" Then

                    lcjresultPt = New XYZ(resultPt.X, resultPt.Y + (600 + countIndex * 250) / 304.8, drawingView.GenLevel.Elevation)
                    lcjLine = Line.CreateBound(resultPt, lcjresultPt)
                    ' VB gives And priority over Or. The simplified note is therefore used for
                    ' "连梁" when isSimplifyBeam is 1, and whenever IsRebar is True.
                    If (isSimplifyBeam = 1 And className = "连梁" Or IsRebar) Then

                        Height = 600 / 304.8
                        lcjresultPt = New XYZ(resultPt.X, resultPt.Y + Height, drawingView.GenLevel.Elevation)
                        ZsLine = Line.CreateBound(resultPt, lcjresultPt)
                        lcjEle = FuncIxreVik.PubModule.doc.Create.NewFamilyInstance(ZsLine, jzzsSymbolSimplify, drawingView)
                    Else
                        lcjEle = FuncIxreVik.PubModule.doc.Create.NewFamilyInstance(lcjLine, jzzsSymbol, drawingView)
                    End If

                Else
                    lcjresultPt = New XYZ(resultPt.X, resultPt.Y + (600 + countIndex * 250) / 304.8, drawingView.GenLevel.Elevation)
                    lcjLine = Line.CreateBound(resultPt, lcjresultPt)
                    If (isSimplifyBeam = 1 And className = "连梁" Or IsRebar) Then
                        Height = 600 / 304.8
                        lcjresultPt = New XYZ(resultPt.X, resultPt.Y + Height, drawingView.GenLevel.Elevation)
                        ZsLine = Line.CreateBound(resultPt, lcjresultPt)
                        lcjEle = FuncIxreVik.PubModule.doc.Create.NewFamilyInstance(ZsLine, jzzsSymbolSimplify, drawingView)
                    Else
                        lcjEle = FuncIxreVik.PubModule.doc.Create.NewFamilyInstance(lcjLine, jzzsSymbol, drawingView)
                    End If

                End If

                If lcjEle Is Nothing Then
                    Continue For
                End If
                ' The note is marked with its kind, span index and owning beam id.
                RevitDBOClass.SetPropertyValue(lcjEle, "构件类型", "集中标注", FuncIxreVik.PubModule.doc)
                RevitDBOClass.SetPropertyValue(lcjEle, "跨数", i.ToString, FuncIxreVik.PubModule.doc)
                RevitDBOClass.SetPropertyValue(lcjEle, "所属构件", newgrid.Obj.element.Id.ToString, FuncIxreVik.PubModule.doc)
                RevitDBOClass.SetPropertyValue(lcjEle, "标注位置", "集中标注", FuncIxreVik.PubModule.doc)

                If (isSimplifyBeam = 1 And className = "连梁" Or IsRebar) Then
                    Dim oldName As String = fistName
                    ' Removes a size group such as "(300x600)" from the name; if nothing is left,
                    ' the original name is kept. Example: "KL1(300x600)" becomes "KL1".
                    fistName = Regex.Replace(fistName, "[\（\(]*\d+[x\*X]+\d+[）\)]*", "")
                    If fistName = "" Then
                        fistName = oldName
                    End If

                    lcjEle.GetParameters("梁名称")(0).Set(fistName)
                    lcjEle.GetParameters("箍筋")(0).Set("")
                    lcjEle.GetParameters("侧面钢筋")(0).Set("")
                    lcjEle.GetParameters("上部钢筋")(0).Set("")
                    lcjEle.GetParameters("下部钢筋")(0).Set("")
                    lcjEle.GetParameters("顶面高差")(0).Set("")
                Else
                    For Each par As Parameter In lcjEle.Parameters
                        Dim parName = par.Definition.Name
                        If parName = "箍筋" Then
                            par.Set(gjValue)
                        ElseIf parName = "侧面钢筋" Then
                            par.Set(yjValue)
                        ElseIf parName = "上部钢筋" Then
                            ' For "基础梁" the upper and lower texts swap: "上部钢筋" gets xbtcj and
                            ' "下部钢筋" gets sbtcj.
                            If className = "基础梁" Then
                                par.Set(xbjjValue)
                            Else
                                par.Set(jjValue)
                            End If
                        ElseIf parName = "下部钢筋" Then
                            If className = "基础梁" Then
                                par.Set(jjValue)
                            Else
                                par.Set(xbjjValue)
                            End If
                        ElseIf parName = "梁名称" Then
                            ' The size group, including any parentheses around it, is replaced by
                            ' girderSize.
                            fistName = Regex.Replace(fistName, "[\（\(]*\d+[x\*X]+\d+[）\)]*", girderSize)
                            par.Set(fistName)
                        ElseIf parName = "顶面高差" Then
                            If lcjStr <> "" Then
                                par.Set(lcjStr)
                            Else
                                par.Set("")
                            End If
                        End If
                    Next
                End If
                Dim xyz1 As New XYZ(resultPt.X, resultPt.Y, resultPt.Z + 10)
                Dim xyz2 As New XYZ(resultPt.X, resultPt.Y, resultPt.Z - 10)
                Dim l As Line = Line.CreateBound(xyz1, xyz2)
                ElementTransformUtils.RotateElement(FuncIxreVik.PubModule.doc, lcjEle.Id, l, (180 - angle) * Math.PI / 180)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Sets lcj and turns isLcj False only when every span has the same non-empty elevation
    ''' difference. The value then goes in the central note and the span notes omit it. Example:
    ''' three spans that all give "(-0.050)".
    ''' </summary>
    Private Shared Sub GetLcjValue(col As Collection, ByRef lcj As String, ByRef isLcj As Boolean, drawingView As ViewPlan)
        Dim keyLaCJDic As New Dictionary(Of String, List(Of Element))
        Dim count As Integer = col.Count
        For i As Integer = 1 To count
            Dim lcjvalue As String = ""
            Dim lcjele As Element = col(i).Obj.element
            SetLCj(lcjele, drawingView, lcjvalue)
            If lcjvalue = "" Then
                Continue For
            End If
            If Not keyLaCJDic.ContainsKey(lcjvalue) Then
                keyLaCJDic.Add(lcjvalue, New List(Of Element))
            End If
            keyLaCJDic(lcjvalue).Add(lcjele)
        Next
        If keyLaCJDic.Count = 1 AndAlso keyLaCJDic.Values(0).Count = col.Count Then
            isLcj = False
            lcj = keyLaCJDic.Keys(0)
        End If
    End Sub

    ''' <summary>
    ''' Picks the size text shared by the most spans. On a tie, the one reached first wins because
    ''' the comparison is strict.
    ''' </summary>
    Private Shared Sub GetJZBZSize(col As Collection, ByRef cc As String)
        Dim keyZJ As New Dictionary(Of String, List(Of Element))
        Dim count As Integer = col.Count
        For i As Integer = 1 To count
            Dim wValue As Double = 0
            Dim hValue As Double = 0
            ElevationLib.MemoryProperDataClass.GetGriderHeight(FuncIxreVik.PubModule.doc, col(i).Obj.element, hValue, wValue, Nothing)   '设置高程
            Dim zjValue As String = CInt(wValue) & "x" & CInt(hValue)
            If Not keyZJ.ContainsKey(zjValue) Then
                keyZJ.Add(zjValue, New List(Of Element))
            End If
            keyZJ(zjValue).Add(col(i).Obj.element)
        Next
        Dim regex As New Regex("\d+(×|X|x|\*)\d+")
        Dim count1 = Double.MinValue
        For Each zjKey In keyZJ.Keys
            If keyZJ(zjKey).Count > count1 Then
                count1 = keyZJ(zjKey).Count
                cc = zjKey
            End If
        Next
    End Sub

    ''' <summary>
    ''' Tags only foundations whose "构件类型" is "独立基础(桩承台)" or "柱墩".
    ''' </summary>
    Friend Shared Sub FoundationTag(doc As Document, drawingViewPlan As ViewPlan, listFoundationAll As List(Of ElementId), listGrids As IEnumerable(Of ElementId), dimensionTypeGrid As DimensionType, selectedIndex As Integer)
        Dim ListFoundation = listFoundationAll.Where(Function(x) RevitDBOClass.GetPropertyValue(doc.GetElement(x), "构件类型", doc) = "独立基础(桩承台)" OrElse RevitDBOClass.GetPropertyValue(doc.GetElement(x), "构件类型", doc) = "柱墩").ToList
        If ListFoundation IsNot Nothing AndAlso ListFoundation.Count > 0 Then
            TagFoundationName(doc, drawingViewPlan, ListFoundation, selectedIndex)
        End If
    End Sub

    Private Shared Sub TagFoundationName(doc As Document, drawingViewPlan As ViewPlan, listFoundationAll As List(Of ElementId), selectedIndex As Integer)
        ' Each foundation gets a tag without a leader plus a spot elevation. The tag head sits 500
        ' mm right of and 0.7 ft above the spot's leader point. Tags that show no text are
        ' deleted.
        Dim family = CreateDetailElement.GetFamily(doc, "CX_独立基础")
        Dim family_2 = CreateDetailElement.GetFamily(doc, "CX_常规模型")
        For Each i In listFoundationAll
            Dim foundation = doc.GetElement(i)
            Dim location As XYZ = Nothing
            ' Curve-based elements are tagged at the curve's midpoint (normalized parameter 0.5).
            If TypeOf foundation.Location Is LocationCurve Then
                location = CType(foundation.Location, LocationCurve).Curve.Evaluate(0.5, True)
            ElseIf TypeOf foundation.Location Is LocationPoint Then
                location = CType(foundation.Location, LocationPoint).Point
            End If
            Dim firstTag = RevitVersionClass.IndependentTagCreate(doc, drawingViewPlan, foundation, location)
            '粗略标记独立基础
            firstTag.HasLeader = False
            Dim Position4 As XYZ = Nothing
            ' DrawElevationPoint sets Position4 before its try block, so the value is there even
            ' when the spot elevation itself fails.
            DrawElevationPoint(foundation, drawingViewPlan, selectedIndex, Position4)
            firstTag.TagHeadPosition = New XYZ(Position4.X + 500 / 304.8, Position4.Y + 0.7, Position4.Z)
            If firstTag.TagText.Equals("") Then
                doc.Delete(firstTag.Id)
            End If
        Next i
    End Sub

    Private Shared Sub DrawElevationPoint(tagEle As Element, drawingViewPlan As ViewPlan, int As Integer, ByRef popoint As XYZ)

        ' Works on FuncIxreVik.PubModule.doc, so tagEle and the view must belong to that
        ' document. Display accuracy is set to 0.001 on the spot type before placing.
        Dim spotDimensionType As SpotDimensionType = GetSpotElevationType(FuncIxreVik.PubModule.doc, True)
        Dim formatOpt = RevitVersionClass.GetUnitsFormatOptions(spotDimensionType)
        If formatOpt IsNot Nothing Then
            RevitVersionClass.SetFormatOptions(formatOpt)
            formatOpt.Accuracy = 0.001
            RevitVersionClass.SetUnitsFormatOptions(spotDimensionType, formatOpt)
        End If
        Dim boundingpoint As New List(Of Object)
        Dim listPlanarFace = CreateStairsFrm.GetFaceList(FuncIxreVik.PubModule.doc, tagEle, XYZ.BasisZ)  '获取面
        ' The spot elevation refers to the largest of the returned faces.
        Dim biggestface As PlanarFace = Nothing
        Dim area As Double = Double.MinValue
        For Each p In listPlanarFace
            If p.Area > area Then
                area = p.Area
                biggestface = p
            End If
        Next
        Dim allGraph As GraphicsBlock = Nothing
        allGraph = Graphics2DLib.Graphics2D.GetAreaGraphyByFace(biggestface)
        Dim minPoint() As PointDouble = Nothing
        ComponentMath.GetObjPs(allGraph, minPoint)
        ComponentMath.MinPointToY(minPoint)
        Dim min As New PointDouble
        Dim max As New PointDouble
        ' GetTheRightDown writes the rightmost point into its first argument and the leftmost into
        ' its second. Here min receives the rightmost point and max the leftmost, so width = min.X
        ' - max.X is the positive span in millimetres.
        GetTheRightDown(minPoint, min, max)
        Dim spotPoint As New XYZ((min.X) / 304.8, (min.Y) / 304.8, biggestface.Origin.Z)
        Dim origin As Double = 1000 / 304.8

        ' The leader point moves left by the span when it is under 1000 mm, otherwise by 1000 mm,
        ' and 1.4 ft up. Example: a 600 mm span moves it 600 / 304.8 ≈ 1.97 ft left.
        Dim width As Double = (min.X - max.X)
        If width < 1000 Then
            popoint = New XYZ(spotPoint.X - width / 304.8, spotPoint.Y + 1.4, spotPoint.Z)
        Else
            popoint = New XYZ(spotPoint.X - origin, spotPoint.Y + 1.4, spotPoint.Z)
        End If
        Dim spot As SpotDimension = Nothing
        Try
            Dim sref As Reference = Nothing
            ' A face reference taken from another element's geometry is converted to a stable
            ' reference on tagEle before use.
            If biggestface.Reference.ElementId <> tagEle.Id Then
                sref = MethodPublicClass.ToStableReference(FuncIxreVik.PubModule.doc, tagEle, biggestface.Reference)
            Else
                sref = biggestface.Reference
            End If
            spot = FuncIxreVik.PubModule.doc.Create.NewSpotElevation(drawingViewPlan, sref,
                                                         popoint, popoint,
                                                         New XYZ(popoint.X + 1000 / 304.8, popoint.Y, popoint.Z), popoint, True)
            ' "显示高程" is set to the selected index plus one.
            spot.GetParameters("显示高程")(0).Set(int + 1)
            If spot IsNot Nothing Then
                spot.ChangeTypeId(spotDimensionType.Id)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Takes the points whose Y lies within 1 mm of ps(0).Y and orders them by X. With several
    ''' points, the first output gets the last one and the second output the first one. With one
    ''' point, only the second output is written.
    ''' </summary>
    Private Shared Sub GetTheRightDown(ps() As PointDouble, ByRef rightDownpoint As PointDouble, ByRef leftDownpoint As PointDouble)
        Dim pt As PointDouble = ps(0)
        Dim newps() As PointDouble = Nothing
        For Each p In ps
            If Math.Abs(p.Y - pt.Y) < 1 Then  'y坐标最大误差为一毫米
                If newps Is Nothing Then
                    ReDim newps(0)
                Else
                    ReDim Preserve newps(newps.Length)
                End If
                newps(newps.Length - 1) = p
            End If
        Next
        ComponentMath.MinPointToX(newps)
        If newps.Length = 1 Then
            leftDownpoint = newps(0)
        ElseIf newps.Length > 1 Then
            rightDownpoint = newps(newps.Length - 1)
            leftDownpoint = newps(0)
        End If
    End Sub
End Class
