' Copies GJTY records from the temporary database `temp_db` into the CxTool store, and merges span
' and rebar settings onto Revit elements the user picks. The table copiers chain through id maps.
' CopyGJTYDataPx returns a map from old to new Px ids. CopyGJTYSteelProperty takes that map plus a
' range-view map and returns a map from old to new steel ids. CopyGJTYCJ takes both maps, so the
' three must run in that order. The merge path starts at the button, runs DoEventOfSelectEleMerge
' through RevitCommandManager, gathers element ids from the pick, and hands them to
' CopyGirderSpanSetting and CopyRebarInfo according to two check boxes.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLib
Imports BaseControlLib.Progress
Imports SqlDbOperating
Imports RebarFunc
Imports RebarEngine

Partial Public Class RebarInfoCopy
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts one cjinfo1 record per GJTY_CJ row, rewriting its type and steel id through the maps
    ''' built by the other two copiers.
    ''' </summary>
    Private Sub CopyGJTYCJ(pxIdMappingDic As Dictionary(Of String, String), steelIdMappingDic As Dictionary(Of String, String))
        Dim sql As String = "SELECT * FROM GJTY_CJ"
        Dim ds As DataSet = Nothing
        temp_db.SqlParameters.Clear()
        temp_db.QueryInterfacePara(sql, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count <> 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim cj_sjtz_id As Integer = CInt(dr("cj_sjtz_id").ToString())
                Dim ftmc As String = dr("ftmc").ToString()
                Dim bfzj As String = dr("bfzj").ToString()
                Dim isSdsf As String = dr("isSdsf").ToString()
                Dim xgjz As String = dr("xgjz").ToString()
                Dim bfcd As String = dr("bfcd").ToString()
                Dim color As String = dr("color").ToString()
                Dim kz As String = dr("kz").ToString()
                Dim ActualSteel_Id As String = dr("ActualSteel_Id").ToString()
                Dim cj_type As Integer = CInt(dr("cj_type").ToString())
                Dim cad_layername As String = dr("cad_layername").ToString()
                Dim rangeView As String = dr("RangeView").ToString()
                Dim bz As String = dr("bz").ToString()
                Dim newPxId As Integer

                ' Rows whose cj_type has no new Px id are dropped rather than inserted with a
                ' stale id.
                If pxIdMappingDic.ContainsKey(CStr(cj_type)) Then
                    newPxId = CInt(pxIdMappingDic(CStr(cj_type)))
                Else
                    Continue For
                End If
                Dim steelIdD As String = ""
                ' A blank or unmapped steel id is carried over unchanged, so rows that point at no
                ' copied steel keep their old value.
                If Not String.IsNullOrWhiteSpace(ActualSteel_Id) AndAlso steelIdMappingDic.ContainsKey(ActualSteel_Id) Then
                    steelIdD = steelIdMappingDic(ActualSteel_Id).ToString
                Else
                    steelIdD = ActualSteel_Id
                End If
                ' CDbl and CInt throw on blank or non-numeric text, which ends the loop with the
                ' earlier rows already inserted.
                RebarEngine.CxToolDBClass.Insert_CxTool_cjinfo1(cj_sjtz_id, steelIdD, newPxId, ftmc, CDbl(bfzj), CInt(isSdsf), xgjz, CDbl(bfcd), CDbl(color), CInt(kz), CInt(bz))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Inserts one steel-property record per GJTY_SteelProperty row and returns a map from each
    ''' row's old cj_sjtz_id to its new steel id, as text, for CopyGJTYCJ.
    ''' </summary>
    Private Function CopyGJTYSteelProperty(pxIdMappingDic As Dictionary(Of String, String), rangeViewMappingDic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim sql As String = "SELECT * FROM GJTY_SteelProperty"
        Dim ds As DataSet = Nothing
        temp_db.SqlParameters.Clear()
        temp_db.QueryInterfacePara(sql, ds, "")
        Dim comparisonMapping As New Dictionary(Of String, String)

        If ds IsNot Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count <> 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                ' The ActualSteel_Id column serves as the type key looked up in pxIdMappingDic.
                Dim cj_type As Integer = CInt(dr("ActualSteel_Id").ToString())
                Dim oldsteelId As Integer = CInt(dr("cj_sjtz_id").ToString())
                ' GetDataRowKey turns database nulls into empty strings, so these text fields
                ' never carry DBNull into the insert.
                Dim FtName As String = GetDataRowKey(dr, "FtName")
                Dim Deep As String = GetDataRowKey(dr, "Deep")
                Dim DeepFirst As String = GetDataRowKey(dr, "Deep1")
                Dim Diameter As String = GetDataRowKey(dr, "Diameter")
                Dim RebarMaterial As String = GetDataRowKey(dr, "RebarMaterial")
                Dim AnchorForm As String = GetDataRowKey(dr, "AnchorForm")
                Dim firstLen As String = GetDataRowKey(dr, "firstLen")
                Dim NumPerGroup As String = GetDataRowKey(dr, "NumPerGroup")
                Dim specification As String = GetDataRowKey(dr, "specification")
                Dim RebarLevel As String = GetDataRowKey(dr, "RebarLevel")
                Dim cad_layername As String = GetDataRowKey(dr, "cad_layername")
                ''配筋范围
                Dim rangeView As String = GetDataRowKey(dr, "RangeView")
                Dim RebarCount As String = GetDataRowKey(dr, "RebarCount")
                Dim layerRing As String = GetDataRowKey(dr, "LayerRing")
                Dim base_Height As String = GetDataRowKey(dr, "Base_Height")
                Dim PkgdId As String = GetDataRowKey(dr, "PkgdId")
                Dim newCjTYId As String = GetDataRowKey(dr, "NewCjTYId")
                Dim rangeLocate As String = GetDataRowKey(dr, "rangeLocate")
                Dim info1 As String = GetDataRowKey(dr, "info1")
                Dim note As String = GetDataRowKey(dr, "note")

                ' RangeView may list several ids separated by commas, and each one is remapped.
                rangeView = TransrangeView(rangeViewMappingDic, rangeView)

                ' The indexer throws KeyNotFoundException when the type has no mapping, whereas
                ' CopyGJTYCJ skips such rows.
                Dim cj_type_new As Integer = CInt(pxIdMappingDic(CStr(cj_type)))
                ' The id is fetched once per row before the insert and serves both as the stored
                ' id and as the value in the returned map.
                Dim STEELID As Integer = RebarEngine.CxToolDBClass.Get_CxTool_Steel_Propterty_MaxId

                RebarEngine.CxToolDBClass.Insert_CxTool_Steel_Propterty(cj_type_new, STEELID, FtName, Deep, DeepFirst, Diameter, RebarMaterial, AnchorForm, firstLen, NumPerGroup, specification, RebarLevel, cad_layername, rangeView, RebarCount, layerRing, base_Height, PkgdId, newCjTYId, rangeLocate, info1, note)
                ' A repeated cj_sjtz_id makes Add throw ArgumentException, after that row's insert
                ' has already happened.
                comparisonMapping.Add(oldsteelId.ToString, STEELID.ToString)
            Next
        End If

        Return comparisonMapping
    End Function

    ''' <summary>
    ''' Copies every GJTY_Px row into cxTool_Px under a freshly allocated id and returns a map from
    ''' old cj_sjtz_id to new id, as text.
    ''' </summary>
    Private Function CopyGJTYDataPx() As Dictionary(Of String, String)
        Dim sql As String = "SELECT * FROM GJTY_Px"
        Dim ds As DataSet = Nothing
        temp_db.SqlParameters.Clear()
        temp_db.QueryInterfacePara(sql, ds, "")
        Dim comparisonMapping As New Dictionary(Of String, String)

        If ds IsNot Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count <> 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim oldPxId As Integer = CInt(dr("cj_sjtz_id").ToString())
                Dim newPxName As String = dr("cj_name").ToString()
                Dim ID As String = dr("XzId").ToString()
                Dim XZ1 As String = dr("XzZ1").ToString()
                Dim XZ2 As String = dr("XzZ2").ToString()
                Dim XzKind As String = dr("XzKind").ToString()
                ' The next id is read per row before the insert, so each row gets its own new id.
                Dim newPxID As Integer = DBOperationClass.GetTableNextID("cxTool_Px")
                ' The two branches call different Add_CxTool_PX overloads; the first reads
                ' only XzZ1 and XzZ2 and stores the section as a plane view (isOverLook 1), the
                ' only kind that overload serves, as the kind here is text.
                If XzKind = "异形" Then
                    RebarEngine.CxToolDBClass.Add_CxTool_PX(newPxID, CInt(ID), newPxName, 1, CDbl(XZ1), CDbl(XZ2))
                Else
                    Dim XZ3 As String = dr("XzZ3").ToString()
                    Dim XZ4 As String = dr("XzZ4").ToString()
                    RebarEngine.CxToolDBClass.Add_CxTool_PX(newPxID, CInt(ID), CDbl(XZ1), CDbl(XZ2), CDbl(XZ3), CDbl(XZ4), newPxName, CInt(XzKind))
                End If
                ' Both CopyGJTYSteelProperty and CopyGJTYCJ depend on this map to rewrite their
                ' type references.
                comparisonMapping.Add(oldPxId.ToString, newPxID.ToString)
            Next
        End If

        Return comparisonMapping
    End Function

    ''' <summary>
    ''' The first argument is the range-view map supplied by CopyGJTYSteelProperty.
    ''' </summary>
    Private Function TransrangeView(pxIdMappingDic As Dictionary(Of String, String), rangeView As String) As String

        ' Null and empty values are returned as they came.
        If String.IsNullOrEmpty(rangeView) Then
            Return rangeView
        End If
        ' A value with no comma is looked up as a single item. Items are mapped one
        ' by one and unknown items kept, e.g. "3,7" with {3→12} gives "12,7".
        If rangeView.Contains(",") Then
            Dim views = rangeView.Split(","c)
            Dim newRangeView As String = ""

            For Each view In views

                ' Items are matched exactly, with no trimming, so " 3" does not match key "3".
                If pxIdMappingDic.ContainsKey(view) Then
                    newRangeView += pxIdMappingDic(view) + ","
                Else
                    newRangeView += view + ","
                End If

            Next

            ' Trailing empty items vanish along with the final comma, e.g. "3,7," with {3→12}
            ' builds "12,7,," and returns "12,7".
            newRangeView = newRangeView.TrimEnd(","c)

            Return newRangeView
        Else
            If pxIdMappingDic.ContainsKey(rangeView) Then
                Return pxIdMappingDic(rangeView)
            End If
            Return rangeView
        End If

    End Function

    ''' <summary>
    ''' Reads a column as text and turns DBNull into an empty string; a column name not in the row
    ''' makes DataRow.Item throw.
    ''' </summary>
    Private Function GetDataRowKey(dr As DataRow, key As String) As String
        Dim value = dr.Item(key)
        If IsDBNull(value) Then
            Return ""
        Else
            Return CStr(value)
        End If
    End Function

    ''' <summary>
    ''' The handler does no Revit work itself and passes DoEventOfSelectEleMerge, with an empty
    ''' argument array, to RevitCommandManager.SendCommand.
    ''' </summary>
    Private Sub SelectEleMerge_Click(sender As Object, e As EventArgs) Handles SelectEleMerge.Click
        RevitCommandManager.SendCommand(AddressOf Me.DoEventOfSelectEleMerge, New Object() {})
    End Sub

    Private Sub DoEventOfSelectEleMerge(app As UIApplication, ByVal args() As Object)
        Dim refList As IList(Of Autodesk.Revit.DB.Reference) = Nothing
        Try
            ' Cancelling the pick throws in the Revit API, and any exception here ends the command
            ' without a message.
            refList = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "钢筋")
        Catch ex As Exception
            Exit Sub
        End Try

        If refList Is Nothing OrElse refList.Count = 0 Then
            MsgBox("钢筋", vbOKOnly, "提示")
            Exit Sub
        End If
        Dim eleIdList As New List(Of Autodesk.Revit.DB.ElementId)
        Dim errorLevel = 0
        For index = 0 To refList.Count - 1
            Dim ele As Element = Me.doc.GetElement(refList(index).ElementId)
            Dim Classlx = RevitDBOClass.GetPropertyValue(ele, "钢筋分类", PubModule.m_doc)
            ' For top-layer bars, the element ids stored in the span parameter are queued as well.
            If Classlx.Contains("上层筋") And Classlx <> "异性筋" Then

                Dim paramValueStr = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(refList(index).ElementId), "上层钢筋跨号", PubModule.m_doc)
                ' Each id must be followed by a comma, e.g. "101,102," yields 101, then 102, then
                ' stops on the empty string.
                While paramValueStr <> ""
                    Dim ci As Integer = paramValueStr.IndexOf(",")
                    Dim eleid As Autodesk.Revit.DB.ElementId = New Autodesk.Revit.DB.ElementId(CInt(paramValueStr.Substring(0, ci)))
                    ' Span ids are added without the duplicate check applied to picked elements.
                    eleIdList.Add(eleid)
                    paramValueStr = paramValueStr.Substring(ci, paramValueStr.Length - ci)
                    paramValueStr = paramValueStr.Remove(0, 1)
                End While

            End If
            ' The final errorLevel is 1 if any picked element's class is in ClassNameList and 2
            ' only if none is, e.g. picks [unlisted, listed] go 0→2→1.
            If ClassNameList.Contains(Classlx) Then
                errorLevel = 1
                If eleIdList.Contains(refList(index).ElementId) Then

                Else
                    eleIdList.Add(refList(index).ElementId)
                End If
            Else
                If errorLevel = 0 Then errorLevel = 2
            End If
        Next
        If errorLevel = 2 Then
            MsgBox("异形筋、上层筋", vbOKOnly, "提示")
            Exit Sub
        End If
        If errorLevel = 1 Then
            ' With neither box checked the message is shown, yet ErrorText is still cleared below.
            If CheckBox_LKHB.Checked = False And CheckBox_GJHB.Checked = False Then
                MsgBox("没有选择相应的复制类型", vbOKOnly, "提示")
            ElseIf CheckBox_LKHB.Checked = True And CheckBox_GJHB.Checked = True Then
                ' ckey 2 records that both copy types were chosen; span settings are copied before
                ' rebar info.
                ckey = 2
            End If
            If CheckBox_LKHB.Checked = True Then
                ckey1 = 1
                CopyGirderSpanSetting(eleIdList)
            End If
            If CheckBox_GJHB.Checked = True Then
                ckey2 = 1
                CopyRebarInfo(eleIdList)
            End If
            ErrorText = ""
        End If

    End Sub

    ''' <summary>
    ''' Copies five span parameters from elements of the document at TextBox_PathRvt onto the
    ''' elements with the same ElementId in the current document.
    ''' </summary>
    Private Sub CopyGirderSpanSetting(eleIdList As List(Of Autodesk.Revit.DB.ElementId))

        ' IsOpenDoc stays true while the other document is opened and read, and it is reset on
        ' open failure and after copying.
        RevitClass.IsOpenDoc = True

        '获取需要复制的梁跨ID集
        Dim lkdList = New List(Of Autodesk.Revit.DB.ElementId)
        lkdList = eleIdList
        Dim DesignTreeView_Selected_Path As String = TextBox_PathRvt.Text
        ' With both boxes checked the path error is stored in ErrorText rather than shown here.
        If String.IsNullOrWhiteSpace(DesignTreeView_Selected_Path) Then
            If CheckBox_LKHB.Checked = True And CheckBox_GJHB.Checked = False Then
                MsgBox("请选择正确的设计信息树节点", vbOKOnly, "提示")
            Else
                ErrorText = "请选择正确的设计信息树节点"
            End If
        Else
            MarqueeTimeProgress.Start()
            MarqueeTimeProgress.SetTipInfo("正在进行梁跨信息的复制......")

            Dim doc2 As Document = Nothing
            Try
                ' An open failure closes the progress display, resets the flag and reports the
                ' exception message.
                doc2 = app.OpenDocumentFile(DesignTreeView_Selected_Path)
            Catch ex As Exception
                MarqueeTimeProgress.close()
                RevitClass.IsOpenDoc = False
                MsgBox(ex.Message, vbOKOnly, "提示")
                Exit Sub
            End Try

            Dim copyError As String = Nothing
            ' Only the current document is changed; doc2 is read only.
            Dim ts = New Transaction(doc, "复制钢筋属性与梁跨信息")
            Try
                ts.Start()
                For Each eleId In lkdList
                    ' Elements are matched by ElementId across the two documents, and ids missing
                    ' from the opened file are skipped.
                    Dim ele1 As Element = doc2.GetElement(eleId)
                    If ele1 Is Nothing Then
                        Continue For
                    End If
                    Dim ele As Element = doc.GetElement(eleId)
                    Dim paramValueStr = RevitDBOClass.GetPropertyValue(ele1, "上层钢筋跨号", doc2)
                    RevitDBOClass.SetPropertyValue(ele, "上层钢筋跨号", paramValueStr, doc)
                    paramValueStr = RevitDBOClass.GetPropertyValue(ele1, "左端第一根类型", doc2)
                    RevitDBOClass.SetPropertyValue(ele, "左端第一根类型", paramValueStr, doc)
                    paramValueStr = RevitDBOClass.GetPropertyValue(ele1, "右端第二根上层钢筋左长", doc2)
                    RevitDBOClass.SetPropertyValue(ele, "右端第二根上层钢筋左长", paramValueStr, doc)
                    paramValueStr = RevitDBOClass.GetPropertyValue(ele1, "右端第二根上层钢筋右长", doc2)
                    RevitDBOClass.SetPropertyValue(ele, "右端第二根上层钢筋右长", paramValueStr, doc)
                    paramValueStr = RevitDBOClass.GetPropertyValue(ele1, "右端第一根类型", doc2)
                    RevitDBOClass.SetPropertyValue(ele, "右端第一根类型", paramValueStr, doc)
                Next

                ts.Commit()
            Catch ex As Exception
                ' Any exception rolls back every parameter set in the loop, so no partial copy is
                ' kept.
                ts.RollBack()
                copyError = ex.Message
            End Try
            MarqueeTimeProgress.close()
            ' The success message and closing of the form happen only when span copying is the sole
            ' option; with both options checked the path error goes to ErrorText instead.
            If copyError IsNot Nothing Then
                MsgBox(copyError, vbOKOnly, "提示")
            ElseIf CheckBox_LKHB.Checked = True And CheckBox_GJHB.Checked = False Then
                Dim TimeInfo = MarqueeTimeProgress.GetNumTime()
                MsgBox("复制梁跨信息成功" + TimeInfo, vbOKOnly, "提示")
                Me.Close()
            End If
            ' This runs after both success and failure of the transaction.
            RevitClass.IsOpenDoc = False
        End If

    End Sub

End Class
