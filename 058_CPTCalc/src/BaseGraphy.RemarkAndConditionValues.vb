' Turns element properties and the shared floorParam configuration into the text and numbers a
' quantity calculation needs, then files finished rows. Description builders append "name为value，"
' phrases to a ByRef string or to CalcResult.TQD. Lookup helpers read calcCondition,
' calcConditionQD, colCalcMethod and colCheckFace by a key the caller builds. SetPosValue or
' SetPosBoardValue fills curValue's position, and AppendRow then copies curValue into the result
' collections and clears it for the next element, so curValue is the state each calculation builds
' and hands on.
Imports System.Security.AccessControl
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CadLib.BIM
Imports Autodesk.Revit.DB
Imports CptLib
Imports RevitLib
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports Func
Imports GraphicsMathLib
Imports RevitGeometryLib.Curve
Imports CurveExtracter.CurveExtracter


Imports ElevationLib


Partial Public Class BaseGraphy

    '楼板图层的平面图形对象

    '该图形求得的实体

    Public Sub AddTQDRemark(ByVal TQD As Integer, ByVal KSDJ As Integer, ByVal isMsx As Boolean, ByVal hntType As String, ByRef calcResult As CalcResult, ByRef calcItemResult As CalcResult)
        ' Nothing is written in individual-component mode. Each of the two results is filled on
        ' its own, so either may be Nothing.
        If IsIndividualComponentCalc Then Exit Sub
        If calcResult IsNot Nothing Then
            If TQD <> -1 Then
                ' -1 means "no value". The else branches still append a bare "，", so the
                ' separators stay in place. For example, TQD=30, KSDJ=-1, isMsx=False and hntType
                ' h give "砼强度等级为C30，，，h".
                calcResult.TQD = "砼强度等级为C" & TQD & "，"
            Else
                calcResult.TQD = "，"
            End If

            If KSDJ <> -1 Then
                calcResult.TQD += "抗渗等级为" & KSDJ & "，"
            Else
                calcResult.TQD += "，"
            End If

            If isMsx Then
                calcResult.TQD += "密实性良好，"
            Else
                calcResult.TQD += "，"
            End If

            calcResult.TQD += hntType
        End If

        ' This repeats the same text for the per-item result. It assigns TQD first rather than
        ' appending, so any earlier text in the field is replaced.
        If calcItemResult IsNot Nothing Then
            If TQD <> -1 Then
                calcItemResult.TQD = "砼强度等级为C" & TQD & "，"
            Else
                calcItemResult.TQD = "，"
            End If

            If KSDJ <> -1 Then
                calcItemResult.TQD += "抗渗等级为" & KSDJ & "，"
            Else
                calcItemResult.TQD += "，"
            End If

            If isMsx Then
                calcItemResult.TQD += "密实性良好，"
            Else
                calcItemResult.TQD += "，"
            End If

            calcItemResult.TQD += hntType
        End If
    End Sub

    Public Sub AddCharacteristic(ByVal curEle As Element, ByRef characteristic As String)
        ' This runs only when IsZdyParam is set; AddTQDCharacteristic runs only when it is not. A
        ' caller that invokes both gets exactly one kind of description.
        If Not CPTCalc.PubModule.IsZdyParam Then Exit Sub
        ' The characteristics come from the list configured for the current component type. A type
        ' with no entry adds nothing.
        If Not floorParam.DicCharacteristic.ContainsKey(MemoryProperDataClass.CurType) Then Exit Sub
        Dim dic = floorParam.DicCharacteristic(MemoryProperDataClass.CurType)
        For Each item In dic
            Dim value As String = ""
            If item.Source = CharacteristicSource.PipeDiameter Then
                Dim param As Parameter
                ' An instance parameter that is missing on the element falls back to the element's
                ' type. A type-level item reads only the type.
                If item.IsInstance Then
                    param = RevitVersionClass.GetElemParameter(curEle, item.Name)
                    If param Is Nothing AndAlso m_doc.GetElement(curEle.GetTypeId()) IsNot Nothing Then
                        param = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId()), item.Name)
                    End If
                Else
                    param = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId()), item.Name)
                End If

                If param IsNot Nothing Then
                    ' String parameters give their raw text. Double and Integer parameters give
                    ' AsValueString, which is formatted with units. Other storage types leave
                    ' value empty, so no phrase is added.
                    If param.StorageType = StorageType.String Then
                        value = param.AsString()
                    ElseIf param.StorageType = StorageType.Double OrElse param.StorageType = StorageType.Integer Then
                        value = param.AsValueString()
                    End If
                End If
            Else
                If item.IsInstance Then
                    value = RevitDBOClass.GetPropertyValue(curEle, item.Name, m_doc)
                Else
                    value = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), item.Name, m_doc)
                End If
            End If
            ' Empty values are skipped, so missing properties leave no dangling "名为，" text. Each
            ' hit appends "名称为值，".
            If value IsNot Nothing AndAlso value <> "" Then
                characteristic += item.Name & "为" & value & "，"
            End If
        Next
    End Sub

    Public Sub AddTQDCharacteristic(ByVal TQD As Integer, ByVal KSDJ As Integer, ByVal isMsx As Boolean, ByVal hntType As String, ByRef characteristic As String)
        ' For TQD=30, KSDJ=-1, isMsx=True and hntType h, this appends "砼强度等级为C30，密实性良好，h，". Unlike
        ' AddTQDRemark, a -1 strength or KSDJ adds nothing, but a false isMsx still adds "，".
        If CPTCalc.PubModule.IsZdyParam Then Exit Sub
        Dim TQDKSDJMSX As String = ""
        If TQD <> -1 Then
            TQDKSDJMSX = "砼强度等级为C" & TQD & "，"
        End If

        If KSDJ <> -1 Then
            TQDKSDJMSX += "抗渗等级为" & KSDJ & "，"
        End If

        If isMsx Then
            TQDKSDJMSX += "密实性良好，"
        Else
            TQDKSDJMSX += "，"
        End If

        TQDKSDJMSX += hntType & "，"
        characteristic += TQDKSDJMSX
    End Sub


    Public Sub AddAnnotation(elem As Element, ByRef characteristic As String)
        ' Three optional phrases are appended in a fixed order: instance note, type note, then the
        ' type's "类型标记" property. Each one is added only when its value is non-empty.
        Dim propValue As String = GetRemarkAndNote(elem)
        If propValue <> "" Then
            characteristic += "注释为" & propValue & "，"
        End If

        propValue = GetTypeRemarkAndNote(elem)
        If propValue <> "" Then
            characteristic += "类型注释为" & propValue & "，"
        End If

        propValue = RevitDBOClass.GetPropertyValue(m_doc.GetElement(elem.GetTypeId()), "类型标记", m_doc)
        If propValue <> "" Then
            characteristic += "类型标记为" & propValue & "，"
        End If
    End Sub

    ''' <summary>
    ''' This appends the value unconditionally, even when it is empty. Callers filter values
    ''' themselves.
    ''' </summary>
    Public Sub AddCharacteristic(name As String, value As String, ByRef characteristic As String)
        Dim str As String = name & "为" & value & "，"
        characteristic += str
    End Sub

    Public Sub AddAdditionDescription(ByVal curEle As Element, ByVal floorparams As Collection)

        '------------------特殊措施项中添加工作内容描述信息-------------------
        Dim cptClass As String = PubModule.GetObjCptClass(curEle, m_doc)
        ' Elements with no component class, or whose class has no extra work description in
        ' STDData.AddsTDDesZHS, are left untouched.
        If cptClass = "" Then Exit Sub
        If Not STDData.AddsTDDesZHS.ContainsKey(cptClass) Then Exit Sub

        ' The description is stored under the key additemRemark.Item(0). A VB Collection throws
        ' ArgumentException if that key is already present in floorparams.
        floorparams.Add(STDData.AddsTDDesZHS(cptClass), STDData.additemRemark.Item(0))

    End Sub

    ''' <summary>
    '''数量的判断的条件  含量与类名 和计量单位有关
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function IsAmount(ByVal className As String, ByVal countitem As String, ByVal characteristic As String) As Boolean
        ' The lookup key is the plain concatenation of class name, count item and characteristic,
        ' so the caller must pass the same pieces used to build AmountConditions.
        Dim key As String = className & countitem & characteristic
        If floorParam.AmountConditions.ContainsKey(key) Then
            Return floorParam.AmountConditions.ContainsKey(key)
        End If
        Return False
    End Function

    Protected Function GetRemark(ByVal elem As Element, ByVal className As String, ByVal countitem As String) As Object
        GetRemark = ""
    End Function

    ''' <summary>
    ''' If the key is empty or absent, conditionValue keeps whatever the caller passed in. A numeric
    ''' string such as "1.5" gives 1.5. Non-numeric text gives Integer.MaxValue (2147483647), which
    ''' acts as an effectively unlimited threshold.
    ''' </summary>
    Public Sub GetConditionValue(ByVal key As String, ByRef conditionValue As Double)
        If String.IsNullOrEmpty(key) Then Exit Sub
        If floorParam.calcCondition.Contains(key) Then
            Dim condition As CalcCondition = floorParam.calcCondition.Item(key)

            If condition.value.Length > 0 Then
                Dim str As String = condition.value
                If str.Length > 0 Then
                    If IsNumeric(str) Then
                        conditionValue = CDbl(str)
                    Else
                        conditionValue = Integer.MaxValue
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This follows the same rules as the single-output overload. It reads calcCondition into
    ''' conditionValue and calcConditionQD into conditionQDValue, and each output is set
    ''' independently from its own table.
    ''' </summary>
    Public Sub GetConditionValue(ByVal key As String, ByRef conditionValue As Double, ByRef conditionQDValue As Double)
        If String.IsNullOrEmpty(key) Then Exit Sub
        If floorParam.calcCondition.Contains(key) Then
            Dim condition As CalcCondition = floorParam.calcCondition.Item(key)

            If condition.value.Length > 0 Then
                Dim str As String = condition.value
                If str.Length > 0 Then
                    If IsNumeric(str) Then
                        conditionValue = CDbl(str)
                    Else
                        conditionValue = Integer.MaxValue
                    End If
                End If
            End If
        End If

        If floorParam.calcConditionQD.Contains(key) Then
            Dim condition As CalcCondition = floorParam.calcConditionQD.Item(key)

            If condition.value.Length > 0 Then
                Dim str As String = condition.value
                If str.Length > 0 Then
                    If IsNumeric(str) Then
                        conditionQDValue = CDbl(str)
                    Else
                        conditionQDValue = Integer.MaxValue
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The condition value must be "a;b" in metres. Both parts are scaled by 1000 and rounded to 4
    ''' decimals, then compared strictly to height and width. For example, "0.3;0.2" gives 300 and
    ''' 200, so height 400 and width 250 set the flag. The flags are only ever set True, never
    ''' reset, so the caller's initial value stands otherwise.
    ''' </summary>
    Public Sub GetSizeConditionValue(ByVal key As String, height As Double, width As Double, ByRef conditionValue As Boolean, ByRef conditionQDValue As Boolean)
        If String.IsNullOrEmpty(key) Then Exit Sub
        If floorParam.calcCondition.Contains(key) Then
            Dim condition As CalcCondition = floorParam.calcCondition.Item(key)
            If condition.value.Length > 0 Then
                Dim str As String = condition.value
                Dim values() As String = str.Split(";"c)
                ' Strings that do not split into exactly two parts are ignored. A non-numeric part
                ' makes CDbl throw InvalidCastException.
                If values.Length = 2 Then
                    Dim val1 As Double = Math.Round(CDbl(values(0)) * 1000, 4, MidpointRounding.AwayFromZero)
                    Dim Val2 As Double = Math.Round(CDbl(values(1)) * 1000, 4, MidpointRounding.AwayFromZero)
                    If height > val1 AndAlso width > Val2 Then
                        conditionValue = True
                    End If
                End If
            End If
        End If

        If floorParam.calcConditionQD.Contains(key) Then
            Dim condition As CalcCondition = floorParam.calcConditionQD.Item(key)
            If condition.value.Length > 0 Then
                Dim str As String = condition.value
                Dim values() As String = str.Split(";"c)
                If values.Length = 2 Then
                    Dim val1 As Double = Math.Round(CDbl(values(0)) * 1000, 4, MidpointRounding.AwayFromZero)
                    Dim Val2 As Double = Math.Round(CDbl(values(1)) * 1000, 4, MidpointRounding.AwayFromZero)
                    If height > val1 AndAlso width > Val2 Then
                        conditionQDValue = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This returns Nothing for an empty key or one missing from colCalcMethod, so callers must
    ''' null-check the result.
    ''' </summary>
    Public Function GetMethodValue(ByVal key As String) As CalcMethod
        If String.IsNullOrEmpty(key) Then Return Nothing
        If floorParam.colCalcMethod.Contains(key) Then
            Return floorParam.colCalcMethod.Item(key)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' This is the same lookup against the colCalcMethodQD table.
    ''' </summary>
    Public Function GetMethodQDValue(ByVal key As String) As CalcMethod
        If String.IsNullOrEmpty(key) Then Return Nothing
        If floorParam.colCalcMethodQD.Contains(key) Then
            Return floorParam.colCalcMethodQD.Item(key)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' This returns the configured CheckFace for the key, or Nothing when the key is empty or
    ''' unknown.
    ''' </summary>
    Public Function GetCheckFaceValue(ByVal key As String) As CheckFace
        If String.IsNullOrEmpty(key) Then Return Nothing
        If floorParam.colCheckFace.Contains(key) Then
            Return floorParam.colCheckFace.Item(key)
        End If
        Return Nothing
    End Function

    '为单个构件计算时候 组装碰撞检测的内容 调用此函数
    Public Sub GetDedectionsCheckContent(host As Object, colDedectionId As Microsoft.VisualBasic.Collection, curType As String, countItem As String, ByRef calcResult As CalcResult)
        ' This runs only for single-component calculation. checkHost is recorded before the id
        ' check, so a host is kept even when there are no collision ids.
        If Not PubModule.IsSingleComponentCalc Then Exit Sub
        calcResult.checkHost = host
        If colDedectionId Is Nothing Then Exit Sub
        ' The collection is created before the lookups below, so any later early exit leaves
        ' calcResult with an empty collection rather than Nothing.
        calcResult.col3DCheckDedContent = New Microsoft.VisualBasic.Collection

        If floorParam.colDedectionContent.Contains(curType) = False Then Exit Sub
        Dim colDedection As Microsoft.VisualBasic.Collection = CType(floorParam.colDedectionContent(curType), Microsoft.VisualBasic.Collection)

        Dim auti As ArrayList = GetUserDefineRule(curType, countItem)
        ' Only checks named in the user-defined rule list for this type and count item are
        ' considered. An empty rule list produces no content.
        If auti Is Nothing OrElse auti.Count <= 0 Then Exit Sub

        If colDedection.Contains(countItem) = False Then Exit Sub
        Dim colDedectionClass As Microsoft.VisualBasic.Collection = colDedection(countItem)


        For Each DedectionModel As Dedections In colDedectionClass
            ' Entries with no name, the name "不检测", or no target classes are skipped.
            If DedectionModel.name Is Nothing OrElse DedectionModel.name.Length = 0 OrElse DedectionModel.name = "不检测" Then Continue For

            If DedectionModel.colClassname Is Nothing OrElse DedectionModel.colClassname.Count = 0 Then Continue For
            If auti.Contains(DedectionModel.name) = False Then Continue For

            Dim CheckContent As New CheckContent
            CheckContent.name = DedectionModel.name
            For Each uniId As Integer In colDedectionId
                Dim curelem As Element = m_doc.GetElement(New ElementId(uniId))
                If curelem Is Nothing Then Continue For
                ' Openings and stair landings are given fixed class names, so they can match
                ' entries in colClassname.
                Dim cptClass As String = MemoryProperDataClass.GetComponentClassName(curelem, m_doc, ZHS_CLASS)
                If TypeOf (curelem) Is Opening Then
                    cptClass = "洞"
                ElseIf TypeOf (curelem) Is StairsLanding Then
                    cptClass = "PTT"
                End If
                If DedectionModel.colClassname Is Nothing Then Continue For
                If DedectionModel.colClassname.Contains(cptClass) = True Then
                    ' Matching ids accumulate as a "，"-terminated list. For example, matches 101
                    ' and 205 give "101，205，". A check with no matches is not added.
                    CheckContent.id += uniId.ToString() & "，"
                End If

            Next
            If CheckContent.id IsNot Nothing AndAlso CheckContent.id.Length > 0 Then
                calcResult.col3DCheckDedContent.Add(CheckContent)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Non-numeric text yields "". Numeric text is converted and formatted through the Double
    ''' overload.
    ''' </summary>
    Public Function CTDbl(ByVal value As String) As String
        If Not IsNumeric(value) Then Return ""
        Return CTDbl(CDbl(value))
    End Function

    Public Function CTDbl(ByVal value As Double) As String

        Return ComponentMath.CTDbl(value)

    End Function

    Public Function CTDbl(ByVal value As Double, ByVal ws As Integer) As String
        Return ComponentMath.CTDbl(value, ws)
    End Function

    ''' <summary>
    ''' Revit internal coordinates are in feet, and 304.8 converts them to millimetres, so x=1
    ''' becomes 304.8. Point-located elements use their point. Curve-located elements use the begin
    ''' and end points of their line graphic. Any other element uses the centre of CurGraphy's
    ''' extents.
    ''' </summary>
    Protected Sub SetPosValue(Optional ByVal OnePointDouble As Boolean = False)
        Dim position As PointDouble
        If curEle.Location IsNot Nothing AndAlso TypeOf (curEle.Location) Is LocationPoint Then
            Dim xyz As XYZ = CType(curEle.Location, LocationPoint).Point
            position = New PointDouble(xyz.X * 304.8, xyz.Y * 304.8)
            curValue.position = ObjAxis.GetAxesNum(position, curValue.OrderId)
        ElseIf curEle.Location IsNot Nothing AndAlso TypeOf (curEle.Location) Is LocationCurve Then
            Dim bgLj As PointDouble
            Dim edLj As PointDouble
            MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curEle).GetBegEndPoint(bgLj, edLj)
            curValue.position = ObjAxis.GetAxesNum(bgLj, edLj, curValue.OrderId)
        Else
            position = New PointDouble
            ' The centre is the midpoint of the extents. For example, XMin 0 and XMax 1000 give X
            ' = 500.
            position.X = (CurGraphy.DblMbr.XMax + CurGraphy.DblMbr.XMin) / 2
            position.Y = (CurGraphy.DblMbr.YMax + CurGraphy.DblMbr.YMin) / 2
            curValue.position = ObjAxis.GetAxesNum(position, curValue.OrderId)
        End If
        ' paperName is always derived from the full extents of CurGraphy, whichever branch set the
        ' position.
        curValue.paperName = ObjAxis.GetAxesNum(CurGraphy.DblMbr)
    End Sub

    Protected Sub SetPosBoardValue(Optional ByVal OnePointDouble As Boolean = False)
        ' For board-like elements only the extents centre is used. Without CurGraphy, curValue is
        ' left unchanged.
        If CurGraphy Is Nothing Then Exit Sub
        Dim position As New PointDouble
        position.X = (CurGraphy.DblMbr.XMax + CurGraphy.DblMbr.XMin) / 2
        position.Y = (CurGraphy.DblMbr.YMax + CurGraphy.DblMbr.YMin) / 2
        curValue.position = ObjAxis.GetAxesNum(position, curValue.OrderId)
        curValue.paperName = ObjAxis.GetAxesNum(CurGraphy.DblMbr)
    End Sub

    Protected Sub AppendRow()
        ' insCpt is rebuilt from class, name and position before any filtering, so it reflects the
        ' current element even when its row is dropped.
        insCpt = "" & curValue.cptClass & curValue.name & curValue.position
        ' Rows with a zero or negative result are discarded. The result is forced to 0, and the
        ' remark, formula and check data are cleared so nothing carries over to the next element.
        If curValue.result <= 0 Then
            curValue.result = 0
            curValue.remark = ""
            curValue.formula = ""
            curValue.col3DCheckDedContent = Nothing
            curValue.col3DCheckAddContent = Nothing
            curValue.checkHost = Nothing
            Exit Sub
        End If

        ' In QDDE mode, records are grouped in calcResult first by component class and then by the
        ' floorfrom value, as a string key. Missing groups are created on first use.
        If QDDEorZDY = Mode.QDDE Then
            If curValue.result > 0 Then
                PubModule.recordNavisworkCount += 1
            End If
            Dim newRec As New CountRecClass
            ' newRec is filled from curValue before curValue's fields are cleared below, so the
            ' record receives this element's values.
            newRec.SetValue(curValue)
            If Not calcResult.Contains(newRec.cptClass) Then
                calcResult.Add(New Collection, newRec.cptClass)
            End If
            Dim colFloor As Collection = CType(calcResult(newRec.cptClass), Collection)
            If Not colFloor.Contains(CStr(newRec.floorfrom)) Then
                colFloor.Add(New Collection, CStr(newRec.floorfrom))
            End If
            CType(colFloor(CStr(newRec.floorfrom)), Collection).Add(newRec)
            ' Resetting curValue here prepares it for the next element. Exit Sub keeps the ZDYDE
            ' branch from also filing the row.
            curValue.remark = ""
            curValue.pfid = 0
            AddLogRecond(curValue.cptClass, curValue.name, curValue.position)
            curValue.formula = ""
            curValue.result = 0
            curValue.TQD = ""
            curValue.prop = ""
            curValue.col3DCheckDedContent = Nothing
            curValue.col3DCheckAddContent = Nothing
            curValue.checkHost = Nothing
            Exit Sub
        End If

        ' ZDYDE mode files into calcZDYResult with the same class-then-floor nesting. It does not
        ' increment recordNavisworkCount.
        If QDDEorZDY = Mode.ZDYDE Then
            Dim newZdyRec As New CountRecClass
            newZdyRec.SetValue(curValue)
            If Not calcZDYResult.Contains(newZdyRec.cptClass) Then
                calcZDYResult.Add(New Collection, newZdyRec.cptClass)
            End If
            Dim colZdyFloor As Collection = CType(calcZDYResult(newZdyRec.cptClass), Collection)
            If Not colZdyFloor.Contains(CStr(newZdyRec.floorfrom)) Then
                colZdyFloor.Add(New Collection, CStr(newZdyRec.floorfrom))
            End If
            CType(colZdyFloor(CStr(newZdyRec.floorfrom)), Collection).Add(newZdyRec)
            curValue.remark = ""
            curValue.pfid = 0
            AddLogRecond(curValue.cptClass, curValue.name, curValue.position)
            curValue.formula = ""
            curValue.result = 0
            curValue.TQD = ""
            curValue.prop = ""
            curValue.col3DCheckDedContent = Nothing
            curValue.col3DCheckAddContent = Nothing
            curValue.checkHost = Nothing
        End If
    End Sub

End Class
