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

''' <summary>
''' Shared helpers for the plan drawings. Methods that create, change or delete elements must run
''' inside an open Revit transaction. Several of them use FuncIxreVik.PubModule.doc instead of
''' their doc argument, so that document must be the one the view belongs to.
''' </summary>
Public Class PlanDrawPublicClass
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
    ''' 获取该图层的MCD信息
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFloorMCDData(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, level As Autodesk.Revit.DB.Level, typename As String, listPoleName_MCD As List(Of String), drawNameSettingDic As Dictionary(Of String, List(Of DrawNameClass))) As Dictionary(Of ElementId, MCDNameClass)
        ' Builds one MCDNameClass per instance of the given door or window class on the level.
        ' Elements whose type name cannot be found are left out.
        Dim eleList As List(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, typename, level)
        Dim mcdNameDic As New Dictionary(Of ElementId, MCDNameClass)
        For Each obj In eleList
            Dim familyType = doc.GetElement(obj.GetTypeId)
            Dim ClassNameStr As String = obj.Category.Name.ToString
            Dim typeNameStr As String = ""
            Dim rlStr As String = ""
            '尺寸
            Dim hStr As String = ""
            Dim lStr As String = ""
            Dim parList1 As IList(Of Parameter) = familyType.GetParameters("类型标记")
            ' The type name comes from the type's "类型标记" parameter when it exists and has a value.
            If parList1.Count > 0 Then
                typeNameStr = parList1(0).AsValueString
            End If
            Dim parList3 As IList(Of Parameter) = familyType.GetParameters("高度")
            If parList3.Count > 0 Then
                hStr = parList3(0).AsValueString
            End If
            Dim parList4 As IList(Of Parameter) = familyType.GetParameters("宽度")
            If parList4.Count > 0 Then
                lStr = parList4(0).AsValueString
            End If
            ' Fallback is the instance name up to the first "(". Split returns the whole name when
            ' there is no "(", so the full-width "（" split is tried only when the name starts with
            ' "(". Example: "M1021(a)" gives "M1021".
            If typeNameStr = "" Then
                typeNameStr = Split(obj.Name.ToString, "(").First
                If typeNameStr = "" Then
                    typeNameStr = Split(obj.Name.ToString, "（").First
                End If
            End If
            If typeNameStr = "" Then
                Continue For
            End If
            ' The size text is width x height, built only when both parameters have values, e.g.
            ' "1000x2100".
            If lStr <> "" AndAlso hStr <> "" Then
                rlStr = lStr & "x" & hStr
            End If
            Dim levelCode As String = ""
            Dim fiedClassName As String = ""
            If familyType.GetParameters("族名称").Count > 0 Then
                fiedClassName = familyType.GetParameters("族名称")(0).AsString
            End If
            ' levelCode starts as the level's "楼层编号" value. Below, it is replaced by the text
            ' before "层" in the first "门窗图" drawing name whose floor list contains that code. It
            ' is recomputed for every element, so one replacement never feeds into the next.
            levelCode = RevitDBOClass.GetPropertyValue(level, "楼层编号", doc)
            '找配置文件的图纸名称
            For Each keyDx In drawNameSettingDic
                If keyDx.Key <> "门窗图" Then
                    Continue For
                End If
                Dim listdrawName = keyDx.Value
                For Each drawNameClass In listdrawName
                    '找对
                    If GetRightFloor(drawNameClass.FloorStr, levelCode) Then
                        levelCode = Split(drawNameClass.DrawName, "层").First
                        Exit For
                    End If
                Next
            Next
            Dim mcdNameclass As New MCDNameClass(ClassNameStr, typeNameStr, fiedClassName, rlStr, levelCode)
            ' An element returned twice by the collector keeps its first entry.
            If mcdNameDic.ContainsKey(obj.Id) = False Then
                mcdNameDic.Add(obj.Id, mcdNameclass)
            End If
        Next
        Return mcdNameDic
    End Function

    ''' <summary>
    ''' Returns True when l equals one of the comma-separated entries exactly. Entries are not
    ''' trimmed, so "1, 2" does not match "2". GetDrawStteing joins floor numbers with a bare comma,
    ''' which matches this rule.
    ''' </summary>
    Public Shared Function GetRightFloor(floorStr As String, l As String) As Boolean
        Dim fArr As String() = Split(floorStr, ",")
        For Each f In fArr
            If f = l Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds count-and-text pairs joined by "+". With isJJ the count is written as is; otherwise
    ''' it is halved by floating-point division. Example: {"C25": 4, "C20": 2} gives "4C25+2C20"
    ''' with isJJ and "2C25+1C20" without. An empty dictionary returns "".
    ''' </summary>
    Public Shared Function GetCjValue(dic As Dictionary(Of String, Integer), isJJ As Boolean) As String
        Dim reStr As String = ""
        For Each kvp As KeyValuePair(Of String, Integer) In dic
            If isJJ Then
                reStr &= kvp.Value & kvp.Key & "+"
            Else
                reStr &= kvp.Value / 2 & kvp.Key & "+"
            End If
        Next
        ' TrimEnd removes only the separator left after the last pair.
        reStr = reStr.TrimEnd("+")
        Return reStr
    End Function

    ''' <summary>
    ''' Groups floors by the value of property key. Each distinct non-empty drawing name gets one
    ''' DrawNameClass holding the floor numbers joined by "," and the floor ids. Floors with an
    ''' empty value are skipped. Groups already in the dictionary are reused, so a second call for
    ''' the same key appends the same floors again. The readers of ListId in this class call
    ''' Distinct, which removes such repeats.
    ''' </summary>
    Public Shared Sub GetDrawStteing(doc As Document, key As String, ByRef drawNameStteingDic As Dictionary(Of String, List(Of DrawNameClass)))
        If drawNameStteingDic.ContainsKey(key) = False Then
            drawNameStteingDic.Add(key, New List(Of DrawNameClass))
        End If
        Dim floorList = RevitDBOClass.GetRevitFloor(doc)
        For i As Integer = 0 To floorList.Count - 1
            Dim floor = doc.GetElement(floorList(i).mElementId)
            '获取成图名称
            Dim drawNameStr As String = RevitDBOClass.GetPropertyValue(floor, key, doc)
            If drawNameStr <> "" Then
                '如果成图名称不为空，分类为0、1、2、3等，新建一个集合
                Dim llist = drawNameStteingDic(key)
                If llist.Count > 0 Then
                    Dim isA As Boolean = False
                    '对比名称，如果有相同，那么将名称添加到相同键的属性的数组
                    For Each dd In llist
                        ' A name that matches an existing group extends that group instead of
                        ' creating a second group with the same DrawName.
                        If dd.DrawName = drawNameStr Then
                            dd.FloorStr &= "," & floorList(i).Number
                            dd.ListId.Add(floorList(i).mElementId)
                            isA = True
                        End If
                    Next
                    If isA Then
                        Continue For
                    End If
                End If

                Dim drawNameClass = New DrawNameClass()
                '如果没有相同的，那么新增一类进去
                drawNameClass.ListId.Add(floorList(i).mElementId)
                drawNameClass.DrawName = drawNameStr
                drawNameClass.FloorStr = floorList(i).Number
                drawNameStteingDic(key).Add(drawNameClass)
            End If
        Next
    End Sub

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
    ''' Merges every door and window class of a "门窗图" floor into one dictionary per floor. Add
    ''' throws if one element is found under two classes or the floor is already present.
    ''' </summary>
    Public Shared Sub GetMCDInfoData(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByRef MCDFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, MCDNameClass)), drawNameSettingDic As Dictionary(Of String, List(Of DrawNameClass)), listPoleName_MCD As List(Of String))
        Dim MCDClassName As New List(Of String) From {"门", "窗", "飘窗", "转角飘窗", "门联窗"}
        Dim listFloorId As New List(Of ElementId)
        '根据配置文件，获取所有的图层id
        For Each keyDx In drawNameSettingDic.Keys
            If keyDx <> "门窗图" Then
                Continue For
            End If
            Dim drawNameStettings = drawNameSettingDic(keyDx)
            For Each dns In drawNameStettings
                Dim floorList = dns.ListId.Distinct.ToList
                listFloorId.AddRange(floorList)
            Next
        Next
        For i As Integer = 0 To listFloorId.Count - 1
            Dim rebarClassIdDic As New Dictionary(Of ElementId, MCDNameClass)
            Dim level = doc.GetElement(listFloorId(i))
            For Each className In MCDClassName
                Dim levelMCD As Dictionary(Of ElementId, MCDNameClass) = GetFloorMCDData(doc, app, level, className, listPoleName_MCD, drawNameSettingDic)
                If levelMCD.Count = 0 Then
                    Continue For
                End If
                '获取
                For Each kvp As KeyValuePair(Of ElementId, MCDNameClass) In levelMCD
                    rebarClassIdDic.Add(kvp.Key, kvp.Value)
                Next
            Next
            MCDFloorInfoDic.Add(level.Id, rebarClassIdDic)
        Next
    End Sub

    ''' <summary>
    ''' Walks the floors in listFloor order and folds runs of consecutive floors with identical
    ''' values into one entry. When an element's values equal those on the previous floor, the
    ''' previous floor's entry is removed and its FloorList is reused with this floor added.
    ''' Example: a type equal on F1 and F2 but different on F3 ends with no entry under F1,
    ''' FloorList [F1, F2] under F2, and [F3] under F3.
    ''' </summary>
    Public Shared Function GetFloorInfoData(doc As Document, listFloor As List(Of ElementId), rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass))) As List(Of Dictionary(Of ElementId, PoleInfoClass))
        Dim resultFloorDic As New List(Of Dictionary(Of ElementId, PoleInfoClass))
        For i As Integer = 0 To listFloor.Count - 1
            If rebarFloorInfoDic.ContainsKey(listFloor(i)) = False Then
                Continue For
            End If
            Dim dic As Dictionary(Of ElementId, PoleInfoClass) = rebarFloorInfoDic(listFloor(i))
            Dim compareDic As New Dictionary(Of ElementId, PoleInfoClass)
            ' "Previous" means the last dictionary added to the result. Floors skipped for having
            ' no data therefore do not break a run.
            If resultFloorDic.Count > 0 Then
                compareDic = resultFloorDic.LastOrDefault
            End If
            '存储当前图层钢筋的dic
            Dim currentDic As New Dictionary(Of ElementId, PoleInfoClass)
            For Each kvp As KeyValuePair(Of ElementId, PoleInfoClass) In dic
                Dim pooleInfoClass As New PoleInfoClass
                pooleInfoClass.allValue = kvp.Value.allValue
                pooleInfoClass.jjValue = kvp.Value.jjValue
                pooleInfoClass.bbValue = kvp.Value.bbValue
                pooleInfoClass.hbValue = kvp.Value.hbValue
                pooleInfoClass.Gj = kvp.Value.Gj
                pooleInfoClass.SpValue = kvp.Value.SpValue
                pooleInfoClass.CzValue = kvp.Value.CzValue
                pooleInfoClass.Sbtcj = kvp.Value.Sbtcj
                pooleInfoClass.Xbtcj = kvp.Value.Xbtcj
                pooleInfoClass.Yj = kvp.Value.Yj
                pooleInfoClass.Ljj = kvp.Value.Ljj
                pooleInfoClass.hostIdEle = kvp.Key
                pooleInfoClass.HxqGjValue = kvp.Value.HxqGjValue
                pooleInfoClass.gjTypeValue = kvp.Value.gjTypeValue
                If compareDic.ContainsKey(kvp.Key) = False Then
                    pooleInfoClass.FloorList.Add(listFloor(i))
                Else
                    Dim compareKvp As PoleInfoClass = compareDic(kvp.Key)
                    If pooleInfoClass.allValue = compareKvp.allValue AndAlso
                        pooleInfoClass.jjValue = compareKvp.jjValue AndAlso
                        pooleInfoClass.bbValue = compareKvp.bbValue AndAlso
                        pooleInfoClass.hbValue = compareKvp.hbValue AndAlso
                        pooleInfoClass.Gj = compareKvp.Gj AndAlso
                        pooleInfoClass.SpValue = compareKvp.SpValue AndAlso
                        pooleInfoClass.CzValue = compareKvp.CzValue AndAlso
                        pooleInfoClass.Sbtcj = compareKvp.Sbtcj AndAlso
                        pooleInfoClass.Xbtcj = compareKvp.Xbtcj AndAlso
                        pooleInfoClass.Ljj = compareKvp.Ljj AndAlso
                       pooleInfoClass.Yj = compareKvp.Yj Then
                        compareDic.Remove(kvp.Key)
                        ' The previous entry's list is taken over, not copied, and then extended.
                        pooleInfoClass.FloorList = compareKvp.FloorList
                        pooleInfoClass.FloorList.Add(listFloor(i))
                    Else
                        pooleInfoClass.FloorList.Add(listFloor(i))
                    End If
                End If
                currentDic.Add(kvp.Key, pooleInfoClass)
            Next
            resultFloorDic.Add(currentDic)
        Next
        Return resultFloorDic
    End Function

    ''' <summary>
    ''' 获取mcd的fbdif
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listFloor"></param>
    ''' <param name="rebarFloorInfoDic"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFloorInfoDataUsedByMCD(doc As Document, listFloor As List(Of ElementId), rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass))) As List(Of Dictionary(Of ElementId, PoleInfoClass))
        ' Folds floors the same way as GetFloorInfoData, comparing the same value fields.
        Dim resultFloorDic As New List(Of Dictionary(Of ElementId, PoleInfoClass))
        For i As Integer = 0 To listFloor.Count - 1
            If rebarFloorInfoDic.ContainsKey(listFloor(i)) = False Then
                Continue For
            End If
            Dim dic As Dictionary(Of ElementId, PoleInfoClass) = rebarFloorInfoDic(listFloor(i))
            Dim compareDic As New Dictionary(Of ElementId, PoleInfoClass)
            If resultFloorDic.Count > 0 Then
                compareDic = resultFloorDic.LastOrDefault
            End If
            '存储当前图层钢筋的dic
            Dim currentDic As New Dictionary(Of ElementId, PoleInfoClass)
            For Each kvp As KeyValuePair(Of ElementId, PoleInfoClass) In dic
                Dim pooleInfoClass As New PoleInfoClass
                pooleInfoClass.allValue = kvp.Value.allValue
                pooleInfoClass.jjValue = kvp.Value.jjValue
                pooleInfoClass.bbValue = kvp.Value.bbValue
                pooleInfoClass.hbValue = kvp.Value.hbValue
                pooleInfoClass.Gj = kvp.Value.Gj
                pooleInfoClass.SpValue = kvp.Value.SpValue
                pooleInfoClass.CzValue = kvp.Value.CzValue
                pooleInfoClass.Sbtcj = kvp.Value.Sbtcj
                pooleInfoClass.Xbtcj = kvp.Value.Xbtcj
                pooleInfoClass.Yj = kvp.Value.Yj
                pooleInfoClass.Ljj = kvp.Value.Ljj
                pooleInfoClass.hostIdEle = kvp.Key
                pooleInfoClass.HxqGjValue = kvp.Value.HxqGjValue
                pooleInfoClass.gjTypeValue = kvp.Value.gjTypeValue
                If compareDic.ContainsKey(kvp.Key) = False Then
                    pooleInfoClass.FloorList.Add(listFloor(i))
                Else
                    Dim compareKvp As PoleInfoClass = compareDic(kvp.Key)
                    If pooleInfoClass.allValue = compareKvp.allValue AndAlso
                        pooleInfoClass.jjValue = compareKvp.jjValue AndAlso
                        pooleInfoClass.bbValue = compareKvp.bbValue AndAlso
                        pooleInfoClass.hbValue = compareKvp.hbValue AndAlso
                        pooleInfoClass.Gj = compareKvp.Gj AndAlso
                        pooleInfoClass.SpValue = compareKvp.SpValue AndAlso
                        pooleInfoClass.CzValue = compareKvp.CzValue AndAlso
                        pooleInfoClass.Sbtcj = compareKvp.Sbtcj AndAlso
                        pooleInfoClass.Xbtcj = compareKvp.Xbtcj AndAlso
                        pooleInfoClass.Ljj = compareKvp.Ljj AndAlso
                        pooleInfoClass.Yj = compareKvp.Yj Then
                        compareDic.Remove(kvp.Key)
                        pooleInfoClass.FloorList = compareKvp.FloorList
                        pooleInfoClass.FloorList.Add(listFloor(i))
                    Else
                        pooleInfoClass.FloorList.Add(listFloor(i))
                    End If
                End If
                currentDic.Add(kvp.Key, pooleInfoClass)
            Next
            resultFloorDic.Add(currentDic)
        Next
        Return resultFloorDic
    End Function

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
    ''' Draws hoop graphics as detail curves in the active view. Source coordinates are in
    ''' millimetres, rounded to 3 decimals and divided by 304.8 into Revit feet. With isCheck, each
    ''' curve is drawn again at quarter scale around ptXyz1, shifted 0.5 ft in X and Y. With haveLj,
    ''' one of the two shifts becomes 0.48 ft, depending on ishorizontal. The override o is applied
    ''' only to the full-size curves.
    ''' </summary>
    Public Shared Sub DrawLineAndArc(hoopListObj() As GraphicsBlock, drawPointXyz As XYZ, isCheck As Boolean, haveLj As Boolean, ishorizontal As Integer, ptXyz1 As XYZ, doc As Document, o As OverrideGraphicSettings, offset As Double)
        For Each obj As GraphicsBlock In hoopListObj
            If TypeOf obj Is PolyLineBlock Then
                Dim startPoint As PointDouble = New PointDouble
                Dim endPoint As PointDouble = New PointDouble
                obj.GetBegEndPoint(startPoint, endPoint)
                Dim pt1 As XYZ = New XYZ(Math.Round(startPoint.X + offset, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(startPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0)
                Dim pt2 As XYZ = New XYZ(Math.Round(endPoint.X + offset, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(endPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0)
                ' Line.CreateBound rejects points closer than Revit's short-curve tolerance, so
                ' pairs under 0.01 ft apart in both X and Y are skipped first.
                If Math.Abs(pt1.X - pt2.X) < 0.01 AndAlso Math.Abs(pt1.Y - pt2.Y) < 0.01 Then
                    Continue For
                End If
                Dim xLine As Line = Nothing
                xLine = Line.CreateBound(pt1 + drawPointXyz, pt2 + drawPointXyz)
                If xLine Is Nothing Then
                    Continue For
                End If
                doc.ActiveView.SetElementOverrides(doc.Create.NewDetailCurve(doc.ActiveView, xLine).Id, o)
                If Not isCheck Then
                    Continue For
                End If
                If haveLj And ishorizontal = 1 Then
                    xLine = Line.CreateBound(pt1 / 4 + ptXyz1 + New XYZ(0.5, 0.48, 0), pt2 / 4 + ptXyz1 + New XYZ(0.5, 0.48, 0))
                ElseIf haveLj And ishorizontal = 2 Then
                    xLine = Line.CreateBound(pt1 / 4 + ptXyz1 + New XYZ(0.48, 0.5, 0), pt2 / 4 + ptXyz1 + New XYZ(0.48, 0.5, 0))
                Else
                    xLine = Line.CreateBound(pt1 / 4 + ptXyz1 + New XYZ(0.5, 0.5, 0), pt2 / 4 + ptXyz1 + New XYZ(0.5, 0.5, 0))
                End If
                doc.Create.NewDetailCurve(doc.ActiveView, xLine)
            ElseIf TypeOf obj Is ArcBlock Then
                Dim ptCenter As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Dim radius As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                ' Each angle becomes 360 minus itself and start and end swap, so Arc.Create gets a
                ' start angle below its end angle. Example: StartAng 30 and EndAng 120 give an arc
                ' from 240° to 330°.
                Dim endAngle As Double = 360 - CType(obj, ArcBlock).EndAng
                Dim startAngle As Double = 360 - CType(obj, ArcBlock).StartAng
                Dim xyz As XYZ = New XYZ(ptCenter.X / 304.8 + offset, ptCenter.Y / 304.8, 0)
                Dim mArcBlock As Arc = Arc.Create(xyz + drawPointXyz, radius / 304.8, endAngle / 180.0 * Math.PI, startAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                doc.ActiveView.SetElementOverrides(doc.Create.NewDetailCurve(doc.ActiveView, mArcBlock).Id, o)
                If Not isCheck Then
                    Continue For
                End If
                ' Sweeps under 10° are widened to 20° for the quarter-scale copy only; the
                ' full-size arc was already created from the original angles.
                If startAngle - endAngle < 10 Then
                    startAngle = endAngle + 20
                End If
                If haveLj And ishorizontal = 1 Then
                    mArcBlock = Arc.Create(xyz / 4 + ptXyz1 + New XYZ(0.5, 0.48, 0), radius / 304.8 / 4, endAngle / 180.0 * Math.PI, startAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                ElseIf haveLj And ishorizontal = 2 Then
                    mArcBlock = Arc.Create(xyz / 4 + ptXyz1 + New XYZ(0.48, 0.5, 0), radius / 304.8 / 4, endAngle / 180.0 * Math.PI, startAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                Else
                    mArcBlock = Arc.Create(xyz / 4 + ptXyz1 + New XYZ(0.5, 0.5, 0), radius / 304.8 / 4, endAngle / 180.0 * Math.PI, startAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                End If
                doc.Create.NewDetailCurve(doc.ActiveView, mArcBlock)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets ishorizontal to 1 when a block's ends share X within 0.01 ft, and to 2 when they share
    ''' Y. Later blocks overwrite earlier ones. When no block qualifies, the caller's value stays.
    ''' </summary>
    Public Shared Sub JudgeDirection(hoopListObj() As GraphicsBlock, ByRef ishorizontal As Integer)
        For Each obj As GraphicsBlock In hoopListObj
            Dim startPoint As PointDouble = New PointDouble
            Dim endPoint As PointDouble = New PointDouble
            obj.GetBegEndPoint(startPoint, endPoint)
            Dim pt1 As XYZ = New XYZ(Math.Round(startPoint.X, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(startPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0)
            Dim pt2 As XYZ = New XYZ(Math.Round(endPoint.X, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(endPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0)
            If Math.Abs(pt1.X - pt2.X) < 0.01 Then
                ishorizontal = 1
            ElseIf Math.Abs(pt1.Y - pt2.Y) < 0.01 Then
                ishorizontal = 2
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
    '基础标记(缺少注释符号)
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
    '基础平面标高标记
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

    ''' <summary>
    ''' Returns the spot type named "无符号_3mm_RomanD_0.7_水平线可见". When it is missing, it is created
    ''' from the first type of the "高程点" family and configured. Creating it changes the document, so
    ''' a transaction must be open. Returns Nothing when neither type exists.
    ''' </summary>
    Public Shared Function GetSpotElevationType(doc As Document, Optional IsViewPlan As Boolean = True) As SpotDimensionType
        Dim dimensionType As SpotDimensionType = Nothing
        Dim spotFamilySymbolExist As FamilySymbol = Nothing
        Dim spotElementTypes As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(SpotDimensionType)).ToElements.ToList()
        Dim familyList As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(FamilySymbol)).ToElements.ToList()
        For Each fSymbol As FamilySymbol In familyList
            If fSymbol.Name = "高程点+水平线可见" Then
                spotFamilySymbolExist = fSymbol
            End If
        Next
        If spotFamilySymbolExist Is Nothing Then
            Dim spotFamilyName As String = "CX_高程点"
            Dim family As Family = CreateDetailElement.GetFamily(doc, spotFamilyName)
            Dim familySymbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(family)
            If IsViewPlan Then
                spotFamilySymbolExist = familySymbols(0)
            Else
                spotFamilySymbolExist = familySymbols(1)
            End If
        End If
        For Each spotElementType As SpotDimensionType In spotElementTypes
            If "无符号_3mm_RomanD_0.7_水平线可见" = spotElementType.Name Then
                dimensionType = spotElementType
            End If
        Next
        If dimensionType Is Nothing Then
            For i = 0 To spotElementTypes.Count - 1
                If CType(spotElementTypes(i), SpotDimensionType).FamilyName = "高程点" Then
                    dimensionType = CType(spotElementTypes(i), SpotDimensionType).Duplicate("无符号_3mm_RomanD_0.7_水平线可见")
                    ' The width factor parameter exists under one of two names; whichever is found
                    ' is set.
                    If dimensionType.LookupParameter("宽度系数") IsNot Nothing Then
                        dimensionType.GetParameters("宽度系数")(0).SetValueString("0.7")
                    ElseIf dimensionType.LookupParameter("宽度因子") IsNot Nothing Then
                        dimensionType.GetParameters("宽度因子")(0).SetValueString("0.7")
                    End If
                    If dimensionType.GetParameters("文字大小").Count > 0 Then
                        dimensionType.GetParameters("文字大小")(0).SetValueString("3.0000 mm")
                    End If
                    If dimensionType.GetParameters("文字字体").Count > 0 Then
                        dimensionType.GetParameters("文字字体")(0).Set("RomanD")
                    End If
                    If dimensionType.GetParameters("文字背景").Count > 0 Then
                        dimensionType.GetParameters("文字背景")(0).Set(1)
                    End If
                    If dimensionType.GetParameters("文字位置").Count > 0 Then
                        dimensionType.GetParameters("文字位置")(0).Set(1)
                    End If
                    If dimensionType.GetParameters("文字与符号的偏移量").Count > 0 Then
                        dimensionType.GetParameters("文字与符号的偏移量")(0).SetValueString("5.0000 mm")
                    End If
                    If dimensionType.GetParameters("文字距引线的偏移量").Count > 0 Then
                        dimensionType.GetParameters("文字距引线的偏移量")(0).SetValueString("0.0000 mm")
                    End If
                    ' ElementId(-1) is the invalid id, so the new type gets no symbol.
                    dimensionType.GetParameters("符号")(0).Set(New ElementId(-1))
                    Exit For
                End If
            Next
        End If
        Return dimensionType
    End Function


    ''' <summary>
    ''' Sets up an architectural plan: medium detail, stair settings, outer-wall dimensions, and
    ''' tags for windows, openings and doors. Tag ids are added to wDHtagList.
    ''' </summary>
    Friend Shared Sub ArchitectureView(doc As Document, m_app As Autodesk.Revit.ApplicationServices.Application, drawingViewPlan As ViewPlan, ByRef wDHtagList As List(Of ElementId),
                                       sideGridList As Dictionary(Of String, List(Of Grid)),
                                       dimensionTypeGrid As DimensionType,
                                       listGridout As Dictionary(Of String, Dimension))

        Dim listGrids = New FilteredElementCollector(doc, drawingViewPlan.Id).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid)).Select(Function(e) e.Id)
        drawingViewPlan.DetailLevel = ViewDetailLevel.Medium
        MethodPublicClass.ViewStairsSetting(drawingViewPlan)
        Dim doorFamily = CreateDetailElement.GetFamily(doc, "CX_窗标记")
        Dim doorFamily_2 = CreateDetailElement.GetFamily(doc, "CX_门标记")
        Dim newDicWall As New List(Of Element)
        newDicWall.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砼内墙", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList())
        newDicWall.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砼外墙", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList())
        newDicWall.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砌体外墙", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList())
        newDicWall.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "砌体内墙", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList())
        GridClass.TagOutWall(listGridout, sideGridList, newDicWall, drawingViewPlan)

        Dim listWin As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "窗", drawingViewPlan.GenLevel)
        Dim listOutWin = listWin.Select(Function(e) doc.GetElement(e)).ToList()
        Dim listodr = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "门", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList()
        Dim newldr = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "洞", drawingViewPlan.GenLevel).Select(Function(e) doc.GetElement(e)).ToList()
        ' Openings ("洞") are appended to the window list, so they are tagged the same way as
        ' windows.
        listOutWin.AddRange(newldr)
        Dim listOutId As List(Of ElementId) = CType(GetTheOutWin(doc, m_app, newDicWall, listOutWin, drawingViewPlan), List(Of ElementId))
        Dim listIndoorWindow = listWin.ToList.Except(listOutId).ToList
        WinTagName(listOutWin, listodr, drawingViewPlan, wDHtagList)
    End Sub

    Private Shared Sub WinTagName(windowList As List(Of Element), doorlist As List(Of Element), drawingViewPlan As ViewPlan, wDHtagList As List(Of ElementId))
        TagNamefir(windowList, drawingViewPlan, wDHtagList, False)
        TagNamefir(doorlist, drawingViewPlan, wDHtagList, True)
    End Sub

    ''' <summary>
    ''' Tags hosted family instances; v = True marks doors. A door's tag sits 400 mm (≈ 1.31 ft)
    ''' from its location: below or left when not facing-flipped, above or right when flipped.
    ''' Window tags always go 400 mm above or to the right.
    ''' </summary>
    Public Shared Sub TagNamefir(windowList As List(Of Element), drawingViewPlan As ViewPlan, wDHtagList As List(Of ElementId), v As Boolean)
        For Each e In windowList
            Dim win = e
            Dim host As Element = Nothing
            ' The cast throws for elements that are not FamilyInstance, and those are skipped.
            Try
                host = CType(win, FamilyInstance).Host
            Catch ex As Exception
                Continue For
            End Try
            If host Is Nothing Then
                Continue For
            End If
            Dim hostVector As XYZ
            Dim winLocation As XYZ
            If TypeOf CType(host.Location, LocationCurve).Curve Is Arc Then
                hostVector = CType(CType(host.Location, LocationCurve).Curve, Arc).Center
                winLocation = CType(win.Location, LocationPoint).Point
            Else
                hostVector = CType(CType(host.Location, LocationCurve).Curve, Line).Direction
                ' Instances without a location point are tagged at the centre of their view
                ' bounding box.
                If win.Location Is Nothing Then
                    winLocation = (win.BoundingBox(drawingViewPlan).Max + win.BoundingBox(drawingViewPlan).Min) / 2
                Else
                    winLocation = CType(win.Location, LocationPoint).Point
                End If
            End If
            Dim isHorizontal = True
            ' For a unit direction, |Y| > 0.5 means the host runs more than 30° away from the X
            ' axis, and the tag is turned vertical. Example: direction (0.6, 0.8) gives a vertical
            ' tag.
            If Math.Abs(hostVector.Y) > 0.5 Then
                isHorizontal = False
            End If
            Dim myTag = RevitVersionClass.IndependentTagCreate(FuncIxreVik.PubModule.doc, drawingViewPlan, win, winLocation)
            ' The id is recorded before the empty-text check at the end, so the list can hold ids
            ' of tags deleted later in this loop.
            wDHtagList.Add(myTag.Id)
            If Not isHorizontal Then
                myTag.TagOrientation = TagOrientation.Vertical
            End If
            ' This sets the "引线" parameter of the door or window itself, not of the tag.
            For Each par As Parameter In win.Parameters
                If par.Definition.Name = "引线" Then
                    par.Set(0)
                End If
            Next par
            Dim isFacingFlipped As Boolean = CType(win, FamilyInstance).FacingFlipped
            myTag.HasLeader = False
            Dim taglenght As Double = 20.0 * 20
            If v Then
                If isHorizontal Then
                    myTag.TagHeadPosition = winLocation
                    If v AndAlso Not isFacingFlipped Then ' 如果取得的门窗标记要朝下，那么将标记上方的门框向上取负值 v=true为门
                        myTag.TagHeadPosition = New XYZ(winLocation.X, winLocation.Y - taglenght / 304.8, winLocation.Z)
                    ElseIf v AndAlso isFacingFlipped Then ' 如果取得的门窗标记要朝上，那么将标记上边的门框向下取+1
                        myTag.TagHeadPosition = New XYZ(winLocation.X, winLocation.Y + taglenght / 304.8, winLocation.Z)
                    End If
                Else
                    myTag.TagHeadPosition = winLocation
                    If v AndAlso Not isFacingFlipped Then
                        myTag.TagHeadPosition = New XYZ(winLocation.X - taglenght / 304.8, winLocation.Y, winLocation.Z)
                    ElseIf v AndAlso isFacingFlipped Then
                        myTag.TagHeadPosition = New XYZ(winLocation.X + taglenght / 304.8, winLocation.Y, winLocation.Z)
                    End If
                End If
            ElseIf Not v Then
                If isHorizontal Then
                    myTag.TagHeadPosition = New XYZ(winLocation.X, winLocation.Y + taglenght / 304.8, winLocation.Z)
                Else
                    myTag.TagHeadPosition = New XYZ(winLocation.X + taglenght / 304.8, winLocation.Y, winLocation.Z)
                End If
            End If
            If myTag.TagText.Equals("") Then
                FuncIxreVik.PubModule.doc.Delete(myTag.Id)
            End If
        Next e
    End Sub

    'mcd
    Public Shared Function GetFaceList(doc As Document, landing As Element, Optional ByRef biggestFace As PlanarFace = Nothing) As List(Of PlanarFace)
        ' Returns the planar faces whose normal is perpendicular to the active view direction.
        ' biggestFace gets the largest face whose normal points along or against that direction.
        ' References are computed because spot elevations need them. Nested symbol geometry is
        ' searched only when the element's own geometry has no planar face at all; faces found
        ' there are transformed into model position and never set biggestFace.
        Dim basis As XYZ = doc.ActiveView.ViewDirection
        Dim opt As Options = doc.Application.Create.NewGeometryOptions
        opt.ComputeReferences = True
        opt.IncludeNonVisibleObjects = True
        Dim listfaces As New List(Of PlanarFace)
        Dim list2 As New List(Of PlanarFace)
        Dim geo As GeometryElement = landing.Geometry(opt)
        If Not geo Is Nothing AndAlso geo.Count > 0 Then
            Dim result As Boolean = False
            result = GetPlanarFaceGroup(geo, listfaces, basis, biggestFace)

            If Not result Then
                For Each g As GeometryObject In geo
                    If TypeOf g Is GeometryInstance Then
                        Dim ginst As GeometryInstance = CType(g, GeometryInstance)
                        Dim geosym As GeometryElement = ginst.Symbol.Geometry(opt)
                        If Not geosym Is Nothing Then
                            geosym = geosym.GetTransformed(ginst.Transform)
                            GetPlanarFaceGroup(geosym, listfaces, basis, Nothing)
                        End If
                    End If
                Next
            End If
        End If
        Return listfaces
    End Function

    ''' <summary>
    ''' 获取等于basis视图方向的表面
    ''' </summary>
    ''' <param name="Geometry"></param>
    ''' <param name="DFaces"></param>
    ''' <param name="Basis"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPlanarFaceGroup(Geometry As GeometryElement,
                                        DFaces As List(Of PlanarFace),
                                        Basis As XYZ, Optional ByRef biggestFace As PlanarFace = Nothing) As Boolean
        Dim status As Boolean = False
        Dim area As Double = Double.MinValue
        For Each g As GeometryObject In Geometry
            If TypeOf g Is Solid Then
                Dim geosol As Solid = CType(g, Solid)
                ' Solids under 0.0001 cubic feet are skipped.
                If geosol.Volume < 0.0001 Then Continue For
                Dim fit As FaceArrayIterator = geosol.Faces.ForwardIterator
                Dim pface As PlanarFace
                While fit.MoveNext
                    pface = TryCast(fit.Current, PlanarFace)
                    If pface Is Nothing Then Continue While
                    ' status becomes True for any planar face, even one that passes neither angle
                    ' test.
                    status = True
                    Dim angle As Double = 0
                    ' A planar face has a single normal, so the UV point does not change the
                    ' result. AngleTo returns a value from 0 to π.
                    angle = pface.ComputeNormal(New UV(0.5, 0.5)).AngleTo(Basis)
                    If Math.Abs(angle - Math.PI / 2) < 0.001 OrElse Math.Abs(angle - 3 * Math.PI / 2) < 0.001 Then '若面垂直于basis
                        DFaces.Add(pface)
                    End If
                    ' An angle of 0 or π means the face looks along or against Basis. The largest
                    ' such face is kept.
                    If Math.Abs(angle - Math.PI) < 0.001 OrElse Math.Abs(angle - 0) < 0.001 Then
                        If pface.Area > area Then
                            area = pface.Area
                            biggestFace = pface
                        End If
                    End If
                End While
            End If
        Next
        Return status
    End Function

    ''' <summary>
    ''' Returns, as a List(Of ElementId) typed Object, the windows in newlist that have open space
    ''' on at least one side. If building the wall graphics throws, filling listObj stops, and walls
    ''' after that point are not tested as obstacles.
    ''' </summary>
    Public Shared Function GetTheOutWin(doc As Document, m_app As Autodesk.Revit.ApplicationServices.Application, listWall As List(Of Element), newlist As List(Of Element), drawingViewPlan As ViewPlan) As Object

        Dim listObj As New Dictionary(Of Autodesk.Revit.DB.ElementId, CadLib.GraphicsBlock)
        Try
            For i As Integer = 0 To listWall.Count - 1
                Dim obj1 As CadLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_app, listWall(i))
                listObj.Add(listWall(i).Id, obj1)
            Next
        Catch ex As Exception
        End Try
        Dim listId As New List(Of ElementId)
        Call GetWindowList(newlist, listObj, listId, drawingViewPlan)
        Return listId
    End Function

    ''' <summary>
    ''' For each window, two 100000 mm rays start at its bounding-box minimum. They run along ±Y
    ''' when the host angle is exactly 0 or 180, and along ±X otherwise. A window is listed when
    ''' either ray crosses no other wall. A host missing from listObj leaves angle at 0, so ±Y is
    ''' used.
    ''' </summary>
    Private Shared Sub GetWindowList(windowList As List(Of Element), listObj As Dictionary(Of ElementId, GraphicsBlock), ByRef listId As List(Of ElementId), drawingViewPlan As ViewPlan)
        For i As Integer = 0 To windowList.Count - 1
            Dim win = CType(windowList(i), FamilyInstance)
            Dim angle As Double = 0
            If listObj.ContainsKey(win.Host.Id) Then
                Dim blockPt1 = New PointDouble
                Dim blockPr2 = New PointDouble
                Call listObj(win.Host.Id).GetBegEndPoint(blockPt1, blockPr2)
                angle = ComponentMath.GetLineAngle(blockPt1, blockPr2)
            End If
            ' The view bounding box is in feet; it is converted to millimetres to match the wall
            ' graphics.
            Dim x As Double = windowList(i).BoundingBox(drawingViewPlan).Min.X * 304.8
            Dim y As Double = windowList(i).BoundingBox(drawingViewPlan).Min.Y * 304.8
            Dim pt As PointDouble = New PointDouble
            Dim pt1 As New PointDouble
            Dim b As Boolean = False
            If angle.Equals(0) OrElse angle.Equals(180) Then
                pt = New PointDouble(x, y)
                pt1 = New PointDouble(x, y - 100000)
                JudgeB(pt, pt1, b, win, listObj)
                If b = False And Not listId.Contains(windowList(i).Id) Then
                    listId.Add(windowList(i).Id)
                End If
                b = False
                pt = New PointDouble(x, y)
                pt1 = New PointDouble(x, y + 100000)
                JudgeB(pt, pt1, b, win, listObj)
                If b = False And Not listId.Contains(windowList(i).Id) Then
                    listId.Add(windowList(i).Id)
                End If
            Else
                pt = New PointDouble(x, y)
                pt1 = New PointDouble(x + 100000, y)
                JudgeB(pt, pt1, b, win, listObj)
                If b = False And Not listId.Contains(windowList(i).Id) Then
                    listId.Add(windowList(i).Id)
                End If
                b = False
                pt = New PointDouble(x, y)
                pt1 = New PointDouble(x - 100000, y)
                JudgeB(pt, pt1, b, win, listObj)
                If b = False And Not listId.Contains(windowList(i).Id) Then
                    listId.Add(windowList(i).Id)
                End If

            End If
        Next i
    End Sub

    ''' <summary>
    ''' Checks walls in dictionary order and stops at the first decisive one. The window's own host
    ''' is ignored. A ray meeting a wall exactly at one of its endpoints leaves b False; a true
    ''' crossing sets it True. The endpoint tests use exact equality.
    ''' </summary>
    Private Shared Sub JudgeB(pt As PointDouble, pt1 As PointDouble, ByRef b As Boolean, f As FamilyInstance, listObj As Dictionary(Of ElementId, GraphicsBlock))
        For Each e In listObj '循环
            If e.Key = f.Host.Id Then
                Continue For
            End If
            Dim pt2 As New PointDouble
            Dim pt3 As New PointDouble
            e.Value.GetBegEndPoint(pt2, pt3)
            Dim iNterPt As PointDouble = ComponentMath.GetTowLineIntersecPt(pt, pt1, pt2, pt3)
            If iNterPt.X = pt2.X And iNterPt.Y = pt2.Y Then
                b = False
                Exit For
            ElseIf iNterPt.X = pt3.X And iNterPt.Y = pt3.Y Then
                b = False
                Exit For
            ElseIf ComponentMath.IsLineLineBreak(pt, pt1, pt2, pt3, iNterPt) Then
                b = True
                Exit For
            End If
        Next
    End Sub
    '给平面加范围
    Public Shared Sub sectioning(doc As Document, drawingViewPlan As ViewPlan, Optional sectInt As Integer = 2100, Optional BottomClipPlane As Double = 0, Optional isTou As Boolean = False)
        '剖切框体
        Dim m As ViewPlan = drawingViewPlan
        Dim genlevel = m.GenLevel
        ' For floor "1", unless isTou is set, the bottom clip comes from the project's "室外地坪"
        ' value, scaled by 1000 into the millimetres BottomClipPlane uses. Without a row, the
        ' argument stays. Example: -0.45 gives -450 mm, about -1.48 ft.
        If Not isTou Then
            If RevitDBOClass.GetPropertyValue(genlevel, "楼层编号", doc) <> "" AndAlso RevitDBOClass.GetPropertyValue(genlevel, "楼层编号", doc) = "1" Then
                Dim liStr As String = "select prjvalue from Prj_Information where prjname='室外地坪'"
                Dim da As System.Data.DataSet = Nothing
                Dim errMsg As String = ""
                SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(liStr, da, errMsg)
                If da IsNot Nothing AndAlso da.Tables.Count > 0 AndAlso da.Tables(0).Rows.Count > 0 Then
                    BottomClipPlane = CDbl(da.Tables(0).Rows(0).Item("prjvalue").ToString) * 1000
                End If
            End If
        End If

        ' height is the distance to the next level, or 3000 mm (≈ 9.84 ft) when there is no next
        ' level or the lookup returns the same level.
        Dim nextFloor = RevitFloorClass.GetNextFloorLevel(doc, genlevel, Nothing)
        Dim height As Double
        If nextFloor Is Nothing OrElse genlevel.Id.ToString() = nextFloor.Id.ToString() Then
            height = 3000 / 304.8
        Else
            height = nextFloor.Elevation - genlevel.Elevation
        End If
        ' All planes are offsets from the view's own level. Revit rejects ranges whose planes are
        ' out of order (top ≥ cut ≥ bottom ≥ view depth). The exception is swallowed, and the view
        ' keeps its previous range. Example: a 2000 mm floor height with sectInt 2100 caps the cut
        ' plane at 2000 mm.
        Try
            Dim myRange As PlanViewRange = m.GetViewRange()
            myRange.SetLevelId(PlanViewPlane.TopClipPlane, m.GenLevel.Id)
            myRange.SetOffset(PlanViewPlane.TopClipPlane, height) '俯视范围到下一层
            Dim cutePlaneTemp As Double = sectInt / 304.8  '单位英尺
            '剖切高度超过层高时，取层高
            If cutePlaneTemp > height Then
                cutePlaneTemp = height
            End If
            myRange.SetLevelId(PlanViewPlane.CutPlane, m.GenLevel.Id)
            myRange.SetOffset(PlanViewPlane.CutPlane, cutePlaneTemp)
            myRange.SetLevelId(PlanViewPlane.BottomClipPlane, m.GenLevel.Id)
            myRange.SetOffset(PlanViewPlane.BottomClipPlane, BottomClipPlane / 304.8) '俯视范围
            myRange.SetLevelId(PlanViewPlane.ViewDepthPlane, m.GenLevel.Id)
            myRange.SetOffset(PlanViewPlane.ViewDepthPlane, BottomClipPlane / 304.8) '视图深度
            m.SetViewRange(myRange)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 绘制开洞图案
    ''' </summary>
    ''' <param name="doc"></param>
    Public Shared Function DrawJmObj(doc As Document, poleObj() As GraphicsBlock, pointXyz As XYZ, jmFilledType As FilledRegionType, ByRef GeometryLine As List(Of Line), jMXZ As String) As FilledRegion

        Dim angle As XYZ = Nothing
        Dim crvArr As New CurveArray
        For Each obj As GraphicsBlock In poleObj
            If TypeOf obj Is PolyLineBlock Then
                Dim startPoint As PointDouble = New PointDouble
                Dim endPoint As PointDouble = New PointDouble
                obj.GetBegEndPoint(startPoint, endPoint)
                Dim pt1 As XYZ = New XYZ(Math.Round(startPoint.X, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(startPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0) + pointXyz
                Dim pt2 As XYZ = New XYZ(Math.Round(endPoint.X, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(endPoint.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0) + pointXyz
                ' Straight segments go into crvArr reversed and are also collected into
                ' GeometryLine. Arcs go only into crvArr, with the same angle conversion as
                ' DrawLineAndArc.
                Dim xLine As Line = Line.CreateBound(pt2, pt1)
                crvArr.Append(xLine)
                GeometryLine.Add(xLine)
            ElseIf TypeOf obj Is ArcBlock Then '这里要计算起始和终止角度
                Dim ptCenter As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Dim radius As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                Dim endAngle As Double = 360 - CType(obj, ArcBlock).EndAng
                Dim startAngle As Double = 360 - CType(obj, ArcBlock).StartAng
                Dim xyz As XYZ = New XYZ(ptCenter.X / 304.8, ptCenter.Y / 304.8, 0) + pointXyz
                Dim mArcBlock As Arc = Arc.Create(xyz, radius / 304.8, endAngle / 180.0 * Math.PI, startAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                crvArr.Append(mArcBlock)
            End If
        Next
        Dim curveLoops As New List(Of CurveLoop)
        Dim crvArr_1 As Autodesk.Revit.DB.CurveArrArray = GeometryGraphy.GetRoomFloorCloseCurveArrArray(crvArr, True)
        Dim curveLoop As New CurveLoop
        For i As Integer = 0 To crvArr_1.Size - 1
            For Each crv As Curve In GeometryGraphy.GetRoomFloorCloseCurveArrArray(crvArr, True)(i)
                curveLoop.Append(crv)
            Next crv
        Next i
        curveLoops.Add(curveLoop)
        If curveLoops.Count = 0 Then Return Nothing
        Dim regions As FilledRegion = Nothing
        Return regions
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
    ''' 再次调整值
    ''' </summary>
    ''' <param name="col"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetGirderKSCol(col As Collection) As Collection
        ' Sets each span's ObjLength to its own length plus that of its merged sub-spans. rightObj
        ' is taken from the last sub-span, and the rightObjUnion texts are joined with ", ". The
        ' span objects are changed in place; the new Collection holds the same objects.
        Dim newCol As New Collection
        Dim Count = col.Count
        For i As Integer = 1 To Count
            Dim gridinfo As NewGriderInfo = col.Item(i)
            gridinfo.ObjLength = gridinfo.Obj.lineObj.CalcLen

            If gridinfo.ObjCol IsNot Nothing OrElse gridinfo.ObjCol.Count > 0 Then
                For n As Integer = 1 To gridinfo.ObjCol.Count
                    Dim gridinfo1 As NewGriderInfo = gridinfo.ObjCol(n)
                    gridinfo.ObjLength += gridinfo1.Obj.lineObj.CalcLen

                    gridinfo.rightObjUnion = IIf(gridinfo.rightObjUnion.Equals(""), gridinfo1.rightObjUnion, gridinfo.rightObjUnion & ", " & gridinfo1.rightObjUnion)  '有些右边支座信息不再碰撞范围内
                    gridinfo.rightObj = gridinfo1.rightObj
                Next
            End If
            newCol.Add(gridinfo)
        Next
        Return newCol
    End Function


#Region "绘制开洞"
    ''' <summary>
    ''' 绘制开洞符号
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="drawingViewPlan"></param>
    ''' <param name="listWall"></param>
    ''' <param name="listBeamAll"></param>
    Public Shared Sub DrawBanHole(doc As Document, drawingViewPlan As ViewPlan, listWall As List(Of ElementId), listBeamAll As List(Of ElementId))
        ' Places a slab-opening symbol for each closed region bounded by walls and beams that no
        ' slab contains fully. A partly covered region is replaced by the first uncovered piece
        ' from GetNotOverGraphy2, and the slab checks stop there. A region touching no slab is
        ' also treated as open.
        Dim family = CreateDetailElement.GetFamily(doc, "开洞符号")
        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(family)
        Dim symboBan = CType(symbols(0), FamilySymbol)
        If Not symboBan.IsActive Then
            symboBan.Activate()
        End If
        Dim listBan As List(Of ElementId) = Nothing
        listBan = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, "现浇板", drawingViewPlan.GenLevel).ToList()
        Dim listCurveData As New List(Of CustomCurveData)

        Dim hostList As New List(Of ElementId)
        '处理梁和墙的solid
        hostList.AddRange(listWall)
        hostList.AddRange(listBeamAll)
        For Each objId In hostList
            Dim wallCurveData As New CustomCurveData
            Dim wallObj = doc.GetElement(objId)
            If Not TypeOf wallObj.Location Is LocationCurve Then
                Continue For
            End If
            wallCurveData.Curve = CType(wallObj.Location, LocationCurve).Curve
            wallCurveData.HostElemId = objId
            listCurveData.Add(wallCurveData)
        Next
        Dim ListFloor As List(Of CadLib.GraphicsBlock) = AutoCreateFloorByElems1(listCurveData)
        ' Each slab outline is computed once and reused for later regions.
        Dim BanDic As New Dictionary(Of ElementId, GraphicsBlock)
        Dim floorZ = drawingViewPlan.GenLevel.Elevation
        For Each bo In ListFloor
            Dim isOverall As Boolean = False
            For Each bi In listBan
                Dim solda = doc.GetElement(bi)
                Dim floorG As CadLib.GraphicsBlock = Nothing
                If BanDic.ContainsKey(bi) Then
                    floorG = BanDic(bi)
                Else
                    Graphics2DLib.Graphics2D.GetBoardGraphy(doc, doc.Application, solda, floorG)
                    BanDic.Add(bi, floorG)
                End If
                If LayerObjectClass.IsAreaFullContain(floorG, bo) Then '这里的判定非常危险，会导致墙体全部判定在板为墙中
                    isOverall = True
                    Exit For
                Else
                    If OverlayClass.IsOverGraphy1(floorG, bo) Then  '还没判定是否完全包含
                        Dim notOverlay As CadLib.UnionBlock() = Nothing
                        OverlayClass.GetNotOverGraphy2(Nothing, bo, floorG, notOverlay)
                        isOverall = False
                        '选取1个分割图开洞
                        bo = notOverlay(0)
                        Exit For
                    End If
                End If
            Next
            If Not isOverall Then
                '绘制洞
                Dim minx As Double = Double.MinValue
                Dim miny As Double = Double.MaxValue
                Dim maxX As Double = Double.MinValue
                Dim maxY As Double = Double.MaxValue
                For Each g As GraphicsBlock In CType(bo, UnionBlock).data
                    Dim p As New System.Drawing.Point
                    Dim p1 As New System.Drawing.Point
                    g.GetBegEndPoint(p, p1)
                    minx = Math.Max(minx, p.X)
                    minx = Math.Max(minx, p1.X)
                    miny = Math.Min(miny, p.X)
                    miny = Math.Min(miny, p1.X)

                    maxX = Math.Max(maxX, p.Y)
                    maxX = Math.Max(maxX, p1.Y)
                    maxY = Math.Min(maxY, p.Y)
                    maxY = Math.Min(maxY, p1.Y)
                Next

                ' Despite the names, minx holds the largest X, miny the smallest X, maxX the
                ' largest Y and maxY the smallest Y. The symbol line therefore runs from the
                ' lower-left to the upper-right corner of the piece's extents, converted from
                ' millimetres to feet.
                Dim holeLine As Line = Line.CreateBound(New XYZ(miny / 304.8, maxY / 304.8, floorZ), New XYZ(minx / 304.8, maxX / 304.8, floorZ))
                Dim LineHold1 = doc.Create.NewFamilyInstance(holeLine, symboBan, drawingViewPlan)
            End If
        Next
    End Sub
    '自动生成
    Public Shared Function AutoCreateFloorByElems1(CurveDatas As List(Of CustomCurveData)) As List(Of CadLib.GraphicsBlock)
        ' Builds graphics for each wall or beam curve and finds their closed regions in memory.
        ' Lines and arcs are extended first; other curve types are ignored. Block keys are the
        ' host id times 10, and the host width in millimetres is passed along with the centre
        ' line. Returns an empty list when no closed region is found.
        Dim exePath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim filename1 As String = exePath & "\Data\Default\"
        Dim cadObj As New CadCore
        Dim fid As Integer = cadObj.GetRealFno(1, 99)
        Dim gclass As New GraphicsMathLib.GraphicsBlockDataClass
        For Each curveData In CurveDatas
            If TypeOf (curveData.Curve) Is Line Then '直接用
                '地面以上
                Dim lineCurve As Curve = GeometryOperation.ExtendCurve(curveData.Curve, 0.82, 2, -9999.0)
                Dim startPoint As New PointDouble(lineCurve.GetEndPoint(0).X * 304.8, lineCurve.GetEndPoint(0).Y * 304.8)
                Dim endPoint As New PointDouble(lineCurve.GetEndPoint(1).X * 304.8, lineCurve.GetEndPoint(1).Y * 304.8)
                Dim wallr = FuncIxreVik.PubModule.doc.GetElement(curveData.HostElemId)
                '偏移的时候考虑有宽度的偏移，即中心偏移
                Dim width As Double = 0
                If wallr.GetType() = GetType(Wall) Then
                    width = CType(wallr, Wall).Width * 304.8
                ElseIf wallr.Category.Id.IntegerValue = -2001320 Then
                    If Not RevitVersionClass.GetElemParameter(FuncIxreVik.PubModule.doc.GetElement(wallr.GetTypeId), "b") Is Nothing Then width = RevitVersionClass.GetElemParameter(FuncIxreVik.PubModule.doc.GetElement(wallr.GetTypeId), "b").AsDouble * 304.8
                End If
                gclass.DrawLine(startPoint, endPoint, curveData.HostElemId.IntegerValue * 10, width)

            ElseIf TypeOf (curveData.Curve) Is Arc Then '圆形先获取起始和终止角度，计算中心，然后做圆弧
                Dim lineCurve As Curve = GeometryOperation.ExtendCurve(curveData.Curve, 0.82, 2, -9999.0)
                Dim arcObj As Arc = CType(lineCurve, Arc)
                Dim cenPoint As New PointDouble(arcObj.Center.X * 304.8, arcObj.Center.Y * 304.8)
                Dim ssat As Double = 0
                Dim leat As Double = 90
                TransformGraphy.TransAngle(arcObj, ssat, leat)
                Dim wallr = FuncIxreVik.PubModule.doc.GetElement(curveData.HostElemId)
                '偏移的时候考虑有宽度的偏移，即中心偏移
                Dim width As Double = 0
                If wallr.GetType() = GetType(Wall) Then
                    width = CType(wallr, Wall).Width * 304.8
                ElseIf wallr.Category.Id.IntegerValue = -2001320 Then
                    If Not RevitVersionClass.GetElemParameter(FuncIxreVik.PubModule.doc.GetElement(wallr.GetTypeId), "b") Is Nothing Then width = RevitVersionClass.GetElemParameter(FuncIxreVik.PubModule.doc.GetElement(wallr.GetTypeId), "b").AsDouble * 304.8
                End If
                gclass.DrawArc(cenPoint, arcObj.Radius * 304.8, ssat, leat, curveData.HostElemId.IntegerValue * 10, width)

            End If
        Next
        '这里不能真实的绘制,在内存中绘制
        Dim closeClass As New CloseClassNew
        Dim PS() As Microsoft.VisualBasic.Collection = Nothing
        closeClass.SetData(gclass.Tkeylist, gclass.BlockInfoDic)  '初始化

        closeClass.GetAllClose(PS)
        Dim Indexs() As Integer = Nothing
        GetOutfid(PS, Indexs)
        If PS Is Nothing OrElse PS.Count = 0 Then
            Return New List(Of GraphicsBlock)
        End If

        Dim ListArea As New List(Of GraphicsBlock)
        For i As Integer = 0 To PS.Length - 1
            Dim newPs As Collection = Nothing
            closeClass.TransformIntOutClose(PS(i), PS(i), newPs, True, 0)
            If newPs IsNot Nothing Then
                Dim areg = GraphicsMathLib.LayerObjectClass.ConstructAreaGraphy(newPs)
                ListArea.Add(areg)
            End If
        Next
        cadObj.Cancel()
        Return ListArea
    End Function
    '这个算法会找到最外面的轮廓
    Public Shared Sub GetOutfid(ByVal closePs() As Microsoft.VisualBasic.Collection, ByRef Indexs() As Integer)

        ' Collects the point indexes of all closed loops; item 1 of each loop is skipped, and
        ' items 2 onward are read as UserPointNew. Indexs receives those indexes that occur
        ' exactly once overall, and stays Nothing when none does. Example: loops with indexes 5,
        ' 6, 7 and 7, 8 give 5, 6, 8.
        If closePs Is Nothing OrElse closePs.Length = 0 Then
            Exit Sub
        End If
        ' The first loop contributes Count - 1 indexes, which fills the array exactly.
        Dim Indexss(closePs(0).Count - 2) As Integer
        For i As Integer = 2 To closePs(0).Count
            Indexss(i - 2) = DirectCast(closePs(0).Item(i), GraphicsMathLib.UserPointNew).index  'Unique编号

        Next
        For n As Integer = 1 To closePs.Length - 1
            Dim pt_1 As Integer = Indexss.Length - 1
            ReDim Preserve Indexss(pt_1 + closePs(n).Count - 1)
            For i As Integer = 2 To closePs(n).Count
                Indexss(pt_1 + i - 1) = DirectCast(closePs(n).Item(i), GraphicsMathLib.UserPointNew).index  'Unique编号
            Next
        Next

        Dim fids() As Integer = Nothing
        FilterFid(Indexss, fids)
        Indexs = Nothing
        Dim pt As Integer = 0
        Dim pt1 As Integer = 0
        For i As Integer = 0 To fids.Length - 1
            pt1 = 0
            pt = 0
            Do Until pt > Indexss.Length - 1
                If fids(i) = Indexss(pt) Then
                    pt1 = pt1 + 1
                End If
                pt = pt + 1
            Loop
            If pt1 = 1 Then
                If Indexs Is Nothing Then
                    ReDim Indexs(0)
                Else
                    ReDim Preserve Indexs(Indexs.Length)
                End If
                Indexs(Indexs.Length - 1) = fids(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes duplicates and keeps the order of first occurrence. Example: 5, 7, 5, 8 gives 5, 7,
    ''' 8. A Nothing input leaves Outfids unchanged.
    ''' </summary>
    Private Shared Sub FilterFid(ByVal fids() As Integer, ByRef Outfids() As Integer)
        If fids Is Nothing Then
            Exit Sub
        End If
        ReDim Outfids(0)
        Outfids(0) = fids(0)
        Dim pt As Integer = 0
        For i As Integer = 1 To fids.Length - 1
            pt = 0
            Do Until pt > Outfids.Length - 1
                If fids(i) = Outfids(pt) Then
                    Exit Do
                End If
                pt += 1
            Loop
            If pt >= Outfids.Length Then
                ReDim Preserve Outfids(Outfids.Length)
                Outfids(Outfids.Length - 1) = fids(i)
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Open forms are matched by Name only. The first match is made topmost and stays so.
    ''' </summary>
    Public Shared Function IsFromOpen(ofrm As System.Windows.Forms.Form) As Boolean
        Dim b As Boolean = False
        For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If f.Name = ofrm.Name Then  '如果是open程序，直接提到最顶端
                f.TopMost = True
                b = True
                Exit For
            End If
        Next
        Return b
    End Function
#End Region


    ''' <summary>
    '''  房间标记
    ''' </summary>
    'TagType为房间标记选择  v_rf_22;
    Public Shared Sub TagRoom(roomList As List(Of ElementId), drawingViewPlan As ViewPlan, doc As Document, ByRef tagList As List(Of ElementId), TagType As String)
        ' "不显示房间名称" places nothing. "显示房间名称-带面积" uses the "房间标记_名称+面积" type, and any other value
        ' uses "房间标记_名称". Tags are placed at the room's location point.
        If TagType = "不显示房间名称" Then Exit Sub
        Dim family As Family = CreateDetailElement.GetFamily(doc, "CX_房间标记")
        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(family)
        Dim firstFamId As ElementId = Nothing, secondFamId As ElementId = Nothing
        For Each su In symbols
            If su.Name = "房间标记_名称" Then
                firstFamId = su.Id
            End If
            If su.Name = "房间标记_名称+面积" Then
                secondFamId = su.Id
            End If
        Next
        For Each roomId As ElementId In roomList
            Dim roomEle As Element = doc.GetElement(roomId)
            Dim spaceTag As Autodesk.Revit.DB.Architecture.RoomTag = doc.Create.NewRoomTag(New LinkElementId(roomId), New UV(CType(roomEle.Location, LocationPoint).Point.X, CType(roomEle.Location, LocationPoint).Point.Y), drawingViewPlan.Id)
            Dim name As String = spaceTag.RoomTagType.Name
            If TagType = "显示房间名称-带面积" Then
                If Not spaceTag.RoomTagType.Id = secondFamId Then
                    spaceTag.ChangeTypeId(secondFamId)
                End If
            Else
                If Not spaceTag.RoomTagType.Id = firstFamId Then
                    spaceTag.ChangeTypeId(firstFamId)
                End If
            End If
            tagList.Add(spaceTag.Id)
        Next roomId
    End Sub

    ''' <summary>
    ''' Each listed parameter must exist on the text type, or indexing the empty result throws; only
    ''' the width factor may appear under either of two names. Boundaryoffset is a length in Revit's
    ''' internal feet.
    ''' </summary>
    Public Shared Sub SetCharacter(size As String, background As Integer, font As String, widthCoefficient As String, Boundaryoffset As Double, isBold As Integer, ByRef textType As TextNoteType)

        textType.GetParameters("文字大小")(0).SetValueString(size)
        textType.GetParameters("背景")(0).Set(background)
        textType.GetParameters("文字字体")(0).Set(font)
        If textType.LookupParameter("宽度系数") IsNot Nothing Then
            textType.GetParameters("宽度系数")(0).SetValueString(widthCoefficient)
        ElseIf textType.LookupParameter("宽度因子") IsNot Nothing Then
            textType.GetParameters("宽度因子")(0).SetValueString(widthCoefficient)
        End If
        textType.GetParameters("引线/边界偏移量")(0).Set(Boundaryoffset)


        textType.GetParameters("粗体")(0).Set(isBold)

    End Sub

    Public Class MyDictionaryComparer
        Implements IEqualityComparer(Of String)
        Public Function Equals_old(ByVal x As String, ByVal y As String) As Boolean Implements IEqualityComparer(Of String).Equals
            Return x <> y
        End Function

        Public Function GetHashCode(ByVal obj As String) As Integer Implements IEqualityComparer(Of String).GetHashCode
            Return obj.GetHashCode
        End Function
    End Class
End Class
