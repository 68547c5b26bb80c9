' Collects the rebar in Revit structural elements into per-element groups and turns each group
' into a rebar table row. GetclassDic sorts elements by level name and builds, for each element,
' groups keyed by "rebar number,host id,class name". GetReabrInfo then walks those groups host by
' host, sums the counts, reads host and type data, draws a shape image, and reads or creates the
' matching pub_Rebar_Info database row. GetLengthValue and GetLengthDw apply the table's rounding
' and snapping settings to a length, and LoadGJTypeCol fills a name-to-caption lookup from an XML
' file.
Imports RevitLib.RevitFloorClass
Imports RevitLib.RevitWallClass
Imports RevitLib.RevitPublicClass
Imports RevitLib
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB
Imports ProjectXmlAndImge
Imports SqlDbOperating
Imports SqlDbOperating.DBOperationClass
Imports BasePublicClass
Imports Autodesk.Revit.UI
Imports System.Runtime.InteropServices

Partial Public Class PublicClass
    ''' <summary>
    ''' 获取钢筋信息
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="newHostList"></param>
    ''' <param name="newhostAndElemOne"></param>
    ''' <param name="listData"></param>
    Public Shared Sub GetReabrInfo(doc As Document, newHostList As List(Of ElementId), newhostAndElemOne As Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId))), ByRef listData As List(Of RebarDataClass))
        Dim GjbzArray = RebarEngine.RebarDbUtility.GetGjbzDataArray
        Dim GjbzDataTable = GjbzArray.ToCollection
        Dim gjType As New Dictionary(Of String, String)
        LoadGJTypeCol(gjType)
        Dim index = 1

        ' Defaults used when RebarTableStteingDic has no entry: round half away from zero, snap to
        ' 50 mm, show in millimetres.
        Dim ImgQzStr = "四舍五入"
        Dim ImgLengDw = "50毫米"
        Dim LengChange = "毫米单位"
        Dim rebarInfoRowDic As New Dictionary(Of String, DataRow) '生成sql语动，获取表pub_Rebar_Info的值
        Dim sql = "select * from  pub_Rebar_Info"
        Dim rebarInfoRowDataSet As New DataSet
        ' Loads every pub_Rebar_Info row once and indexes it by its rebarId text. When several
        ' rows share a rebarId, the first one is kept.
        g_db.QueryInterfacePara(sql, rebarInfoRowDataSet, "")
        If rebarInfoRowDataSet IsNot Nothing AndAlso rebarInfoRowDataSet.Tables.Count > 0 Then
            For Each row As DataRow In rebarInfoRowDataSet.Tables(0).Rows
                If rebarInfoRowDic.ContainsKey(row("rebarId").ToString) = False Then
                    rebarInfoRowDic.Add(row("rebarId").ToString, row)
                End If
            Next
        End If
        If RebarTableStteingDic.ContainsKey("imgqz") Then
            ImgQzStr = RebarTableStteingDic("imgqz")
        End If
        If RebarTableStteingDic.ContainsKey("Imglengdw") Then
            ImgLengDw = RebarTableStteingDic("Imglengdw")
        End If
        If RebarTableStteingDic.ContainsKey("lengchange") Then
            LengChange = RebarTableStteingDic("lengchange")
        End If
        ' The "jtcc" setting is passed unchanged to the shape drawing. It stays 0 when the setting
        ' is absent.
        Dim streq = 0
        If RebarTableStteingDic.ContainsKey("jtcc") Then
            streq = RebarTableStteingDic("jtcc")
        End If
        ' Output is appended host by host in newHostList order. A host with no entry in
        ' newhostAndElemOne adds nothing.
        For Each id In newHostList
            Dim gjlar As New List(Of RebarDataClass)
            If newhostAndElemOne.ContainsKey(id) Then
                Dim rebarInfo As New Dictionary(Of String, ElementId)
                Dim IdAndRebarInfo As New Dictionary(Of String, RebarData)
                For Each key In newhostAndElemOne(id).Keys
                    ' The key is split back into the parts GetclassDic joined with commas, so
                    ' index 0 is the rebar number and index 2 is the class name. A comma inside
                    ' the rebar number would shift these indices.
                    Dim hdxx = key.Split(",").ToList
                    Dim rebarlist = newhostAndElemOne(id)(key)
                    Dim elemid = rebarlist(0)
                    Dim ys = hdxx(2)
                    Dim gjs = 0
                    Dim rebar1 As [Structure].Rebar = doc.GetElement(elemid)
                    ' Adds up the "数量" parameter over every rebar in the group, so a group of two
                    ' sets of 5 and 3 bars gives gs = 8. Each rebar's "注释" parameter is also
                    ' overwritten with the class name, so the document must be open for
                    ' modification.
                    For i = 0 To rebarlist.Count - 1
                        Dim itemRebar As [Structure].Rebar = doc.GetElement(rebarlist(i))
                        If itemRebar Is Nothing Then
                            Continue For
                        Else
                            gjs += CType(itemRebar, Element).GetParameters("数量")(0).AsInteger
                            If itemRebar Is Nothing Then Exit For
                            If CType(itemRebar, Element).GetParameters("注释").Count > 0 Then
                                CType(itemRebar, Element).GetParameters("注释")(0).Set(ys)
                            End If
                        End If
                    Next
                    Dim rebarinfodata As New RebarData
                    rebarinfodata.RebarIdList = rebarlist
                    rebarinfodata.gs = gjs
                    rebarinfodata.ys = ys

                    ' All host, type and length data comes from the first rebar in the group. If
                    ' that id no longer resolves, the whole group is left out of both
                    ' dictionaries.
                    Dim rebar As [Structure].Rebar = rebar1
                    If rebar Is Nothing Then
                        Continue For
                    Else
                        '获取主体构件id
                        Dim RebarhostId = rebar.GetHostId
                        rebarinfodata.host = RebarhostId.ToString
                        Dim RebarhostElem As Element = doc.GetElement(RebarhostId)
                        '获取主体获件名称
                        rebarinfodata.fatherName = RebarhostElem.Name
                        For Each para As Parameter In RebarhostElem.Parameters
                            If para.Definition.Name = "类别" Then
                                rebarinfodata.lb = para.AsValueString
                            ElseIf para.Definition.Name = "标记" Then
                                If para.AsString IsNot Nothing Then
                                    rebarinfodata.tagName = para.AsString
                                End If
                            End If
                        Next
                        '获取钢筋类型名称
                        Dim mzRebar As Element = doc.GetElement(elemid)
                        Dim RebarTypeId = mzRebar.GetTypeId()
                        Dim RebarTypeName = doc.GetElement(RebarTypeId).Name
                        rebarinfodata.RebarType = RebarTypeName
                        rebarinfodata.OriginalLengh = BasePublicClass.GetRebarLength(rebar)
                        ' Total length is the single-bar length times the summed count, for
                        ' example 3200 × 8 = 25600.
                        rebarinfodata.TotalLen = rebarinfodata.OriginalLengh * gjs
                        For Each para As Parameter In mzRebar.Parameters
                            If para.Definition.Name = "钢筋直径" Then
                                ' Revit stores lengths in feet internally, and 304.8 converts feet
                                ' to millimetres, so a diameter of 0.0656168 ft becomes 20 mm.
                                Dim zj = Math.Round(para.AsDouble * 304.8, 3, MidpointRounding.AwayFromZero)
                                rebarinfodata.zj = zj
                            End If
                        Next
                        IdAndRebarInfo.Add(key, rebarinfodata)
                        rebarInfo.Add(key, elemid)
                    End If
                Next
                ' Second pass over the kept groups, so every group in IdAndRebarInfo has a first
                ' rebar that resolved.
                For Each key In IdAndRebarInfo.Keys
                    Dim hdxx = key.Split(",").ToList
                    Dim rebarId As ElementId = Nothing
                    For Each rebarkey In rebarInfo.Keys
                        If rebarkey = key Then
                            rebarId = rebarInfo(rebarkey)
                        End If
                    Next
                    Dim rebar As [Structure].Rebar = doc.GetElement(rebarId)
                    Dim drawgjshapeClass As New DrawGJShapeClass
                    Dim rebardata = IdAndRebarInfo(key)
                    Dim gjbhName = hdxx(0)
                    Dim xsgjs = rebardata.OriginalLengh
                    Dim ys = rebardata.ys
                    Dim gjs = rebardata.gs
                    Dim rebarLengh = rebardata.TotalLen
                    Dim RebarTypeName = rebardata.RebarType
                    Dim lbname = rebardata.lb
                    Dim fatherName = rebardata.fatherName
                    Dim RebarhostIdTemp = rebardata.host
                    Dim tagName = rebardata.tagName
                    Dim lengDatalist As New List(Of Double)
                    ' Draws a 200 × 50 image of the first rebar using the current rounding,
                    ' snapping and unit settings. lengDatalist is then handed to GetRebarTag to
                    ' build the row's tag text.
                    Dim namebitmap As Bitmap = drawgjshapeClass.GetDrawbmp(rebar, ImgQzStr, ImgLengDw, LengChange, streq, doc, ys, 200, 50, lengDatalist)
                    Dim tagstr = BasePublicClass.GetRebarTag(rebar, lengDatalist)
                    '查表重置之后的钢筋id
                    Dim rebarInfoRow As DataRow = Nothing
                    ' The first id in the group that has a pub_Rebar_Info row supplies the stored
                    ' count, id and remark.
                    For i = 0 To rebardata.RebarIdList.Count - 1
                        If rebarInfoRowDic.ContainsKey(rebardata.RebarIdList(i).ToString) Then
                            rebarInfoRow = rebarInfoRowDic(rebardata.RebarIdList(i).ToString)
                            Exit For
                        End If
                    Next
                    Dim ActuallyNumber As Integer = 0
                    Dim bz = "" '备注
                    Dim rebarInfoid As Integer = 0
                    ' With no stored row, a new one is inserted using the next table id and the
                    ' group's first rebar id, with "0" in the third column. The row is not added
                    ' to rebarInfoRowDic during this call.
                    If rebarInfoRow Is Nothing Then
                        rebarInfoid = DBOperationClass.GetTableNextID("pub_Rebar_Info")
                        sql = "insert into pub_Rebar_Info values(" & rebarInfoid & ",'" & rebardata.RebarIdList(0).IntegerValue & "','0','" & rebarInfoid & "','" & bz & "')"
                        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                    Else
                        '实际排数
                        ActuallyNumber = CType(rebarInfoRow("th").ToString(), Integer)
                        rebarInfoid = CType(rebarInfoRow("id").ToString(), Integer)
                        bz = rebarInfoRow("bz").ToString
                    End If
                    gjlar.Add(New RebarDataClass(tagstr, doc, lbname, fatherName, gjbhName, RebarTypeName, namebitmap, xsgjs, gjs, rebarLengh, ys, RebarhostIdTemp, gjType, index, tagName, rebardata, rebarInfoid, ActuallyNumber, bz))
                    ' The running index passed to the constructor spans all hosts. The loop below
                    ' then renumbers Index from 1 within each host.
                    index += 1
                Next
            End If
            Dim Number As Integer = 1
            For Each rebardataClass In gjlar
                rebardataClass.Index = Number
                Number += 1
            Next
            listData.AddRange(gjlar)
        Next
    End Sub

    ''' <summary>
    ''' 获取钢筋类别字典
    ''' </summary>
    ''' <param name="gjType"></param>
    Public Shared Sub LoadGJTypeCol(ByRef gjType As Dictionary(Of String, String))
        ' The config path is built from the folder of the executing assembly, pointing into a
        ' GjConfig subfolder.
        Dim appPath = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim configfilePath = appPath & "\..\\GjConfig\钢筋种类.xml"
        Dim _richTextLib As docConfigLib = New docConfigLib()
        ' Replaces the caller's dictionary, so any entries it held are discarded. If the XML
        ' cannot be loaded, the result is empty.
        gjType = New Dictionary(Of String, String)
        Dim docConfig = _richTextLib.loadXml(configfilePath)
        If docConfig Is Nothing Then Exit Sub
        Dim xndec As Xml.XmlElement = docConfig.DocumentElement
        Dim ndelist As Xml.XmlNodeList = xndec.GetElementsByTagName("Params")
        For j = 0 To ndelist.Count - 1
            Dim elemxm As Xml.XmlElement = ndelist(j)
            Dim elemlist = elemxm.GetElementsByTagName("Param")
            For i = 0 To elemlist.Count - 1
                ' Maps each Param element's Name attribute to its Caption attribute, across every
                ' Params element. A repeated Name makes Dictionary.Add throw.
                gjType.Add(CType(elemlist(i), Xml.XmlElement).GetAttribute("Name"), CType(elemlist(i), Xml.XmlElement).GetAttribute("Caption"))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Turns a length into its displayed value in three steps: round to a whole number, snap to the
    ''' chosen step, and optionally divide by 10 for centimetres. For example, 1234.6 rounds to
    ''' 1235, snaps to 1250 with a 50 mm step, and shows as 125 in centimetres.
    ''' </summary>
    Public Shared Function GetLengthValue(length As Double, qz As String, lengDw As String, lengchange As String) As Double
        Dim Value As Double = 0
        ' A rounding mode other than these three leaves Value at 0.
        Select Case qz
            Case "四舍五入"
                Value = Math.Round(length, 0, MidpointRounding.AwayFromZero)
            Case "向上"
                Value = Math.Ceiling(length)
            Case "向下"
                Value = Math.Floor(length)

        End Select
        ' Any step text other than 50, 10 or 5 mm snaps to 1, which leaves a whole number
        ' unchanged.
        Select Case lengDw
            Case "50毫米"
                Value = GetLengthDw(Value, 50)
            Case "10毫米"
                Value = GetLengthDw(Value, 10)
            Case "5毫米"
                Value = GetLengthDw(Value, 5)
            Case Else
                Value = GetLengthDw(Value, 1)
        End Select
        If lengchange = "厘米单位" Then
            Value /= 10
        End If
        Return Value
    End Function
    ''' <summary>
    ''' Snaps length to the nearest multiple of v, with exact halves going up: for v = 50, 1224
    ''' becomes 1200 and 1225 becomes 1250.
    ''' </summary>
    Public Shared Function GetLengthDw(length As Double, v As Double) As Double
        Dim Count As Double = 0
        ' VB Mod keeps the sign of the dividend, so the remainder of a negative length is negative
        ' and never reaches v / 2.
        Dim Remainder = length Mod v
        Dim addValue = 0
        If Remainder >= v / 2 Then
            addValue = 1
        End If
        ' Removes the remainder to get the lower multiple, then adds one more step when the
        ' remainder was at least half a step. For example, (1225 − 25) / 50 + 1 = 25, and 25 × 50
        ' = 1250.
        Count = ((length - Remainder) / v + addValue) * v
        Return Count
    End Function
    ''' <summary>
    ''' 分类钢筋
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="key">板,墙，梁，柱</param>
    ''' <param name="list"></param>
    ''' <param name="classDic">构件钢筋字典，以标高分类，例如1F,2F,3F</param>
    ''' <param name="newhostAndElem">构件对应钢筋id </param>
    Public Shared Sub GetclassDic(doc As Document, key As String, list As List(Of Element), selectIdList As HashSet(Of ElementId), isSelect As Boolean, ByRef newhostAndElem As Dictionary(Of ElementId, List(Of ElementId)), ByRef classDic As Dictionary(Of String, Dictionary(Of String, List(Of ElementId))),
                                  ByRef newhostAndElem1 As Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId))), ByRef bhList As List(Of Dictionary(Of String, List(Of ElementId))))
        '创建标高对应的构件字典
        Dim dic As New Dictionary(Of String, List(Of ElementId))
        ' Elements with no level are skipped. The others are listed under their level's name.
        For Each elem In list
            Dim level = GetElemLevel(doc, elem)
            If level Is Nothing Then
                Continue For
            Else
                If dic.ContainsKey(level.Name) = False Then
                    dic.Add(level.Name, New List(Of ElementId))
                End If
                dic(level.Name).Add(elem.Id)
            End If
        Next
        '创建梁板柱墙字典（key）
        If classDic.ContainsKey(key) = False Then
            classDic.Add(key, dic)
        End If
        For i = 0 To list.Count - 1
            Dim elem = list(i)
            ' When isSelect is set, only elements in selectIdList have their rebar grouped. The
            ' level dictionary above still covers the whole list.
            If isSelect Then
                If selectIdList.Contains(elem.Id) = False Then Continue For
            End If

            If newhostAndElem.ContainsKey(elem.Id) Then
                Dim tempDic As New Dictionary(Of String, List(Of ElementId))
                Dim rebarList = newhostAndElem(elem.Id)
                For Each rebarId In rebarList
                    Dim mzRebar As Element = doc.GetElement(rebarId)
                    Dim rebar As [Structure].Rebar = doc.GetElement(rebarId)
                    Dim rebarHostId = rebar.GetHostId.ToString
                    Dim ys = ""
                    Dim gjs = 0
                    Dim bHoop = False '是否为螺旋筋
                    ' Without a "钢筋编号" parameter, the number part of the key is empty. A Nothing
                    ' value also joins as empty.
                    If mzRebar.GetParameters("钢筋编号").Count > 0 Then
                        ys = mzRebar.GetParameters("钢筋编号")(0).AsString
                    End If
                    ' Adding the host id keeps equal rebar numbers on different hosts in separate
                    ' groups.
                    ys &= "," & rebarHostId
                    bHoop = GetIsHoop(mzRebar)

                    Dim rebarIdList As New List(Of ElementId)
                    Dim RebarClassName As String = ""
                    ' An exception here is shown in a message box and leaves the class name empty,
                    ' so that rebar is dropped by the check below.
                    Try
                        RebarClassName = GetRebarClassName(doc, mzRebar, bHoop, key)
                    Catch ex As Exception
                        MsgBox(ex.Message, , "提示")
                    End Try
                    ' Rebar with no class name, or with the class "未画", is left out of every
                    ' group.
                    If RebarClassName = "" Or RebarClassName = "未画" Then
                        Continue For
                    End If
                    ' The finished key is "number,host id,class name", so rebar matching in all
                    ' three parts share one group.
                    ys &= "," & RebarClassName
                    If tempDic.ContainsKey(ys) = False Then
                        tempDic.Add(ys, New List(Of ElementId))
                    End If
                    tempDic(ys).Add(rebarId)
                Next
                ' An element already in newhostAndElem1 keeps its earlier groups. A new element's
                ' group dictionary is added to both outputs as the same instance.
                If newhostAndElem1.ContainsKey(elem.Id) = False Then
                    newhostAndElem1.Add(elem.Id, tempDic)
                    bhList.Add(tempDic)
                End If
            End If
        Next
    End Sub

End Class
