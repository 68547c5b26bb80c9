' Loads rebar detail data from a compressed ".fm" package stored beside the open Revit project and
' writes it into the rebar database and into element parameters. Execute builds the package path,
' extracts its RebarConfig.xml entry to a temporary file and asks the user to confirm. It then
' passes that path to LoadFmRebarData, which reads the XML one element category at a time: grid
' beam settings, columns, core walls, independent foundations, primary and secondary girders, and
' slabs. Most categories first turn a Revit element id and floor id into a database record id
' (pid) through RebarEngine.SqlRebarData, then update property columns or detail tables through
' the shared g_db connection. Per-element failures collect in errorList, which Execute shows in a
' LoadFmErrorForm, and the extracted XML is deleted once loading returns.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO.Compression
Imports System.IO
Imports SqlDbOperating.SqlPublicModule
''' <summary>
''' Manual transaction mode means any model change must open its own Transaction, as SaveGirder does
''' when it writes span parameters.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class LoadFmCommand
    Implements IExternalCommand
    '项目
    Public doc As Document = Nothing
    '应用
    Public app As Autodesk.Revit.ApplicationServices.Application = Nothing
    ''' <summary>
    ''' Holds the document, the application and an error map for one load. init must run before
    ''' LoadFmXml, because every save method reads doc and writes errorList.
    ''' </summary>
    Public Class LoadFmRebarData
        '项目
        Public doc As Document = Nothing
        '应用
        Public app As Autodesk.Revit.ApplicationServices.Application = Nothing
        ''' <summary>
        ''' Maps an element key to a message for the user. Execute opens the error form only when
        ''' this is non-empty, so an empty map after a True return counts as success.
        ''' </summary>
        Public errorList As New Dictionary(Of String, String)
        Public Sub init(doc As Document, app As Autodesk.Revit.ApplicationServices.Application)
            Me.doc = doc
            Me.app = app

            ' A new map is created, so calling init again before a second load drops the errors
            ' from the earlier run.
            errorList = New Dictionary(Of String, String)
        End Sub

        ''' <summary>
        ''' Returns False only when the XML cannot be loaded. Otherwise it returns True even if
        ''' elements failed; those failures sit in errorList. The categories run in a fixed order:
        ''' grid settings, columns, walls, foundations, primary girders, secondary girders, then
        ''' slabs.
        ''' </summary>
        Public Function LoadFmXml(path As String) As Boolean
            Dim newBLine As New Collection
            Dim DocConfigClass As New ProjectXmlAndImge.docConfigLib

            Dim xmlDoc As System.Xml.XmlDocument = DocConfigClass.loadNewXml(path)
            If xmlDoc Is Nothing Then
                MsgBox("配筋更新信息，加载失败！", MsgBoxStyle.Information, "提示")
                Return False
            End If
            Dim rootElement As System.Xml.XmlElement = xmlDoc.DocumentElement
            ' The marquee stays open for the whole load. It is closed either in the grid-setting
            ' Catch or at the end of the method, and every later section catches its own errors so
            ' that the end is reached.
            BaseControlLib.Progress.MarqueeProgress.Start()
            BaseControlLib.Progress.MarqueeProgress.SetTipInfo("正在加载中。。。。")
            Dim gridBeamXmlList As System.Xml.XmlNodeList = rootElement.GetElementsByTagName("beam_gridbeam_setting")
            ' An error in grid beam settings closes the progress window and is passed on, while each
            ' later section has its own Try. In those sections a failing category is dropped
            ' silently and the rest still load.
            Try
                SavaGriderStteing(gridBeamXmlList)
            Catch
                BaseControlLib.Progress.MarqueeProgress.close()
                Throw
            End Try
            Try
                Dim RelationElementXmlList As System.Xml.XmlNodeList = rootElement.GetElementsByTagName("beam_column_points")
                SavePole(RelationElementXmlList)
            Catch ex As Exception

            End Try
            '-------------保存墙信息-----------
            Try
                Dim walllist As System.Xml.XmlNodeList = rootElement.GetElementsByTagName("beam_core_wall")
                SaveCoreWall(walllist)
            Catch ex As Exception

            End Try
            '-------------保存单独基础信息-----------
            Try
                Dim FoundLst As System.Xml.XmlNodeList = rootElement.GetElementsByTagName("beam_independent_foundation")
                SaveIndependentFoundation(FoundLst)
            Catch ex As Exception

            End Try
            '-------------加载主梁信息
            Try
                Dim girderLst As System.Xml.XmlNodeList = rootElement.GetElementsByTagName("teigj_ins_jlz_zl")
                ' The second argument names the per-span template tag, which differs for primary
                ' (zl) and secondary (cl) girders. This lets one SaveGirder serve both kinds.
                SaveGirder(girderLst, "teigj_ins_jlz_zl_hardrebar_template")
            Catch ex As Exception

            End Try
            '-------------加载次梁信息
            Try
                Dim secondBeamLst As System.Xml.XmlNodeList = rootElement.GetElementsByTagName("teigj_ins_jlz_cl")
                SaveGirder(secondBeamLst, "teigj_ins_jlz_cl_hardrebar_template")
            Catch ex As Exception

            End Try
            '-------------加载板信息
            Try
                Dim BoardList As System.Xml.XmlNodeList = rootElement.GetElementsByTagName("beam_slab")
                SaveBoard(BoardList)
            Catch ex As Exception

            End Try
            BaseControlLib.Progress.MarqueeProgress.close()
            Return True
        End Function
        Private Function isCanGetPubid(ByVal XmlNodeList As System.Xml.XmlNodeList, classType As String, Optional floorId As String = "") As Boolean
            For i As Integer = 0 To XmlNodeList.Count - 1
                Dim RelationElement As System.Xml.XmlElement = CType(XmlNodeList(i), System.Xml.XmlElement)
                If String.IsNullOrEmpty(floorId) Then
                    floorId = RelationElement.GetAttribute("FloorId")

                End If
                Dim revitId As String = RelationElement.GetAttribute("RevitId")
                If String.IsNullOrEmpty(floorId) OrElse String.IsNullOrEmpty(revitId) Then
                    Continue For
                End If
                Try
                    Dim pid As Integer = RebarEngine.SqlRebarData.GetPudid(CInt(revitId).ToString, CInt(floorId))
                    If classType.Equals("gangjinXzGroup") Then
                        Dim columnXmlList As System.Xml.XmlNodeList = RelationElement.GetElementsByTagName("column_xmllist")
                        If columnXmlList Is Nothing OrElse columnXmlList.Count = 0 Then
                            Continue For
                        End If
                        For Each itemElement As System.Xml.XmlElement In columnXmlList
                            Dim xml_pointlist As System.Xml.XmlNodeList = itemElement.GetElementsByTagName("xml_pointlist")
                            Dim mark As Boolean = isCanGetPubid(xml_pointlist, "", floorId)
                            If mark = False Then
                                Return False
                            End If

                        Next
                    End If

                Catch ex As Exception
                    Return False
                End Try
            Next
            Return True
        End Function
        ''' <summary>
        ''' Writes one named property column on the record identified by pid. Every category's
        ''' column updates go through here or through the same RebarEngine call.
        ''' </summary>
        Private Sub SaveNewValue(pid As Integer, column As String, value As String)
            RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(pid, column, value)

        End Sub
        ''' <summary>
        ''' 保存板信息
        ''' </summary>
        ''' <param name="xmlNodeList"></param>
        ''' <returns></returns>
        Private Function SaveBoard(ByVal xmlNodeList As System.Xml.XmlNodeList) As Boolean
            ' For each slab, the gjzs_gjinfo rows keyed by the slab's RevitId are deleted first,
            ' and then one row is inserted per boundary curve. Loading the same slab twice
            ' therefore replaces its rows instead of adding to them.
            If xmlNodeList.Count <= 0 Then
                Return True
            End If
            For i As Integer = 0 To xmlNodeList.Count - 1

                Dim RelationElement As System.Xml.XmlElement = CType(xmlNodeList(i), System.Xml.XmlElement)
                Dim txRevitId As String = RelationElement.GetAttribute("RevitId")
                Dim sql_gjinfo As String = "delete from gjzs_gjinfo where id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(txRevitId)
                g_db.ExecSQLPara(sql_gjinfo)
                ' Every stored coordinate is made relative to this origin. For example, with
                ' OriginX 100 and OriginY 50, a line from (130,50) to (130,80) is stored as
                ' "30,0,0;30,30,0".
                Dim sx As Double = CDbl(RelationElement.GetAttribute("OriginX"))
                Dim sy As Double = CDbl(RelationElement.GetAttribute("OriginY"))
                Dim origin As New XYZ(sx, sy, 0)
                Dim dataOri As New XYZ(sx, sy, 0)

                Dim pointlist As System.Xml.XmlNodeList = RelationElement.GetElementsByTagName("point_list")
                Dim CurveList As New List(Of Curve)
                Dim BoolCurve As Curve = Nothing
                ' Each point_list entry becomes a Line when CurveType is "Line" and an Arc
                ' otherwise. Revit's three-point Arc.Create takes its third argument as a point
                ' lying on the arc, so the Arc_Center values are used as that point. If Revit
                ' rejects the geometry, the exception leaves SaveBoard, and the remaining slabs
                ' are dropped by the caller's Catch.
                For Each pointItem As System.Xml.XmlElement In pointlist
                    Dim CurveType As String = pointItem.GetAttribute("CurveType")
                    Dim sx1 As Double = CDbl(pointItem.GetAttribute("Line2D_SX"))
                    Dim sy1 As Double = CDbl(pointItem.GetAttribute("Line2D_SY"))
                    Dim ex1 As Double = CDbl(pointItem.GetAttribute("Line2D_EX"))
                    Dim ey1 As Double = CDbl(pointItem.GetAttribute("Line2D_EY"))
                    Dim originData1 As New XYZ(sx1, sy1, 0)
                    Dim originData2 As New XYZ(ex1, ey1, 0)

                    If CurveType = "Line" Then

                        BoolCurve = Line.CreateBound(originData1, originData2)

                    Else
                        Dim Arc_Center_X As Double = CDbl(pointItem.GetAttribute("Arc_Center_X"))
                        Dim Arc_Center_Y As Double = CDbl(pointItem.GetAttribute("Arc_Center_Y"))
                        Dim arcpointxy As New XYZ(Arc_Center_X, Arc_Center_Y, 0)

                        BoolCurve = Arc.Create(originData1, originData2, arcpointxy)

                    End If

                    If BoolCurve IsNot Nothing Then
                        CurveList.Add(BoolCurve)

                    End If

                Next
                Dim strarc_start_end As String = ""
                Dim StrArc_center As String = ""
                Dim Strarc_radius As String = ""
                Dim strarc_middle_point As String = ""
                Dim str_curve_type As String = ""
                ' The literal "<Null>" is how this code marks an absent value. ReplaceSteadyValue
                ' and AddError also test for it.
                Dim str_curve_strleEnd As String = "<Null>"

                Dim DataSet1 As New DataSet
                For Each item As Curve In CurveList


                    If TypeOf item Is Arc Then
                        ' Evaluate with normalized parameter 0.5 gives the point halfway along the
                        ' arc, which is stored as arc_middle_point.
                        Dim dataItemmiddle As XYZ = item.Evaluate(0.5, True)

                        ' The end points are written as "x,y,0;x,y,0", each relative to the slab
                        ' origin. Z is always written as 0.
                        strarc_start_end = CStr(item.GetEndPoint(0).X - origin.X) & "," & CStr(item.GetEndPoint(0).Y - origin.Y) & "," & CStr(0) & ";" & CStr(item.GetEndPoint(1).X - origin.X) & "," & CStr(item.GetEndPoint(1).Y - origin.Y) & "," & CStr(0)
                        StrArc_center = CStr((CType(item, Arc)).Center.X - origin.X) & "," & CStr((CType(item, Arc)).Center.Y - origin.Y) & "," & CStr(0)

                        Strarc_radius = CStr((CType(item, Arc)).Radius)
                        strarc_middle_point = CStr(dataItemmiddle.X - origin.X) & "," & CStr(dataItemmiddle.Y - origin.Y) & "," & CStr(0)
                        str_curve_type = "Line"

                        Dim sqlArc As String = "insert into gjzs_gjinfo(arc_start_end,arc_center,arc_radius,arc_middle_point,curve_type,id,linestrend) values(?,?,?,?,?,?,?)"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(strarc_start_end)
                        g_db.SqlParameters.Add(StrArc_center)
                        g_db.SqlParameters.Add(Strarc_radius)
                        g_db.SqlParameters.Add(strarc_middle_point)
                        g_db.SqlParameters.Add(str_curve_type)
                        g_db.SqlParameters.Add(txRevitId)
                        g_db.SqlParameters.Add(str_curve_strleEnd)
                        g_db.ExecSQLPara(sqlArc, True, Nothing)
                    Else

                        strarc_start_end = CStr(item.GetEndPoint(0).X - origin.X) & "," & CStr(item.GetEndPoint(0).Y - origin.Y) & "," & CStr(0) & ";" & CStr(item.GetEndPoint(1).X - origin.X) & "," & CStr(item.GetEndPoint(1).Y - origin.Y) & "," & CStr(0)

                        ' Line rows fill the four arc-only fields with the "<Null>" marker, so
                        ' both kinds of row keep the same column layout.
                        StrArc_center = "<Null>"
                        Strarc_radius = "<Null>"
                        strarc_middle_point = "<Null>"
                        str_curve_type = "<Null>"

                        Dim sqlLine As String = "insert into gjzs_gjinfo(arc_start_end,arc_center,arc_radius,arc_middle_point,curve_type,id,linestrend) values(?,?,?,?,?,?,?)"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(strarc_start_end)
                        g_db.SqlParameters.Add(StrArc_center)
                        g_db.SqlParameters.Add(Strarc_radius)
                        g_db.SqlParameters.Add(strarc_middle_point)
                        g_db.SqlParameters.Add(str_curve_type)
                        g_db.SqlParameters.Add(txRevitId)
                        g_db.SqlParameters.Add(str_curve_strleEnd)
                        g_db.ExecSQLPara(sqlLine)
                    End If

                Next

            Next

            Return Nothing
        End Function
        Private Function SaveGirder(ByVal xmlNodeList As System.Xml.XmlNodeList, ByVal BeamRebars As String) As Boolean
            ' Works in two passes. The first pass goes through each girder: it resolves pid,
            ' writes the type key column and the add-on rebar columns, and groups per-span rebar
            ' data under a key made of span ids and steady ids. The second pass goes through each
            ' unique key: it writes Revit parameters inside transactions, collects neighbouring
            ' beams and updates the FK models.
            If xmlNodeList.Count() <= 0 Then
                Return True
            End If


            ' Keys look like "ksId-steadyRevitId", where both halves are comma-terminated id
            ' lists. For example, spans 101 and 102 with steady id 7 give "101,102,-7,". Only the
            ' first list stored under a given key is kept.
            Dim infoDic = New Dictionary(Of String, List(Of GirderBeamInfo))
            For i As Integer = 0 To xmlNodeList.Count - 1
                Dim txXmlList As System.Xml.XmlElement = CType(xmlNodeList(i), System.Xml.XmlElement)
                Dim limbID As String = txXmlList.GetAttribute("LimbNum")
                Dim floorId As String = txXmlList.GetAttribute("FloorId")
                Dim revitId As String = txXmlList.GetAttribute("RevitId")
                Try

                    ' A pid of 0 means there is no record, or the lookup failed and GetPubId has
                    ' already logged it, so the girder is skipped.
                    Dim pid As Integer = GetPubId(revitId, floorId, limbID, "gangjinXzGroup")
                    If pid = 0 Then
                        Continue For
                    End If
                    ' CInt throws on an empty or non-numeric RevitId. The Catch below logs that
                    ' failure for this girder and moves on to the next one.
                    Dim element = doc.GetElement((New ElementId(CInt(revitId))))
                    ' The element's parameter value selects which column receives Layint in
                    ' SetTypeKeyColumn.
                    Dim type = RevitLib.RevitDBOClass.GetPropertyValue(element, "跨号名称", doc)
                    Dim prefix_needcount_1 As String = txXmlList.GetAttribute("Layint")
                    SetTypeKeyColumn(pid, type, prefix_needcount_1)

                    '附加筋和腰筋
                    Dim gxfjjRebars As System.Xml.XmlNodeList = txXmlList.GetElementsByTagName("gxfjjRebars")
                    ' Exactly one gxfjjRebars child is required. With none or with several, the
                    ' whole girder is skipped, including its span templates further down.
                    If gxfjjRebars Is Nothing OrElse gxfjjRebars.Count <> 1 Then
                        Continue For
                    End If
                    Dim secondXMLEle As System.Xml.XmlElement = CType(gxfjjRebars(0), System.Xml.XmlElement)

                    Dim str_yj As String = secondXMLEle.GetAttribute("zjyjInfo")
                    Dim str_yxj As String = secondXMLEle.GetAttribute("yxjInfo")
                    Dim str_tkj As String = RemoveHoopPjBrackets(secondXMLEle.GetAttribute("tkjInfo"))
                    Dim str_limb As String = GetLimbIdByName(secondXMLEle.GetAttribute("limb"))
                    Dim yj As String = secondXMLEle.GetAttribute("yjkzbz")
                    ' SetLjjValue derives this value from yjkzbz and zhuljinfo, and it also serves
                    ' as the fallback for spans whose own value comes out blank.
                    Dim ljj As String = SetLjjValue(yj, secondXMLEle.GetAttribute("zhuljinfo"))
                    '附加筋col300
                    If Not (String.IsNullOrEmpty(str_yj) AndAlso
                         String.IsNullOrEmpty(str_yxj) AndAlso
                         String.IsNullOrEmpty(str_tkj) AndAlso
                         String.IsNullOrEmpty(str_limb) AndAlso String.IsNullOrEmpty(yj)) OrElse Not String.IsNullOrEmpty(ljj) Then
                        ' All six columns are written when any of the five fields, or the derived
                        ' ljj, is non-empty. Empty strings are passed along with the filled ones.
                        SaveNewValue(pid, "col_300", str_yj)
                        SaveNewValue(pid, "col_302", str_yxj)
                        SaveNewValue(pid, "col_299", str_tkj)
                        SaveNewValue(pid, "prefix_limb", str_limb)
                        SaveNewValue(pid, "col_303", yj)
                        SaveNewValue(pid, "ly", ljj)
                    End If


                    '_______________________________一层__________________________
                    Dim threeBeamRebars As System.Xml.XmlNodeList = txXmlList.GetElementsByTagName(BeamRebars)
                    ' A girder without the template tag adds nothing to infoDic, so it gets no
                    ' parameter or FK update in the second pass.
                    If threeBeamRebars.Count() = 0 Then
                        Continue For
                    End If
                    ' Each template element forms one group. Its girderBeamRebar children are the
                    ' spans, taken in document order.
                    For Each ItemElement As System.Xml.XmlElement In threeBeamRebars

                        Dim girderBeamXmlList As System.Xml.XmlNodeList = ItemElement.GetElementsByTagName("girderBeamRebar")
                        If girderBeamXmlList Is Nothing OrElse girderBeamXmlList.Count() = 0 Then
                            Continue For
                        End If
                        Dim ksId As String = ""
                        Dim steadyRevitId As String = ""
                        Dim girderList = New List(Of GirderBeamInfo)
                        For Each childItemElement As System.Xml.XmlElement In girderBeamXmlList
                            Dim girderBeamList As System.Xml.XmlNodeList = childItemElement.GetElementsByTagName("point_list")
                            If girderBeamList Is Nothing OrElse girderBeamList.Count() = 0 Then
                                Continue For
                            End If

                            Dim beamId As String = childItemElement.GetAttribute("RevitId")

                            Dim pid1 As Integer = GetPubId(beamId, floorId, limbID, "gangjinXzGroup")
                            Dim itemGridBeam As System.Xml.XmlElement = CType(girderBeamList(0), System.Xml.XmlElement)
                            ' Prefixing "," makes the test match whole ids only. With ksId "12,3,"
                            ' and beamId "2", the test string ",12,3," does not contain ",2,",
                            ' whereas a plain Contains of "2," would match inside "12,".
                            If Not ("," & ksId).Contains("," & beamId & ",") Then
                                ksId = ksId & beamId & ","
                            End If
                            Dim leftSteel As String = itemGridBeam.GetAttribute("LeftSteel")
                            Dim centerSteel As String = itemGridBeam.GetAttribute("CenterSteel")
                            Dim rightSteel As String = itemGridBeam.GetAttribute("RightSteel")
                            Dim bottomSteel As String = itemGridBeam.GetAttribute("BottomSteel")
                            Dim sideSteel As String = itemGridBeam.GetAttribute("SideSteel")
                            Dim ljj_1 As String = ""
                            ' When SideSteel is blank, the girder-level yjkzbz value decides Ljj
                            ' instead. If the result is still blank, the girder-level ljj is used.
                            If String.IsNullOrWhiteSpace(sideSteel) Then
                                ljj_1 = SetLjjValue(yj, itemGridBeam.GetAttribute("Ljj"))
                            Else
                                ljj_1 = SetLjjValue(sideSteel, itemGridBeam.GetAttribute("Ljj"))
                            End If

                            If String.IsNullOrWhiteSpace(ljj_1) Then
                                ljj_1 = ljj
                            End If
                            Dim hooppj As String = RemoveHoopPjBrackets(itemGridBeam.GetAttribute("Hooppj"))
                            Dim limb As String = GetLimbIdByName(itemGridBeam.GetAttribute("Limb"))
                            ' ReplaceSteadyValue turns "<Null>" into an empty string, and empty
                            ' steady values are not added to steadyRevitId.
                            Dim steady1 As String = ReplaceSteadyValue(itemGridBeam.GetAttribute("Steady1"))
                            Dim steady2 As String = ReplaceSteadyValue(itemGridBeam.GetAttribute("Steady2"))


                            If Not String.IsNullOrEmpty(steady1) AndAlso Not ("," & steadyRevitId).Contains("," & steady1 & ",") Then
                                steadyRevitId = steadyRevitId & steady1 & ","
                            End If
                            If Not String.IsNullOrEmpty(steady2) AndAlso Not ("," & steadyRevitId).Contains("," & steady2 & ",") Then
                                steadyRevitId = steadyRevitId & steady2 & ","
                            End If

                            ' In positional order, the sixth argument fills tieSteel with ljj_1,
                            ' and steady1 and steady2 fill leftEleId and rightEleId.
                            Dim girderinfo As New GirderBeamInfo(leftSteel, centerSteel, rightSteel, bottomSteel,
                                                                 sideSteel, ljj_1, hooppj, limb, steady1, steady2)
                            girderList.Add(girderinfo)

                        Next
                        ' Two template elements that produce the same span and steady lists
                        ' collapse into the first one stored.
                        Dim str_target_keystring As String = ksId & "-" & steadyRevitId
                        If infoDic.ContainsKey(str_target_keystring) Then
                            Continue For
                        End If
                        infoDic.Add(ksId & "-" & steadyRevitId, girderList)
                    Next

                Catch ex As Exception
                    ' Any failure while reading this girder is logged under "gangjinXzGroup".
                    ' Groups it already added to infoDic are kept.
                    AddError(limbID, floorId, revitId, "gangjinXzGroup", ex.Message)
                End Try
            Next

            ' Second pass. One transaction is opened per group, and the FK models are updated
            ' outside any transaction.
            For Each item As KeyValuePair(Of String, List(Of GirderBeamInfo)) In infoDic
                ' Index 0 holds the comma-terminated span list and index 1 the steady list built
                ' in the first pass.
                Dim strSteady As String() = item.Key.Split("-"c)
                Dim girderList As List(Of GirderBeamInfo) = item.Value
                Dim allKsId1 As String = strSteady(0)
                Dim allKsId2 As String = strSteady(1)
                Dim curGirderObj As Autodesk.Revit.DB.Element = Nothing
                Dim tx As Transaction
                tx = New Autodesk.Revit.DB.Transaction(doc, "更新钢筋")

                Try
                    tx.Start()
                    ' TrimEnd removes the final comma before splitting. Empty entries still occur
                    ' when the span list is empty, and they are skipped.
                    Dim idArr() As String = allKsId1.TrimEnd(","c).Split(","c)
                    For Each id As String In idArr
                        If String.IsNullOrEmpty(id) Then
                            Continue For
                        End If
                        Dim itemGridBeam As Element = doc.GetElement((New Autodesk.Revit.DB.ElementId(CInt(id))))
                        ' The first span element found is kept as curGirderObj. It is the element
                        ' from which GetGriderKsCol collects the span records below.
                        If curGirderObj Is Nothing Then
                            curGirderObj = itemGridBeam
                        End If
                        ' Every span element receives the full span list and the full steady list,
                        ' so any span can locate its siblings.
                        RevitLib.RevitDBOClass.SetPropertyValue(itemGridBeam, "跨号", allKsId1, doc)
                        RevitLib.RevitDBOClass.SetPropertyValue(itemGridBeam, "梁柱", allKsId2, doc)

                    Next
                    tx.Commit()
                Catch ex As Exception
                    ' RollBack is only valid while the transaction is still Started, which is why
                    ' the status is checked before calling it.
                    If tx.GetStatus() = TransactionStatus.Started Then tx.RollBack()
                    MsgBox("梁梁关系下生成钢筋关系，异常。")
                End Try

                Dim colItemGridBeamCollect As New Collection
                ' Fills colItemGridBeamCollect with NewGriderInfo entries whose leftObj and
                ' rightObj give the beams on each side.
                RebarFunc.RebarGriderClass.GetGriderKsCol(doc, app, curGirderObj, colItemGridBeamCollect)
                Dim newGridBeamIds1 As String = ""
                For index As Integer = 1 To colItemGridBeamCollect.Count
                    Dim ItemNewGridBeam As RebarFunc.NewGriderInfo = CType(colItemGridBeamCollect(index), RebarFunc.NewGriderInfo)
                    ' Neighbour ids that are not already in the steady list are appended with a
                    ' trailing comma. The same whole-id match as above is used.
                    If ItemNewGridBeam.leftObj IsNot Nothing AndAlso Not ("," & allKsId2).Contains("," & ItemNewGridBeam.leftObj.eleId.ToString & ",") Then
                        newGridBeamIds1 = newGridBeamIds1 & ItemNewGridBeam.leftObj.eleId.ToString & ","
                    End If
                    If ItemNewGridBeam.rightObj IsNot Nothing AndAlso Not ("," & allKsId2).Contains("," & ItemNewGridBeam.rightObj.eleId.ToString & ",") Then
                        newGridBeamIds1 = newGridBeamIds1 & ItemNewGridBeam.rightObj.eleId.ToString & ","
                    End If

                Next

                ' Runs only when new neighbours were found. It writes newGridBeamIds1 into the
                ' same parameter set earlier in this loop, replacing the steady list stored there.
                If Not String.IsNullOrWhiteSpace(newGridBeamIds1) Then
                    tx = New Autodesk.Revit.DB.Transaction(doc, "更新钢筋")
                    Try
                        tx.Start()

                        Dim idArr() As String = allKsId1.TrimEnd(","c).Split(","c)
                        For Each id As String In idArr
                            If String.IsNullOrEmpty(id) Then
                                Continue For
                            End If
                            Dim itemGridBeam As Element = doc.GetElement((New Autodesk.Revit.DB.ElementId(CInt(id))))
                            RevitLib.RevitDBOClass.SetPropertyValue(itemGridBeam, "梁柱", newGridBeamIds1, doc)
                        Next
                        tx.Commit()
                    Catch ex As Exception
                        If tx.GetStatus() = TransactionStatus.Started Then tx.RollBack()
                        MsgBox("梁梁关系下生成钢筋关系，异常。")
                    End Try
                End If

                ' FK models are paired with girderList by position: model i gets span i's rebar
                ' values. For example, with three models and two spans, the third model is updated
                ' without any values copied in.
                Dim addKeyCol As ArrayList = RebarFunc.GirderFKModelClass.GetGriderKsAdd(colItemGridBeamCollect)
                For index As Integer = 0 To addKeyCol.Count - 1
                    Dim fkModel As DataStructureLib.GirderFKModel = CType(addKeyCol(index), DataStructureLib.GirderFKModel)
                    If index < girderList.Count Then

                        Dim girderitem As GirderBeamInfo = girderList(index)
                        fkModel.Leftsteel = girderitem.leftSteel
                        fkModel.Centersteel = girderitem.centerSteel
                        fkModel.Rightsteel = girderitem.rightSteel
                        fkModel.Bottomsteel = girderitem.bottomSteel
                        fkModel.Sidesteel = girderitem.sideSteel
                        fkModel.Tiepiece = girderitem.tieSteel
                        fkModel.Hooppj = girderitem.hooppj
                        fkModel.LimbNum = girderitem.limbId
                    End If

                    ' UpdateFkData runs for every model, including models that had no matching
                    ' span.
                    RebarFunc.GirderFKModelClass.UpdateFkData(fkModel)
                Next

            Next
            Return Nothing
        End Function
        Private Function GetLimbIdByName(ByVal limbNum As String) As String

            RebarEngine.LimbBaseClass.GetGirderLimbId(limbNum)

            Return limbNum
        End Function
        ''' <summary>
        ''' A non-empty ljj is cleared when yj is empty, and an empty ljj gets the fixed default
        ''' text when yj is non-empty. So ("", "X") gives "", ("2B12", "") gives the default, and
        ''' ("2B12", "X") stays "X". Both arguments come from GetAttribute, which returns an empty
        ''' string rather than Nothing when an attribute is missing.
        ''' </summary>
        Private Function SetLjjValue(ByVal yj As String, ByVal ljj As String) As String
            If yj.Length = 0 AndAlso ljj.Length > 0 Then
                ljj = ""
            End If
            If String.IsNullOrEmpty(ljj) AndAlso yj.Length > 0 Then
                ljj = "上下平通长布置"
            End If
            Return ljj
        End Function
        ''' <summary>
        ''' 取Key。值为&lt;Null&gt;时返回空。
        ''' </summary>
        ''' <param name="steadyId">调整后ID</param>
        ''' <returns></returns>
        Private Function ReplaceSteadyValue(ByVal steadyId As String) As String
            ' Both Nothing and empty become "", which guarantees that the Equals call below has a
            ' non-null target.
            If String.IsNullOrEmpty(steadyId) Then
                steadyId = ""
            End If
            If steadyId.Equals("<Null>") Then
                steadyId = ""
            End If
            Return steadyId
        End Function
        ''' <summary>
        ''' 梁筋为上下筋。输入样式 4B20+4B22(20)。抛弃括号内容|2B20(6-1)通长
        ''' </summary>
        ''' <param name="hoopPj">梁筋信息</param>
        ''' <returns></returns>
        Private Function RemoveHoopPjBrackets(ByVal hoopPj As String) As String
            ' Everything from the first "(" onward is dropped, including any text after the
            ' closing bracket. For example, "A(1)B" becomes "A". Input without a bracket is
            ' returned unchanged.
            If Not hoopPj.Contains("(") Then
                Return hoopPj
            End If
            Dim findIndex As Integer = hoopPj.IndexOf("(")
            Return hoopPj.Substring(0, findIndex)
        End Function
        ''' <summary>
        ''' 保存单独基础信息-----------
        ''' </summary>
        ''' <param name="xmlNodeList"></param>
        ''' <returns></returns>
        Private Function SaveIndependentFoundation(ByVal xmlNodeList As System.Xml.XmlNodeList) As Boolean
            ' For each foundation, resolves pid under "gangjinBaseSingle", writes the type key
            ' column, then writes four trimmed attributes to col_348 through col_351.
            If xmlNodeList.Count() <= 0 Then
                Return True
            End If

            For Index As Integer = 0 To xmlNodeList.Count - 1
                Dim FoundationElement As System.Xml.XmlElement = CType(xmlNodeList(Index), System.Xml.XmlElement)
                Dim limbID As String = FoundationElement.GetAttribute("LimbNum")
                Dim floorId As String = FoundationElement.GetAttribute("FloorId")
                Dim revitId As String = FoundationElement.GetAttribute("RevitId")
                Try
                    Dim pid As Integer = GetPubId(revitId, floorId, limbID, "gangjinBaseSingle")
                    If pid = 0 Then
                        Continue For
                    End If
                    Dim element = doc.GetElement((New Autodesk.Revit.DB.ElementId(CInt(revitId))))
                    Dim type = RevitLib.RevitDBOClass.GetPropertyValue(element, "跨号名称", doc)
                    Dim prefix_needcount_1 As String = FoundationElement.GetAttribute("Layint")
                    SetTypeKeyColumn(pid, type, prefix_needcount_1)

                    ' Trim(" "c) strips spaces only, so tabs or line breaks in the attribute
                    ' remain.
                    Dim DJC_ As String = FoundationElement.GetAttribute("DJC_").Trim(" "c)
                    Dim DJK_ As String = FoundationElement.GetAttribute("DJK_").Trim(" "c)
                    Dim GG_ As String = FoundationElement.GetAttribute("GG_").Trim(" "c)
                    Dim QJ_ As String = FoundationElement.GetAttribute("QJ_").Trim(" "c)
                    ' If all four values are empty, nothing is written. Otherwise all four are
                    ' written, empty ones included.
                    If String.IsNullOrEmpty(DJC_) AndAlso
                        String.IsNullOrEmpty(DJK_) AndAlso
                        String.IsNullOrEmpty(GG_) AndAlso
                        String.IsNullOrEmpty(QJ_) Then
                        Continue For

                    End If

                    SaveNewValue(pid, "col_348", DJC_)
                    SaveNewValue(pid, "col_349", DJK_)
                    SaveNewValue(pid, "col_350", GG_)
                    SaveNewValue(pid, "col_351", QJ_)

                Catch ex As Exception
                    AddError(limbID, floorId, revitId, "gangjinBaseSingle", ex.Message)
                End Try
            Next
            Return Nothing
        End Function
        ''' <summary>
        '''  保存墙信息-----------
        ''' </summary>
        ''' <param name="xmlNodeList"></param>
        ''' <returns></returns>
        Private Function SaveCoreWall(ByVal xmlNodeList As System.Xml.XmlNodeList) As Boolean
            ' Same shape as the foundation loader, with "coreWall" as the type. Unlike the other
            ' categories, it makes no SetTypeKeyColumn call.
            If xmlNodeList.Count() <= 0 Then
                Return True
            End If

            For Index As Integer = 0 To xmlNodeList.Count - 1
                Dim coreElement As System.Xml.XmlElement = CType(xmlNodeList(Index), System.Xml.XmlElement)
                Dim limbID As String = coreElement.GetAttribute("LimbNum")
                Dim floorId As String = coreElement.GetAttribute("FloorId")
                Dim revitId As String = coreElement.GetAttribute("RevitId")
                Try
                    Dim pid As Integer = GetPubId(revitId, floorId, limbID, "coreWall")
                    If pid = 0 Then
                        Continue For
                    End If
                    Dim WORD_NAME As String = coreElement.GetAttribute("WORD_NAME").Trim(" "c)
                    Dim WORD_A As String = coreElement.GetAttribute("WORD_A").Trim(" "c)
                    Dim WORD_B As String = coreElement.GetAttribute("WORD_B").Trim(" "c)
                    ' Only when all three fields are empty is the wall skipped, so a wall that has
                    ' only WORD_B still has its WORD_NAME and WORD_A columns written as empty.
                    If String.IsNullOrEmpty(WORD_NAME) AndAlso
                        String.IsNullOrEmpty(WORD_A) AndAlso
                        String.IsNullOrEmpty(WORD_B) Then
                        Continue For
                    End If


                    SaveNewValue(pid, "WORD_NAME", WORD_NAME)
                    SaveNewValue(pid, "WORD_A", WORD_A)
                    SaveNewValue(pid, "WORD_B", WORD_B)

                Catch ex As Exception
                    AddError(limbID, floorId, revitId, "coreWall", ex.Message)
                End Try
            Next

            Return Nothing

        End Function
        Private Sub SavaGriderStteing(ByVal xmlNodeList As System.Xml.XmlNodeList)
            ' For each setting element, the RevitIds of its nested beam_beamsetting elements are
            ' joined into a comma list without a trailing comma, for example "5,9". That list is
            ' stored in shkguid of the row whose sz_id equals the element's own RevitId. With no
            ' nested elements, an empty string is stored.
            For Each BeamRelationElement As System.Xml.XmlElement In xmlNodeList
                Dim revitId As String = BeamRelationElement.GetAttribute("RevitId")
                Dim shuKuaiPid As String = ""
                ' GetElementsByTagName searches all descendants, so settings nested at any depth
                ' are included.
                For Each BeamseatelementEle As System.Xml.XmlElement In BeamRelationElement.GetElementsByTagName("beam_beamsetting")
                    shuKuaiPid = shuKuaiPid & BeamseatelementEle.GetAttribute("RevitId") & ","
                Next
                shuKuaiPid = shuKuaiPid.TrimEnd(","c)

                Dim update_comm As String = "update teigj_ins_jlz_sz set shkguid=? where sz_id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(shuKuaiPid)
                g_db.SqlParameters.Add(revitId)
                ' There is no Try here, so a database error goes back to LoadFmXml, which closes
                ' the progress window and rethrows.
                g_db.ExecSQLPara(update_comm)
            Next


        End Sub
        Private Sub SavePole(ByVal xmlNodeList As System.Xml.XmlNodeList)
            ' For each column, resolves pid under "jianmianXzGroup", writes the type key, rebuilds
            ' the section outline, then replaces the edited (isedit = 1) limb and hoop rows with
            ' data generated from the XML.
            If xmlNodeList.Count() <= 0 Then
                Return
            End If
            Dim jmxzList As New Collection
            Dim txXmlList As New Collection
            Dim RemoveErrorList As New Collection

            For Index As Integer = 0 To xmlNodeList.Count - 1
                Dim RelationElement As System.Xml.XmlElement = CType(xmlNodeList(Index), System.Xml.XmlElement)

                Dim limbID As String = RelationElement.GetAttribute("LimbNum")
                Dim floorId As String = RelationElement.GetAttribute("FloorId")
                Dim revitId As String = RelationElement.GetAttribute("RevitId")
                Try

                    Dim pid As Integer = GetPubId(revitId, floorId, limbID, "jianmianXzGroup")
                    If pid = 0 Then
                        Continue For
                    End If

                    ' When no column_xmllist exists, Item(0) is Nothing and the next line throws.
                    ' The outer Catch then logs the column through AddError1.
                    Dim columnXmlEle As System.Xml.XmlElement = CType(RelationElement.GetElementsByTagName("column_xmllist").Item(0), System.Xml.XmlElement)
                    Dim columnPointList As System.Xml.XmlNodeList = columnXmlEle.GetElementsByTagName("xml_pointlist")
                    If columnPointList Is Nothing OrElse columnPointList.Count = 0 Then
                        Continue For
                    End If

                    Dim element = doc.GetElement((New Autodesk.Revit.DB.ElementId(CInt(revitId))))
                    Dim type = RevitLib.RevitDBOClass.GetPropertyValue(element, "跨号名称", doc)
                    Dim prefix_needcount_1 As String = RelationElement.GetAttribute("prefix_needcount_1")
                    SetTypeKeyColumn(pid, type, prefix_needcount_1)

                    ' The cast throws when the element is not a FamilySymbol, and that failure is
                    ' logged by the outer Catch like any other.
                    Dim famliySign1 As FamilySymbol = CType(element, FamilySymbol)
                    Dim graphycs1 As CadLib.GraphicsBlock = Nothing

                    Dim Graphics2D As CadLib.GraphicsBlock = Nothing
                    Graphics2DLib.Graphics2D.GetGraphy(doc, app, famliySign1, Graphics2D)
                    Dim columnPointList1 As System.Xml.XmlNodeList = columnXmlEle.GetElementsByTagName("xml_pointlist")

                    ' If no outline comes back, the column is skipped before any of its existing
                    ' detail rows are deleted.
                    graphycs1 = ConstructJMXZ(columnPointList1)
                    If graphycs1 Is Nothing Then
                        Continue For
                    End If

                    ' Deletes the existing isedit = 1 rows from both detail tables, covering ishxg
                    ' values 0 and 1 in the main table, so that the rows generated below replace
                    ' them.
                    Deletegj_ins_gjzs_cjinfo(pid, 1)
                    Deletegj_ins_gjzs_gjinfo(pid, 0, 1)
                    Deletegj_ins_gjzs_gjinfo(pid, 1, 1)

                    Dim str_hoop_id As String = columnXmlEle.GetAttribute("at_hoop_id")

                    Try
                        Dim limbroot As Dictionary(Of Integer, String) = Nothing
                        Dim limbModel As New RebarFunc.LimbGraphClass
                        limbModel.init(20.0)

                        ' LoadFmPoleLimb, LoadFmGj and SaveFmLimb run in this order. limbroot and
                        ' gjDic from the earlier calls feed SaveFmLimb, and limbCjCol feeds
                        ' SaveFmHoop.
                        limbModel.LoadFmPoleLimb(columnXmlEle, graphycs1, Graphics2D, 1, limbroot)

                        Dim gjDic As Dictionary(Of Integer, Collection) = limbModel.LoadFmGj(columnXmlEle)
                        Dim limbCjCol As Collection = Nothing
                        limbModel.SaveFmLimb(pid, limbroot, gjDic, limbCjCol)
                        RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(pid, "col_2", "梁自己陌生化")
                        ' When a hoop id is present, col_9 gets that id and the hoop is saved from
                        ' the gjDic entry for key 1, falling back to key 0. Otherwise col_9 gets
                        ' the fixed no-hoop text.
                        If Not String.IsNullOrEmpty(str_hoop_id) Then
                            RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(pid, "col_9", str_hoop_id)
                            Dim linecolCol As Collection = Nothing
                            ' TryGetValue sets linecolCol to Nothing when the key is missing, and
                            ' that is what triggers the fallback to key 0.
                            gjDic.TryGetValue(1, linecolCol)
                            If linecolCol Is Nothing Then
                                gjDic.TryGetValue(0, linecolCol)
                            End If
                            limbModel.SaveFmHoop(pid, 1, linecolCol, limbCjCol, str_hoop_id)
                        Else
                            RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(pid, "col_9", "无筛筋")

                        End If

                    Catch ex As Exception

                        ' Repeats the deletions made before generation, so a column that fails
                        ' part-way is left with none of its isedit = 1 rows rather than a partial
                        ' set.
                        Deletegj_ins_gjzs_cjinfo(pid, 1)
                        Deletegj_ins_gjzs_gjinfo(pid, 0, 1)
                        Deletegj_ins_gjzs_gjinfo(pid, 1, 1)

                        AddError1(limbID, floorId, revitId, "缓存异常，请使用图层修筛筋重新生成。")
                    End Try
                Catch ex As Exception
                    ' Errors raised before generation, such as a bad id, a missing child or a
                    ' failed cast, are logged with the exception text.
                    AddError1(limbID, floorId, revitId, ex.Message)
                End Try
            Next

        End Sub
        ''' <summary>
        ''' 相邻肢连接处出现矩形
        ''' </summary>
        ''' <param name="txXmlList"></param>
        ''' <returns></returns>
        Public Function ConstructJMXZ(ByVal txXmlList As System.Xml.XmlNodeList) As CadLib.GraphicsBlock
            ' Builds one composite graphic from the xml_pointlist entries. CurveType 1 gives a
            ' line segment. Any other value gives an arc fitted through the start point, the end
            ' point and the Arc_Center point by ThreeEnsureCircle, and entries it cannot fit are
            ' skipped.
            Dim graphylist() As CadLib.GraphicsBlock = Nothing
            For i As Integer = 0 To txXmlList.Count - 1
                Dim ItemElement As System.Xml.XmlElement = CType(txXmlList.Item(i), System.Xml.XmlElement)
                ' Here CurveType is read as an integer, unlike SaveBoard's "Line" string test.
                ' CInt throws on a non-numeric value.
                Dim curve_type As Integer = CInt(ItemElement.GetAttribute("CurveType"))
                Dim sx As Double = CDbl(ItemElement.GetAttribute("Line2D_SX"))
                Dim sy As Double = CDbl(ItemElement.GetAttribute("Line2D_SY"))

                Dim ex As Double = CDbl(ItemElement.GetAttribute("Line2D_EX"))
                Dim ey As Double = CDbl(ItemElement.GetAttribute("Line2D_EY"))
                Dim startpoint1 As New CadLib.PointDouble(sx, sy)
                Dim endpoint1 As New CadLib.PointDouble(ex, ey)

                Dim cjgraphy As CadLib.GraphicsBlock = Nothing
                If curve_type = 1 Then
                    cjgraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(startpoint1, endpoint1)
                Else
                    Dim arc_center_x As Double = CDbl(ItemElement.GetAttribute("Arc_Center_X"))
                    Dim arc_center_y As Double = CDbl(ItemElement.GetAttribute("Arc_Center_Y"))

                    Dim arc_center As New CadLib.PointDouble(arc_center_x, arc_center_y)


                    Dim centerpoint1 As New CadLib.PointDouble
                    Dim Radius1 As Double = 0.0
                    Dim startAngle1 As Double = 0.0
                    Dim endAnle1 As Double = 0.0
                    Dim mark As Boolean = GraphicsMathLib.ComponentMath.ThreeEnsureCircle(startpoint1, endpoint1, arc_center, centerpoint1, Radius1, startAngle1, endAnle1)
                    If mark = False Then
                        Continue For
                    End If

                    cjgraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(centerpoint1, Radius1, startAngle1, endAnle1)

                End If
                ' The array grows by one slot per accepted curve. ReDim (0) creates the first
                ' slot, and ReDim Preserve with the current Length adds one slot while keeping
                ' existing entries. A length of 2 becomes 3, and the new curve goes into index 2.
                If graphylist Is Nothing Then
                    ReDim graphylist(0)
                Else
                    ReDim Preserve graphylist(graphylist.Length)
                End If
                graphylist(graphylist.Length - 1) = cjgraphy
            Next

            ' The pieces are combined in point-list order, and the extended result is returned to
            ' SavePole as the section outline.
            Dim graphy As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(graphylist)
            GraphicsMathLib.LayerObjectClass.GetExtenGraphy(graphy, 0, graphy)

            Return graphy
        End Function
        Private Sub SetTypeKeyColumn(pid As Integer, className As String, value As String)
            ' A blank value writes nothing, so an element without Layint or prefix_needcount_1
            ' keeps its current column.
            If String.IsNullOrWhiteSpace(value) Then
                Return
            End If
            Dim column As String = ""
            ' The element's class name picks the target column, with three names sharing "ly". For
            ' example, className "箍筋排距" with value "100" stores "100" in blc. A name that matches
            ' no case leaves column empty, and nothing is written.
            Select Case className
                Case "纵筋"
                    column = "col_2"

                Case "箍筋",
                    "留筋",
                    "拉筋"
                    column = "ly"
                Case "箍筋排距"
                    column = "blc"
                Case "数量式箍筋"
                    column = "prefix_needcount_2"

            End Select
            If Not String.IsNullOrWhiteSpace(column) Then
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(pid, column, value)
            End If
        End Sub
        ''' <summary>
        ''' 获取pubid
        ''' </summary>
        ''' <param name="revitId">跨号ID</param>
        ''' <param name="floorId">楼层ID</param>
        ''' <param name="name">梁或柱的名称</param>
        ''' <param name="type">梁或柱指类型。如果异常时填入错误信息展示使用。写入钢筋模型时不展示该错误信息</param>
        ''' <returns></returns>
        Private Function GetPubId(ByVal revitId As String, ByVal floorId As String, ByVal name As String, type As String) As Integer
            ' Both ids pass through CInt, so "0012" is looked up as "12". On any failure, the
            ' error is logged and the function falls through to Integer's default of 0, which
            ' every caller treats as "skip this element".
            Try
                Dim pid As Integer = RebarEngine.SqlRebarData.GetPudid(CInt(revitId).ToString, CInt(floorId))
                Return pid
            Catch ex As Exception
                AddError(name, floorId, revitId, type, ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Error keys take the form name-revitId-floorName, and an unresolved floor leaves the
        ''' floor part empty. A second error for the same name, id and floor replaces the earlier
        ''' entry.
        ''' </summary>
        Private Sub AddError(name As String, floorId As String, revitId As String, type As String, exMessage As String)
            Dim levelKey As String = ""
            ' A missing or "<Null>" floor id is reported as an empty property field, without
            ' trying to resolve the floor.
            If String.IsNullOrEmpty(floorId) OrElse floorId.Equals("<Null>") Then
                errorList(name & "-" & revitId & "-") = type & "属性字段为空，生成不完成。"
            Else

                Dim floorName As String = ""
                Try
                    ' The floor id must parse as an integer and name an element in doc. If the
                    ' parse fails or GetElement gives Nothing, a different message is recorded
                    ' under the floor-less key instead.
                    floorName = doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(floorId))).Name
                Catch ex As Exception
                    errorList(name & "-" & revitId & "-") = "楼层ID找不到。需重新上传。"
                    Return
                End Try

                If String.IsNullOrEmpty(revitId) OrElse revitId.Equals("<Null>") Then
                    errorList(name & "-" & revitId & "-" & floorName) = type & "属性名称字段为空，生成不完成。"
                Else
                    ' An empty exception message is replaced with a generic type-specific text, so
                    ' the form never shows a blank entry.
                    If String.IsNullOrEmpty(exMessage) Then
                        exMessage = type & "-生成失败，请使用图层功能重新生成。"
                    End If
                    errorList(name & "-" & revitId & "-" & floorName) = exMessage
                End If

            End If
        End Sub
        ''' <summary>
        ''' Requires floorId to parse as an integer that names an element in doc. Otherwise the
        ''' conversion or the Name lookup throws to the caller, because nothing here catches it.
        ''' </summary>
        Private Sub AddError1(name As String, floorId As String, revitId As String, explain As String)
            Dim floorname As String = doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(floorId))).Name
            errorList(name & "-" & revitId & "-" & floorname) = explain
        End Sub
        '保存高级筋主表
        Public Sub Savegj_ins_gjzs_gjinfo(pid As Integer, gjxh As String, info As String, ishxg As String, isedit As Integer)
            Dim sql As String = ""
            sql = "INSERT INTO gj_ins_gjzs_gjinfo(pid,gjxh,info,ishxg,isEdit) VALUES({0},'{1}','{2}','{3}',{4})"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(gjxh)
            g_db.SqlParameters.Add(info)
            g_db.SqlParameters.Add(ishxg)
            g_db.SqlParameters.Add(isedit)
            g_db.ExecSQLPara(sql)
        End Sub
        '保存高级筋从表
        Private Sub Savegj_ins_gjzs_cjinfo(pid As Integer, id As Integer, linexh As String, dfb As Double, info As String, isjj As Integer, isedit As Integer, linexh1 As String, dfb1 As Double, ratio As Double)
            Dim sql As String = "INSERT INTO gj_ins_gjzs_cjinfo(pid, id, linexh,dfb, Info,isjj, isEdit,linexh1,dfb1,ratio) VALUES({0},{1},'{2}',{3},'{4}',{5},{6},'{7}',{8},{9})"

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(id)
            g_db.SqlParameters.Add(linexh)
            g_db.SqlParameters.Add(dfb)
            g_db.SqlParameters.Add(info)
            g_db.SqlParameters.Add(isjj)
            g_db.SqlParameters.Add(isedit)
            g_db.SqlParameters.Add(linexh1)
            g_db.SqlParameters.Add(dfb1)
            g_db.SqlParameters.Add(ratio)
            g_db.ExecSQLPara(sql)
        End Sub
        ''' <summary>
        ''' Removes the detail rows for one pid that carry the given isedit flag. SavePole always
        ''' passes 1.
        ''' </summary>
        Private Sub Deletegj_ins_gjzs_cjinfo(pid As Integer, isedit As Integer)
            Dim sql As String = "DELETE FROM GJ_INS_GJZS_CJINFO WHERE PID=? AND ISEDIT=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(isedit)
            g_db.ExecSQLPara(sql)
        End Sub
        ''' <summary>
        ''' Same as the cjinfo delete but also filtered by ishxg. SavePole calls it once with ishxg
        ''' 0 and once with ishxg 1.
        ''' </summary>
        Private Sub Deletegj_ins_gjzs_gjinfo(pid As Integer, ishxg As Integer, isedit As Integer)
            Dim sql As String = "DELETE FROM GJ_INS_GJZS_GJINFO WHERE PID=? AND ISHXG=? AND ISEDIT=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(ishxg)
            g_db.SqlParameters.Add(isedit)
            g_db.ExecSQLPara(sql)
        End Sub
        ''' <summary>
        ''' Read-only rebar strings for one span, filled in the first pass of SaveGirder and copied
        ''' by position onto FK models in the second pass.
        ''' </summary>
        Private Class GirderBeamInfo
            Public ReadOnly leftSteel As String = ""
            Public ReadOnly centerSteel As String = ""
            Public ReadOnly rightSteel As String = ""
            Public ReadOnly bottomSteel As String = ""
            Public ReadOnly sideSteel As String = ""
            Public ReadOnly tieSteel As String = ""
            Public ReadOnly hooppj As String = ""
            Public ReadOnly limbId As String = ""
            Public ReadOnly leftEleId As String = ""
            Public ReadOnly rightEleId As String = ""
            Public Sub New(ByVal leftSteel As String, ByVal centerSteel As String, ByVal rightSteel As String,
                          ByVal bottomSteel As String, ByVal sideSteel As String, ByVal tieSteel As String,
                          ByVal hooppj As String, ByVal limbId As String, leftEleId As String, rightEleId As String)
                Me.leftSteel = leftSteel
                Me.centerSteel = centerSteel
                Me.rightSteel = rightSteel
                Me.bottomSteel = bottomSteel
                Me.sideSteel = sideSteel
                Me.tieSteel = tieSteel
                Me.hooppj = hooppj
                Me.limbId = limbId
                Me.leftEleId = leftEleId
                Me.rightEleId = rightEleId
            End Sub
            ''' <summary>
            ''' Leaves every field at "".
            ''' </summary>
            Public Sub New()

            End Sub
        End Class
        Public Class CJinfo
            Public pid As Integer = 0
            Public id As Integer = 0
            Public linexh As String = ""
            Public dfb As Double = 0
            Public info As String = ""
            Public isjj As Integer = 0
            Public isEdit As Integer = 1
            Public linexh1 As String = ""
            Public dfb1 As Double = 0
            Public ratio As Double = 1

            Public Sub New()

            End Sub
            Public Sub New(pid As Integer, id As Integer, linexh As String, dfb As Double, info As String, isjj As Integer, isedit As Integer, linexh1 As String, dfb1 As Double, ratio As Double)
                Me.pid = pid
                Me.id = id
                Me.linexh = linexh
                Me.dfb = dfb
                Me.info = info
                Me.isjj = isjj
                Me.isEdit = isedit
                Me.linexh1 = linexh1
                Me.dfb1 = dfb1
                Me.ratio = ratio
            End Sub
        End Class

    End Class


    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' When LockClass.WELSAVIOLockClass.GJCheckDog returns False, the command fails before
        ' reading the document.
        If LockClass.WELSAVIOLockClass.GJCheckDog() = False Then
            Return Result.Failed
        End If
        doc = commandData.Application.ActiveUIDocument.Document
        app = commandData.Application.Application
        ' The package is expected beside the project file under the project's name plus
        ' "Config.fm". For example, "A.rvt" in a folder gives "AConfig.fm" in that folder.
        Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(doc.PathName)
        Dim dirName As String = System.IO.Path.GetDirectoryName(doc.PathName)
        Dim xmlPath As String = dirName & "\" & fileName & "Config.fm"

        If isExitFile(xmlPath) = False Then
            MsgBox("加载数据失败。", MsgBoxStyle.Information, "提示")
            Return Result.Failed
        End If
        ' An empty result means the package has no RebarConfig.xml entry.
        Dim newXmlPath As String = GetNewRebarXml(xmlPath)
        If String.IsNullOrEmpty(newXmlPath) OrElse isExitFile(xmlPath) = False Then
            MsgBox("加载数据失败。", MsgBoxStyle.Information, "提示")
            Return Result.Failed
        End If
        ' Answering No skips loading, but the extracted XML is still deleted below.
        If MsgBox("信息查看。执行" & ChrW(&H201C) & "是" & ChrW(&H201D) & "执行缓存更新操作，点击" & ChrW(&H201C) & "否" & ChrW(&H201D) & "不执行", MsgBoxStyle.YesNo, "缓存更新提示") = MsgBoxResult.Yes Then

            Dim Command As New LoadFmRebarData
            Command.init(doc, app)

            ' The result is reported only after a True return, because a False return has already
            ' shown its own message.
            If Command.LoadFmXml(newXmlPath) Then
                If Command.errorList.Count > 0 Then
                    Dim errorForm As New LoadFmErrorForm
                    errorForm.listError = Command.errorList
                    errorForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
                    ' The error form is modeless and owned by the window whose handle is stored in
                    ' Func.PubModule.pub_handle. It receives the errorList dictionary directly.
                    errorForm.Show(System.Windows.Forms.Control.FromHandle(Func.PubModule.pub_handle))
                Else
                    MsgBox("缓存更新成功。", MsgBoxStyle.Information, "提示")
                End If
            End If
        End If
        ' Reached on every path that gets past extraction, so the temporary XML does not remain
        ' beside the project.
        DeleteFile(newXmlPath)
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Extracts the RebarConfig.xml entry to the same path with ".fm" replaced by ".xml", for
    ''' example "AConfig.fm" to "AConfig.xml", overwriting any existing file. Returns Nothing when
    ''' the package or the entry is missing.
    ''' </summary>
    Public Function GetNewRebarXml(fileName As String) As String
        If System.IO.File.Exists(fileName) = False Then
            Return Nothing
        End If
        Dim newFileName As String = fileName.Replace(".fm", ".xml")
        ' ZipFile.Open throws when the package is not a valid zip archive, and that exception
        ' reaches Execute.
        Using archive As ZipArchive = ZipFile.Open(fileName, ZipArchiveMode.Read)
            Dim xmlEntry As ZipArchiveEntry = archive.GetEntry("RebarConfig.xml")
            If xmlEntry Is Nothing Then
                Return Nothing
            End If
            xmlEntry.ExtractToFile(newFileName, True)
        End Using
        Return newFileName
    End Function

    ''' <summary>
    ''' Failures while deleting are ignored, so cleanup never changes the command's result.
    ''' </summary>
    Private Sub DeleteFile(ByVal xmlPath As String)
        Try
            If isExitFile(xmlPath) Then
                File.Delete(xmlPath)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Function isExitFile(ByVal path As String) As Boolean
        If System.IO.File.Exists(path) = True Then
            Return True
        End If
        Return False
    End Function
End Class
