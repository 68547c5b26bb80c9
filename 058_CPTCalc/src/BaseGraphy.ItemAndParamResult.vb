' Turns the quantity-takeoff results for the current element (curEle) into report rows, and can
' also report the element's general parameters as rows. Each GetItemResult or GetEnterpriseResult
' call reads the CalcCount items for MemoryProperDataClass.CurType from a collection in
' floorParam. It keeps the items whose countItem is a key of the supplied result collection, runs
' CalcResult.Calc on the element, copies the result into the shared curValue and appends a row
' with AppendRow or AppendRowNew. GetParamResult fills curValue from the type and instance
' parameters that GetParameterGroup collects. Callers must set curEle, m_doc, floorParam and
' CurType first, because every method reads them and rewrites curValue and QDDEorZDY in place.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DotNetPrj
Imports DevExpress.XtraEditors
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraPrinting.Native
Imports ElevationLib
Partial Public Class BaseGraphy

    ''' <summary>
    ''' 获取同一图元的同一种构件的工程量信息
    ''' </summary>
    ''' <param name="colCountItemResult">同一构件的的算量结果信息</param>
    ''' <remarks></remarks>
    Public Sub GetItemResult(colCountItemResult As Collection)
        ' An empty current type produces no rows; CurType is also the key into floorParam's count
        ' collections.
        If MemoryProperDataClass.CurType.Length > 0 Then
            ' floorParam.calcCount maps a type name to the CalcCount items defined for it; a type
            ' with no entry yields no rows.
            If floorParam.calcCount.Contains(MemoryProperDataClass.CurType) Then
                For Each curCount As CptLib.CalcCount In floorParam.calcCount(MemoryProperDataClass.CurType)
                    ' colCountItemResult is keyed by countItem, so count items without a prepared
                    ' result are skipped, and rows come out in the order of the CalcCount list.
                    If colCountItemResult.Contains(curCount.countItem) Then '已经包含了构件+工程量名称的集合
                        ' The mode is set before the row is appended so the row is filed as custom
                        ' quota; remark is reset because curValue is reused for every row.
                        QDDEorZDY = Mode.ZDYDE
                        curValue.remark = ""
                        ' Groups and decoration/door-window types get a type part in front of the
                        ' note, joined by a semicolon; for example, a type text of A, line feed, B
                        ' and a note N give the remark A,B;N.
                        If TypeOf (curEle) Is Group OrElse IsDecorateOrDoorWindow(MemoryProperDataClass.CurType) Then '构件类型为组   
                            Dim curRemark As String = ""

                            ' For a group, the text is read from its group type under the property
                            ' name that NameOf(curRemark) yields, which is the literal text
                            ' curRemark.
                            If TypeOf (curEle) Is Group Then
                                '组，获取组内构件类型 ZYLHL-1314
                                curRemark = RevitLib.RevitDBOClass.GetProperValue(m_doc.GetElement(curEle.GetTypeId), m_doc, NameOf(curRemark))
                            ElseIf isDecorateDoorWindowAmount Then
                                ''门窗装饰 ZYLHL-1091
                                curRemark = m_doc.GetElement(curEle.GetTypeId).Name
                            End If

                            ' Line feeds become commas so the remark stays on one line in the row;
                            ' the semicolon is added only when this part is non-empty.
                            If curRemark IsNot Nothing AndAlso curRemark.Length > 0 Then
                                curRemark = curRemark.Replace(vbLf, ",")
                                curValue.remark += curRemark & ";"
                            End If

                            '组，获取组内构件标记或备注 ZYLHL-933
                            Dim tempRemark As String = GetRemarkAndNote(curEle)

                            If tempRemark IsNot Nothing AndAlso tempRemark.Length > 0 Then
                                tempRemark = tempRemark.Replace(vbLf, ",")
                                curValue.remark += tempRemark
                            End If
                        Else
                            '是构件不是组
                            Dim tempRemark As String = GetRemarkAndNote(curEle)

                            ' Plain elements carry only the mark/note text, with no type part in
                            ' front.
                            If tempRemark IsNot Nothing AndAlso tempRemark.Length > 0 Then
                                tempRemark = tempRemark.Replace(vbLf, ",")
                                curValue.remark += tempRemark
                            End If
                        End If

                        ' pid ties the row to the CalcCount item that produced it.
                        curValue.pid = curCount.id
                        Dim curName = ""

                        ' A type id of -1 (the invalid element id) means the element has no type
                        ' element, so its own name is used instead of the type's name.
                        If curEle.GetTypeId().IntegerValue = -1 Then
                            curName = curEle.Name
                        Else
                            curName = m_doc.GetElement(curEle.GetTypeId()).Name
                        End If

                        ' When the name is empty, curValue.name keeps the value it held for the
                        ' previous row.
                        If curName IsNot Nothing AndAlso curName.Length > 0 Then
                            curName = curName.Replace(vbLf, ",")
                            curValue.name = curName
                        End If

                        ' A countItem's entry is either one CalcResult or a Collection of them
                        ' keyed by the CalcCount id as text; for example, id 7 selects key "7",
                        ' and no row is appended when that key is absent.
                        If TypeOf (colCountItemResult(curCount.countItem)) Is Collection Then '有多个算量结果
                            If colCountItemResult(curCount.countItem) IsNot Nothing AndAlso CType(colCountItemResult(curCount.countItem), Collection).Count <> 0 Then
                                Dim colCalcResult As Collection = colCountItemResult(curCount.countItem)

                                If colCalcResult Is Nothing OrElse colCalcResult.Count = 0 Then
                                    AppendRow()
                                ElseIf colCalcResult.Contains(CStr(curCount.id)) Then
                                    ' Calc fills the result fields for this element; a False
                                    ' return is only logged, and the fields are still copied and
                                    ' the row still appended.
                                    If CType(colCalcResult(CStr(curCount.id)), CptLib.CalcResult).Calc(curEle, curCount.countItem) = False Then
                                        CalcLogClass.CalcError(curEle, curCount.countItem)

                                    End If

                                    ' The result fields are copied one by one; the result's remark
                                    ' is appended to the type/note text built above rather than
                                    ' replacing it.
                                    curValue.TQD = CType(colCalcResult(CStr(curCount.id)), CptLib.CalcResult).TQD
                                    curValue.remark += CType(colCalcResult(CStr(curCount.id)), CptLib.CalcResult).remark
                                    curValue.formula = CType(colCalcResult(CStr(curCount.id)), CptLib.CalcResult).formula
                                    curValue.result = CType(colCalcResult(CStr(curCount.id)), CptLib.CalcResult).result
                                    curValue.pfid = CType(colCalcResult(CStr(curCount.id)), CptLib.CalcResult).pfid
                                    curValue.col3DCheckDedContent = CType(colCalcResult(CStr(curCount.id)), CptLib.CalcResult).col3DCheckDedContent
                                    curValue.col3DCheckAddContent = CType(colCalcResult(CStr(curCount.id)), CptLib.CalcResult).col3DCheckAddContent
                                    curValue.checkHost = CType(colCalcResult(CStr(curCount.id)), CptLib.CalcResult).checkHost
                                    curValue.characteristic = CType(colCalcResult(CStr(curCount.id)), CptLib.CalcResult).characteristic
                                    AppendRow()
                                End If
                            End If

                        Else '只有1个算量结果
                            ' Single-result case: the same Calc, copy and append sequence, with no
                            ' id lookup.
                            Dim curCalcResult As CptLib.CalcResult = colCountItemResult(curCount.countItem)

                            If curCalcResult.Calc(curEle, curCount.countItem) = False Then
                                CalcLogClass.CalcError(curEle, curCount.countItem)
                            End If

                            curValue.TQD = curCalcResult.TQD
                            curValue.remark += curCalcResult.remark
                            curValue.formula = curCalcResult.formula
                            curValue.result = curCalcResult.result
                            curValue.pfid = curCalcResult.pfid
                            curValue.col3DCheckDedContent = curCalcResult.col3DCheckDedContent
                            curValue.col3DCheckAddContent = curCalcResult.col3DCheckAddContent
                            curValue.checkHost = curCalcResult.checkHost
                            curValue.characteristic = curCalcResult.characteristic
                            AppendRow()
                        End If
                    End If
                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' 获得参数的值
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub GetParamResult()
        ' Writes one row per general parameter: first the parameters of the element's type, then
        ' the element's own parameters, all under one shared CalcCount.
        Dim curName = ""

        If curEle.GetTypeId IsNot Nothing Then
            If curEle.GetTypeId.IntegerValue = -1 Then
                curName = curEle.Name
            Else
                curName = m_doc.GetElement(curEle.GetTypeId).Name
            End If

            If curName IsNot Nothing AndAlso curName.Length > 0 Then
                curName = curName.Replace(vbLf, ",")
                curValue.name = curName
            End If

            ' Parameter rows are filed under the enterprise mode with pid 0 because no CalcCount
            ' item produced them; the CalcCount built here sets only the countItem text 构件参数, with
            ' an empty add string, unit and property.
            QDDEorZDY = Mode.Enterprise
            curValue.pid = 0
            Dim CalcCount As New CptLib.CalcCount With {.countItem = "构件参数", .addStr = "", .unit = "", .prop = ""}

            ' Type parameters are read only when the element has a type; an element without a type
            ' yields instance rows only.
            If curEle.GetTypeId.IntegerValue <> -1 Then
                For Each para In GetParameterGroup(m_doc.GetElement(curEle.GetTypeId),
                           BuiltInParameterGroup.PG_GENERAL)
                    ' TQD and remark are cleared for every parameter because curValue still holds
                    ' the previous row's values.
                    curValue.TQD = ""
                    curValue.remark = ""

                    ' VB string comparison treats Nothing as "", so a parameter with no value
                    ' text clears the formula and result.
                    curValue.formula = ""
                    curValue.result = 0
                    ' Numeric text sets both formula and result, so "304.8" gives formula "304.8"
                    ' and result 304.8; non-numeric text such as "C30" sets the formula and keeps
                    ' result 0.
                    If para.Value <> "" Then
                        curValue.formula = para.Value
                        If IsNumeric(para.Value) Then curValue.result = CDbl(para.Value)
                    End If

                    ' characteristic starts with a line break and names the parameter; for
                    ' example, a parameter named Width gives CR-LF followed by 参数名称:Width,.
                    curValue.characteristic = vbCrLf & "参数名称:" & para.Key & ","

                    curValue.CalcCount = CalcCount
                    AppendRowNew()
                Next
            End If


            ' Instance parameters follow the type ones in the same row format; a name present on
            ' both the type and the instance yields two rows.
            For Each para In GetParameterGroup(curEle, BuiltInParameterGroup.PG_GENERAL)
                curValue.TQD = ""
                curValue.remark = ""
                curValue.formula = ""
                curValue.result = 0

                If para.Value <> "" Then
                    curValue.formula = para.Value
                    If IsNumeric(para.Value) Then curValue.result = CDbl(para.Value)
                End If

                curValue.characteristic = vbCrLf & "参数名称:" & para.Key & ","

                curValue.CalcCount = CalcCount
                AppendRowNew()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Collects name/value text for each parameter of elem whose definition belongs to pgroupType,
    ''' walking the element's parameter map one entry at a time.
    ''' </summary>
    Public Function GetParameterGroup(elem As Element, pgroupType As BuiltInParameterGroup) As Dictionary(Of String, String)
        Dim paraList = New Dictionary(Of String, String)
        Dim iter As ParameterMapIterator = elem.ParametersMap.ForwardIterator()
        While iter.MoveNext()
            ' Any exception in the loop body skips only that parameter. Causes include an item
            ' that is not a Parameter (TryCast gives Nothing), a missing definition, or a name
            ' already in the dictionary, which makes Add throw, so the first parameter with a
            ' given name wins.
            Try
                Dim p As Parameter = TryCast(iter.Current, Parameter)
                If (p.Definition.ParameterGroup <> pgroupType) Then Continue While

                Dim paraName As String = p.Definition.Name
                Dim paraValue = ""

                ' Each storage type is reduced to a value for the dictionary; Double branches
                ' store the number itself rather than formatted text.
                Select Case p.StorageType
                    Case StorageType.Double
                        ' When IsParameterType holds, the internal value in feet is scaled by
                        ' 304.8 to millimetres, so 2.5 becomes 762; otherwise the raw internal
                        ' value is kept.
                        If RevitLib.RevitVersionClass.IsParameterType(p) Then
                            '英制无单位的double因内部单位用的英尺，需要转换为毫米，有单位的则是修改参数指定的单位
                            paraValue = p.AsDouble() * 304.8
                        Else
                            paraValue = p.AsDouble()
                        End If

                    Case StorageType.Integer
                        paraValue = p.AsInteger().ToString()
                    ' ElementId parameters give the referenced element's integer id, not its name;
                    ' -1 means no element is referenced.
                    Case StorageType.ElementId
                        paraValue = p.AsElementId().IntegerValue.ToString()
                    ' String and any other storage types use AsString, which can return Nothing;
                    ' GetParamResult treats that as an empty value.
                    Case Else
                        paraValue = p.AsString()
                End Select

                paraList.Add(paraName, paraValue)
            Catch ex As Exception

            End Try
        End While

        ' An element with no parameters in the group returns an empty dictionary, not Nothing.
        Return paraList
    End Function


    ''' <summary>
    ''' 获取同一图元的同一种构件的工程量信息(合并到一个表的情况)
    ''' </summary>
    ''' <param name="colCountItemResult">同一构件的的算量结果信息</param>
    ''' <remarks></remarks>
    Public Sub GetItemResult(colCountItemResult As Collection, inQDDEorZDY As BaseGraphy.Mode)

        ' Follows the same flow as the one-argument overload, but the passed mode chooses the
        ' count list, and rows go through AppendRowNew for the merged table.
        If MemoryProperDataClass.CurType.Length > 0 Then
            Dim curColl As Collection

            ' ZDYDE reads floorParam.calcCount; any other mode reads floorParam.calcCountQD.
            If inQDDEorZDY = Mode.ZDYDE Then
                curColl = floorParam.calcCount
            Else
                curColl = floorParam.calcCountQD
            End If

            If curColl.Contains(MemoryProperDataClass.CurType) Then
                For Each curCount As CptLib.CalcCount In curColl(MemoryProperDataClass.CurType)
                    If colCountItemResult.Contains(curCount.countItem) Then '已经包含了构件+工程量名称的集合
                        ' The passed mode is recorded on each row, so rows from both count lists
                        ' can share one table.
                        QDDEorZDY = inQDDEorZDY
                        curValue.remark = ""
                        ' Groups and decoration/door-window types get the same type-part-plus-note
                        ' remark as in the one-argument overload.
                        If TypeOf (curEle) Is Group OrElse IsDecorateOrDoorWindow(MemoryProperDataClass.CurType) Then '构件类型为组
                            Dim curRemark As String = ""
                            If TypeOf (curEle) Is Group Then
                                curRemark = RevitLib.RevitDBOClass.GetProperValue(m_doc.GetElement(curEle.GetTypeId), m_doc, NameOf(curRemark))
                            ElseIf isDecorateDoorWindowAmount Then
                                curRemark = m_doc.GetElement(curEle.GetTypeId).Name
                            End If

                            If curRemark IsNot Nothing AndAlso curRemark.Length > 0 Then
                                curRemark = curRemark.Replace(vbLf, ",")
                                curValue.remark += curRemark & ";"
                            End If
                            '组，获取组内构件标记或备注 ZYLHL-933
                            Dim tempRemark As String = GetRemarkAndNote(curEle)

                            If tempRemark IsNot Nothing AndAlso tempRemark.Length > 0 Then
                                tempRemark = tempRemark.Replace(vbLf, ",")
                                curValue.remark += tempRemark
                            End If

                        Else
                            '不是计算装饰或者门窗
                            Dim tempRemark As String = GetRemarkAndNote(curEle)

                            If tempRemark IsNot Nothing AndAlso tempRemark.Length > 0 Then
                                tempRemark = tempRemark.Replace(vbLf, ",")
                                curValue.remark += tempRemark
                            End If
                        End If

                        curValue.pid = curCount.id
                        Dim curName = ""
                        ' A type id of -1 means there is no type element, so the element's own
                        ' name is used.
                        If curEle.GetTypeId().IntegerValue = -1 Then
                            curName = curEle.Name
                        Else
                            curName = m_doc.GetElement(curEle.GetTypeId()).Name
                        End If

                        If curName IsNot Nothing AndAlso curName.Length > 0 Then
                            curName = curName.Replace(vbLf, ",")
                            curValue.name = curName
                        End If

                        ' An entry is either one CalcResult or a Collection of CalcResults keyed
                        ' by id.
                        If TypeOf (colCountItemResult(curCount.countItem)) Is Collection Then '有多个算量结果
                            If colCountItemResult(curCount.countItem) IsNot Nothing AndAlso CType(colCountItemResult(curCount.countItem), Collection).Count <> 0 Then
                                Dim colCalcResult As Collection = colCountItemResult(curCount.countItem)
                                If colCalcResult Is Nothing OrElse colCalcResult.Count = 0 Then
                                    AppendRowNew()
                                Else
                                    ' In a result collection, this method's entries are keyed by
                                    ' QDID followed by the count id; for example, id 12 selects
                                    ' "QDID12", and a missing key appends nothing.
                                    Dim curResultID = "QDID" & curCount.id
                                    If colCalcResult.Contains(curResultID) Then
                                        ' A failed Calc is logged, yet the result is still copied
                                        ' and the row still appended.
                                        If CType(colCalcResult(curResultID), CptLib.CalcResult).Calc(curEle, curCount.countItem) = False Then
                                            CalcLogClass.CalcError(curEle, curCount.countItem)
                                        End If

                                        curValue.TQD = CType(colCalcResult(curResultID), CptLib.CalcResult).TQD
                                        curValue.remark += CType(colCalcResult(curResultID), CptLib.CalcResult).remark
                                        curValue.formula = CType(colCalcResult(curResultID), CptLib.CalcResult).formula
                                        curValue.result = CType(colCalcResult(curResultID), CptLib.CalcResult).result
                                        curValue.pfid = CType(colCalcResult(curResultID), CptLib.CalcResult).pfid
                                        curValue.col3DCheckDedContent = CType(colCalcResult(curResultID), CptLib.CalcResult).col3DCheckDedContent
                                        curValue.col3DCheckAddContent = CType(colCalcResult(curResultID), CptLib.CalcResult).col3DCheckAddContent
                                        curValue.checkHost = CType(colCalcResult(curResultID), CptLib.CalcResult).checkHost
                                        curValue.characteristic = CType(colCalcResult(curResultID), CptLib.CalcResult).characteristic
                                        AppendRowNew()
                                    End If
                                End If
                            End If

                        Else '只有1个算量结果
                            ' A single CalcResult is used directly, without any key lookup.
                            Dim curCalcResult As CptLib.CalcResult = colCountItemResult(curCount.countItem)

                            If curCalcResult.Calc(curEle, curCount.countItem) = False Then
                                CalcLogClass.CalcError(curEle, curCount.countItem)
                            End If

                            curValue.TQD = curCalcResult.TQD
                            curValue.remark += curCalcResult.remark
                            curValue.formula = curCalcResult.formula
                            curValue.result = curCalcResult.result
                            curValue.pfid = curCalcResult.pfid
                            curValue.col3DCheckDedContent = curCalcResult.col3DCheckDedContent
                            curValue.col3DCheckAddContent = curCalcResult.col3DCheckAddContent
                            curValue.checkHost = curCalcResult.checkHost
                            curValue.characteristic = curCalcResult.characteristic
                            AppendRowNew()
                        End If

                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' 获取同一图元的同一种构件的工程量信息（企业定额）
    ''' </summary>
    ''' <param name="colCountItemResult">同一构件的的算量结果信息</param>
    ''' <remarks></remarks>
    Public Sub GetEnterpriseResult(colCountItemResult As Collection)
        ' Enterprise-quota variant: reads floorParam.enterpriseCalcCount, marks rows with
        ' Mode.Enterprise and appends them through AppendRowNew.
        If MemoryProperDataClass.CurType.Length > 0 Then
            Dim curColl As Collection
            curColl = floorParam.enterpriseCalcCount

            If curColl.Contains(MemoryProperDataClass.CurType) Then
                For Each curCount As CptLib.CalcCount In curColl(MemoryProperDataClass.CurType)
                    ' Only count items with a prepared result in colCountItemResult produce rows.
                    If colCountItemResult.Contains(curCount.countItem) Then '已经包含了构件+工程量名称的集合
                        QDDEorZDY = Mode.Enterprise
                        curValue.remark = ""
                        ' The remark is built the same way as in GetItemResult: an optional type
                        ' part with a semicolon, then the mark/note text.
                        If TypeOf (curEle) Is Group OrElse IsDecorateOrDoorWindow(MemoryProperDataClass.CurType) Then '构件类型为组
                            Dim curRemark As String = ""
                            If TypeOf (curEle) Is Group Then
                                curRemark = RevitLib.RevitDBOClass.GetProperValue(m_doc.GetElement(curEle.GetTypeId), m_doc, NameOf(curRemark))
                            ElseIf isDecorateDoorWindowAmount Then
                                curRemark = m_doc.GetElement(curEle.GetTypeId).Name
                            End If

                            If curRemark IsNot Nothing AndAlso curRemark.Length > 0 Then
                                curRemark = curRemark.Replace(vbLf, ",")
                                curValue.remark += curRemark & ";"
                            End If

                            '组，获取组内构件标记或备注 ZYLHL-933
                            Dim tempRemark As String = GetRemarkAndNote(curEle)

                            If tempRemark IsNot Nothing AndAlso tempRemark.Length > 0 Then
                                tempRemark = tempRemark.Replace(vbLf, ",")
                                curValue.remark += tempRemark
                            End If
                        Else
                            '是构件不是组
                            Dim tempRemark As String = GetRemarkAndNote(curEle)

                            If tempRemark IsNot Nothing AndAlso tempRemark.Length > 0 Then
                                tempRemark = tempRemark.Replace(vbLf, ",")
                                curValue.remark += tempRemark
                            End If
                        End If

                        curValue.pid = curCount.id
                        Dim curName = ""
                        ' A type id of -1 means there is no type element, so the element's own
                        ' name is used.
                        If curEle.GetTypeId().IntegerValue = -1 Then
                            curName = curEle.Name
                        Else
                            curName = m_doc.GetElement(curEle.GetTypeId()).Name
                        End If

                        If curName IsNot Nothing AndAlso curName.Length > 0 Then
                            curName = curName.Replace(vbLf, ",")
                            curValue.name = curName
                        End If

                        If TypeOf (colCountItemResult(curCount.countItem)) Is Collection Then '有多个算量结果
                            If colCountItemResult(curCount.countItem) IsNot Nothing AndAlso CType(colCountItemResult(curCount.countItem), Collection).Count <> 0 Then
                                Dim colCalcResult As Collection = colCountItemResult(curCount.countItem)
                                If colCalcResult Is Nothing OrElse colCalcResult.Count = 0 Then
                                    AppendRowNew()
                                Else
                                    ' Enterprise entries are keyed by EnterpriseQD followed by the
                                    ' count id; for example, id 12 selects "EnterpriseQD12", and a
                                    ' missing key appends nothing.
                                    Dim curResultID = "EnterpriseQD" & curCount.id
                                    If colCalcResult.Contains(curResultID) Then
                                        ' A failed Calc is logged, but the row is still written
                                        ' with whatever fields the result holds.
                                        If CType(colCalcResult(curResultID), CptLib.CalcResult).Calc(curEle, curCount.countItem) = False Then
                                            CalcLogClass.CalcError(curEle, curCount.countItem)
                                        End If

                                        curValue.TQD = ""
                                        'TQD只获取自定义、整单取定额的，所以清空
                                        curValue.remark += CType(colCalcResult(curResultID), CptLib.CalcResult).remark
                                        curValue.formula = CType(colCalcResult(curResultID), CptLib.CalcResult).formula
                                        curValue.result = CType(colCalcResult(curResultID), CptLib.CalcResult).result
                                        curValue.pfid = CType(colCalcResult(curResultID), CptLib.CalcResult).pfid
                                        curValue.col3DCheckDedContent = CType(colCalcResult(curResultID), CptLib.CalcResult).col3DCheckDedContent
                                        curValue.col3DCheckAddContent = CType(colCalcResult(curResultID), CptLib.CalcResult).col3DCheckAddContent
                                        curValue.checkHost = CType(colCalcResult(curResultID), CptLib.CalcResult).checkHost
                                        curValue.characteristic = CType(colCalcResult(curResultID), CptLib.CalcResult).characteristic
                                        ' The producing CalcCount item is attached to the row, so
                                        ' each enterprise row carries its own count item.
                                        curValue.CalcCount = curCount
                                        AppendRowNew()
                                    End If
                                End If
                            End If

                        Else '只有1个算量结果
                            Dim curCalcResult As CptLib.CalcResult = colCountItemResult(curCount.countItem)

                            ' Single-result case: the same Calc, copy and append sequence with no
                            ' key lookup; TQD is cleared and curCount is attached as in the
                            ' collection branch.
                            If curCalcResult.Calc(curEle, curCount.countItem) = False Then
                                CalcLogClass.CalcError(curEle, curCount.countItem)
                            End If

                            curValue.TQD = ""
                            'TQD只获取自定义、整单取定额的，所以清空
                            curValue.remark += curCalcResult.remark
                            curValue.formula = curCalcResult.formula
                            curValue.result = curCalcResult.result
                            curValue.pfid = curCalcResult.pfid
                            curValue.col3DCheckDedContent = curCalcResult.col3DCheckDedContent
                            curValue.col3DCheckAddContent = curCalcResult.col3DCheckAddContent
                            curValue.checkHost = curCalcResult.checkHost
                            curValue.characteristic = curCalcResult.characteristic
                            curValue.CalcCount = curCount
                            AppendRowNew()
                        End If
                    End If
                Next
            End If

        End If

    End Sub


End Class
