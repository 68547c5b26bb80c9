' Files each calculated component into result collections, logs its pending error text, and turns
' heights, project settings and element properties into condition strings for the calculation.
' AppendRowNew copies the shared curValue into a new CountRecClass and stores it under the active
' QDDEorZDY mode's collection, keyed by category and then floor. It calls AddLogRecond, which
' consumes errInfo, and then clears curValue's per-component fields so the next component starts
' from a blank record. Several getters reload colProjectSettingFeature whenever
' IsSingleComponentCalc is set and otherwise reuse the stored one. GetTQD and GetJLCGZJCCondition
' read numbers from raw text or lookup arrays, and either return -1 or leave the ByRef outputs
' untouched when there is no input.
Imports Autodesk.Revit.DB
Imports CptLib
Imports LockClass
Imports Func
Imports RevitLib
Imports CPTCalc.BaseGirder
Partial Public Class BaseGraphy
    '进行计算
    '计算完成的工程量结果
    ''' <summary>
    ''' Files the current component under the active mode's collection, keyed by category and then
    ''' floor, and resets curValue for the next component.
    ''' </summary>
    Protected Sub AppendRowNew()
        ' insCpt is set before the result test, so it names the component even when nothing ends
        ' up stored.
        insCpt = "加入实体：" + curValue.cptClass + curValue.name + curValue.position
        ' Only a positive result is filed; a zero or negative result goes to the Else branch,
        ' which neither stores nor logs.
        If curValue.result > 0 Then
            ' The four mode branches run the same steps against different collections, and only
            ' this QDDE branch also clears prop. If QDDEorZDY matches no branch, nothing is stored
            ' and curValue is not reset.
            If QDDEorZDY = Mode.QDDE Then
                Dim res As Double = curValue.result
                Dim newItemcurValue As New CountRecClass
                ' The record stored below is this new object, not curValue itself, which is reused
                ' for the next component.
                newItemcurValue.SetValue(curValue)
                '第一步：加入到结果记录集
                If calcResult.Contains(newItemcurValue.cptClass) = False Then  '加入类别信息
                    ' Collection.Add throws on a duplicate key, so the category entry is created
                    ' only when Contains reports it missing.
                    calcResult.Add(New Collection, newItemcurValue.cptClass)
                End If
                '加入楼层信息
                Dim calcFloorDic As Collection = calcResult.Item(newItemcurValue.cptClass)
                If calcFloorDic.Contains(newItemcurValue.floorfrom) = False Then '加入楼层信息
                    ' The floor key is the string form of floorfrom, and the lookup on the next
                    ' step uses that same CStr form.
                    calcFloorDic.Add(New Collection, CStr(newItemcurValue.floorfrom))
                End If
                ' Items go into the floor collection without a key, so repeated components are
                ' kept side by side in insertion order.
                CType(calcFloorDic.Item(CStr(newItemcurValue.floorfrom)), Collection).Add(newItemcurValue)
                curValue.remark = ""
                curValue.pfid = 0
                ' Logging runs before the reset below so that errInfo is attached to this
                ' component, while class, name and position are still set.
                AddLogRecond(curValue.cptClass, curValue.name, curValue.position)
                curValue.formula = ""
                ' With result back at 0, calling this again without a new calculation files
                ' nothing and only clears fields.
                curValue.result = 0
                curValue.TQD = ""
                curValue.prop = ""
                curValue.col3DCheckDedContent = Nothing
                curValue.col3DCheckAddContent = Nothing
                curValue.checkHost = Nothing
                curValue.characteristic = Nothing
                curValue.CalcCount = Nothing
            ElseIf QDDEorZDY = Mode.ZDYDE Then
                ' Same steps as the QDDE branch, writing to calcZDYResult; prop is left as it is.
                Dim res As Double = curValue.result
                Dim newItemcurValue As New CountRecClass
                newItemcurValue.SetValue(curValue)
                '第一步：加入到结果记录集
                If calcZDYResult.Contains(newItemcurValue.cptClass) = False Then  '加入类别信息
                    calcZDYResult.Add(New Collection, newItemcurValue.cptClass)
                End If
                '加入楼层信息
                Dim calcFloorDic As Collection = calcZDYResult.Item(newItemcurValue.cptClass)
                If calcFloorDic.Contains(newItemcurValue.floorfrom) = False Then '加入楼层信息
                    calcFloorDic.Add(New Collection, CStr(newItemcurValue.floorfrom))
                End If
                CType(calcFloorDic.Item(CStr(newItemcurValue.floorfrom)), Collection).Add(newItemcurValue)
                curValue.remark = ""
                curValue.pfid = 0
                AddLogRecond(curValue.cptClass, curValue.name, curValue.position)
                curValue.formula = ""
                curValue.result = 0
                curValue.TQD = ""
                curValue.col3DCheckDedContent = Nothing
                curValue.col3DCheckAddContent = Nothing
                curValue.checkHost = Nothing
                curValue.characteristic = Nothing
                curValue.CalcCount = Nothing
            ElseIf QDDEorZDY = Mode.ZDYQD Then
                ' Same steps as the QDDE branch, writing to calcZDYQDResult; prop is left as it
                ' is.
                Dim res As Double = curValue.result
                Dim newItemcurValue As New CountRecClass
                newItemcurValue.SetValue(curValue)
                '第一步：加入到结果记录集
                If calcZDYQDResult.Contains(newItemcurValue.cptClass) = False Then  '加入类别信息
                    calcZDYQDResult.Add(New Collection, newItemcurValue.cptClass)
                End If
                '加入楼层信息
                Dim calcFloorDic As Collection = calcZDYQDResult.Item(newItemcurValue.cptClass)
                If calcFloorDic.Contains(newItemcurValue.floorfrom) = False Then '加入楼层信息
                    calcFloorDic.Add(New Collection, CStr(newItemcurValue.floorfrom))
                End If
                CType(calcFloorDic.Item(CStr(newItemcurValue.floorfrom)), Collection).Add(newItemcurValue)
                curValue.remark = ""
                curValue.pfid = 0
                AddLogRecond(curValue.cptClass, curValue.name, curValue.position)
                curValue.formula = ""
                curValue.result = 0
                curValue.TQD = ""
                curValue.col3DCheckDedContent = Nothing
                curValue.col3DCheckAddContent = Nothing
                curValue.checkHost = Nothing
                curValue.characteristic = Nothing
                curValue.CalcCount = Nothing
            ElseIf QDDEorZDY = Mode.Enterprise Then
                ' Same steps as the QDDE branch, writing to calcEnterpriseResult; prop is left as
                ' it is.
                Dim res As Double = curValue.result
                Dim newItemcurValue As New CountRecClass
                newItemcurValue.SetValue(curValue)
                '第一步：加入到结果记录集
                If calcEnterpriseResult.Contains(newItemcurValue.cptClass) = False Then  '加入类别信息
                    calcEnterpriseResult.Add(New Collection, newItemcurValue.cptClass)
                End If
                '加入楼层信息
                Dim calcFloorDic As Collection = calcEnterpriseResult.Item(newItemcurValue.cptClass)
                If calcFloorDic.Contains(newItemcurValue.floorfrom) = False Then '加入楼层信息
                    calcFloorDic.Add(New Collection, CStr(newItemcurValue.floorfrom))
                End If
                CType(calcFloorDic.Item(CStr(newItemcurValue.floorfrom)), Collection).Add(newItemcurValue)
                curValue.remark = ""
                curValue.pfid = 0
                AddLogRecond(curValue.cptClass, curValue.name, curValue.position)
                curValue.formula = ""
                curValue.result = 0
                curValue.TQD = ""
                curValue.col3DCheckDedContent = Nothing
                curValue.col3DCheckAddContent = Nothing
                curValue.checkHost = Nothing
                curValue.characteristic = Nothing
                curValue.CalcCount = Nothing
            End If
        Else
            ' This branch clears only result, remark, formula and the check and characteristic
            ' fields; pfid, TQD, prop and CalcCount keep their values.
            curValue.result = 0
            curValue.remark = ""
            curValue.formula = ""
            curValue.col3DCheckDedContent = Nothing
            curValue.col3DCheckAddContent = Nothing
            curValue.checkHost = Nothing
            curValue.characteristic = Nothing
        End If
    End Sub
    Public Sub AddLogRecond(ByVal className As String, ByVal name As String, ByVal position As String)
        ' Nothing is logged when errInfo is Nothing or empty. After a message is logged, errInfo
        ' is cleared so the same error is not attached to the next component.
        If errInfo Is Nothing = False AndAlso errInfo <> "" Then
            ' LogRecond is created on first use, and each message is added without a key.
            If LogRecond Is Nothing Then LogRecond = New Collection
            Dim tmpStr As String
            tmpStr = "构件类别：" + className + ",构件名称：" + name + ",构件位置：" + position + ",错误：" + errInfo
            LogRecond.Add(tmpStr)
            errInfo = ""
        End If
    End Sub
    ''' <summary>
    ''' Both collections get the item under the same calcItem key. A duplicate key makes Add throw,
    ''' and if only the second Add fails, the first collection keeps its item.
    ''' </summary>
    Sub AddResult(ByRef colItemResult As Collection, ByRef colCountQDResult As Collection, ByVal itemResult As Object, ByVal qdResult As Object, ByVal calcItem As String)
        colItemResult.Add(itemResult, calcItem)
        colCountQDResult.Add(qdResult, calcItem)
    End Sub
    ''' <summary>
    ''' Stores the same object in both collections under calcItem.
    ''' </summary>
    Sub AddResult(ByRef colItemResult As Collection, ByRef colCountQDResult As Collection, ByVal itemResult As Object, ByVal calcItem As String)
        colItemResult.Add(itemResult, calcItem)
        colCountQDResult.Add(itemResult, calcItem)
    End Sub
    ''' <summary>
    ''' CGConditions is read as ascending thresholds, with CGZJCConditions holding the matching
    ''' value at each index. An empty or Nothing threshold array, or a height at or below the first
    ''' threshold, leaves both ByRef outputs as the caller passed them.
    ''' </summary>
    Public Shared Sub GetJLCGZJCCondition(ByVal CGConditions() As Double, ByVal CGZJCConditions() As Double, ByVal height As Double, ByRef CGCondition As Double, ByRef CGZJCCondition As Double)
        If CGConditions Is Nothing OrElse CGConditions.Length = 0 Then
            Exit Sub
        End If
        Dim index As Integer = 0
        If height <= CGConditions(0) Then
        Else
            ' index ends as the lower threshold of the bracket that holds height. For
            ' {1000,2000,3000}: a height of 1500 gives 1000, 2500 gives 2000, and 3500 gives 3000.
            ' With a single threshold the loop never runs, so index stays 0.
            For i As Integer = 0 To CGConditions.Length - 2
                For j As Integer = i + 1 To CGConditions.Length - 1
                    If height > CGConditions(i) AndAlso height <= CGConditions(i + 1) Then
                        index = i
                        Exit For
                    ElseIf j = CGConditions.Length - 1 Then
                        index = j
                        Exit For
                    End If
                Next
                ' The scan stops once height falls within the current bracket. Otherwise a later i
                ' may overwrite index, as when 2500 first gets index 2 at i=0 and is corrected to
                ' 1 at i=1.
                If height <= CGConditions(i + 1) Then Exit For
            Next
            CGCondition = CGConditions(index)
            CGZJCCondition = CGZJCConditions(index)
        End If
    End Sub
    ''' <summary>
    ''' Returns "" when addFloorHeight is above Height. Otherwise the difference is divided by 1000
    ''' and rounded up through its text form: 3500-1000 gives 2.5, so the whole part 2 plus 1 makes
    ''' 3, while 3000-1000 gives 2 with no decimal point and stays 2.
    ''' </summary>
    Public Function GetAddfloor(ByVal Height As Integer, ByVal addFloorHeight As Integer) As String
        If addFloorHeight > Height Then
            Return ""
        End If
        Dim addNum As Double = (Height - addFloorHeight) / 1000
        Dim tmp As Integer
        If CStr(addNum).Contains(".") = False Then
            tmp = addNum
        Else
            tmp = CInt(CStr(addNum).Substring(0, CStr(addNum).IndexOf("."c))) + 1
        End If
        Return "増加範囲：" + CStr(tmp)
    End Function
    ''' <summary>
    ''' Same round-up through the text form as the overload above, but the divisor is condition. For
    ''' example, 2600/1200 is about 2.17, which becomes 3.
    ''' </summary>
    Public Function GetAddfloor(ByVal Height As Integer, ByVal addFloorHeight As Integer, ByVal condition As Double) As String
        If addFloorHeight > Height Then
            Return ""
        End If
        Dim addNum As Double = (Height - addFloorHeight) / condition
        Dim tmp As Integer
        If CStr(addNum).Contains(".") = False Then
            tmp = addNum
        Else
            tmp = CInt(CStr(addNum).Substring(0, CStr(addNum).IndexOf("."c))) + 1
        End If
        Return "増加範囲：" + CStr(tmp)
    End Function
    ''' <summary>
    ''' mode selects the rounding: 切り捨て floors, 切り上げ ceils and 四捨五入 rounds halves away from zero, so
    ''' 2.5 gives 2, 3 and 3. With any other mode, addNum keeps the caller's value and that value is
    ''' what the text shows.
    ''' </summary>
    Public Function GetAddfloor(ByVal Height As Integer, ByVal addFloorHeight As Integer, ByVal condition As Double, ByVal mode As String, ByRef addNum As Integer) As String
        If addFloorHeight > Height Then
            Return ""
        End If
        Dim dblAddNum As Double = (Height - addFloorHeight) / condition
        Select Case mode
            Case "切り捨て"

                addNum = Math.Floor(dblAddNum)
            Case "切り上げ"
                addNum = Math.Ceiling(dblAddNum)
            Case "四捨五入"
                addNum = Math.Round(dblAddNum, MidpointRounding.AwayFromZero)
        End Select
        Return "増加範囲：" + CStr(addNum)
    End Function
    ''' <summary>
    ''' The tests are strict greater-than, so exactly 6000 falls in the 4000 band and exactly 2000
    ''' in the lowest band.
    ''' </summary>
    Public Function GetWTFHW(ByVal tfHeight As Integer) As String
        If tfHeight > 6000 Then
            Return "浮土運搬距離6000m以上"
        ElseIf tfHeight > 4000 Then
            Return "浮土運搬距離4000m以上"
        ElseIf tfHeight > 2000 Then
            Return "浮土運搬距離2000m以上"
        Else
            Return "浮土運搬距離2000m"
        End If
    End Function
    Public Function GetDJKKWXS() As String
        ' For a single-component calculation the settings are fetched fresh; otherwise the
        ' already-loaded colProjectSettingFeature is used as is.
        If IsSingleComponentCalc Then
            colProjectSettingFeature = GetProjectSettingFeature()
        End If
        ' The condition is true only when the collection exists and holds the key.
        ' Short-circuiting keeps Contains from being called on Nothing, and "" is returned in
        ' every other case.
        If Not (colProjectSettingFeature Is Nothing OrElse Not colProjectSettingFeature.Contains("独立開口係数")) Then
            Return "独立開口係数　" + colProjectSettingFeature("独立開口係数").ToString
        End If
        Return ""
    End Function
    Public Function GetKCKWXS() As String
        If IsSingleComponentCalc Then
            colProjectSettingFeature = GetProjectSettingFeature()
        End If
        ' Same lookup as GetDJKKWXS but on the 控除面積 key; the returned text starts with the label
        ' literal written on the next line.
        If Not (colProjectSettingFeature Is Nothing OrElse Not colProjectSettingFeature.Contains("控除面積")) Then
            Return "独立開口係数　" + colProjectSettingFeature("控除面積").ToString
        End If
        Return ""
    End Function
    Public Function GetWTJX() As String
        If IsSingleComponentCalc Then
            colProjectSettingFeature = GetProjectSettingFeature()
        End If
        ' Returns "" when the settings are missing or lack the 係数 key.
        If Not (colProjectSettingFeature Is Nothing OrElse Not colProjectSettingFeature.Contains("係数")) Then
            Return "浮土係数　" + colProjectSettingFeature("係数")
        End If
        Return ""
    End Function
    ''追加情報からマル専属性共通を判断して地業種類を取得
    Public Function GetTRLB(ByVal tfElem As Element) As String
        ' The element's own property takes priority, and the project setting under the same key is
        ' used only when that property comes back as Nothing.
        If IsSingleComponentCalc Then
            colProjectSettingFeature = GetProjectSettingFeature()
        End If
        '優先採用は族である。地業種類：砂利
        Dim tmp As String = RevitDBOClass.GetProperValue(tfElem, m_doc, RevitDBOClass.revit_知域分類)
        ' An empty string is not Nothing, so it still wins over the project setting and yields the
        ' label with no text after it.
        If tmp IsNot Nothing Then
            Return "地業種類：" & tmp
        Else
            If Not (colProjectSettingFeature Is Nothing OrElse Not colProjectSettingFeature.Contains(RevitDBOClass.revit_知域分類)) Then
                Return "地業種類：" + colProjectSettingFeature(RevitDBOClass.revit_知域分類)
            End If
        End If
        Return ""
    End Function
    ''判断是否是マル
    Public Function IsMs(ByVal strMSX As String) As Boolean
        ' True only for exactly the single character 〇; Nothing, empty or any other text gives
        ' False.
        If strMSX Is Nothing OrElse strMSX.Length = 0 Then
            Return False
        Else
            If strMSX = "〇" Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''再生板名称の置換え
    Public Function ReplaceName(ByVal name As String) As String
        ' Nothing or empty input returns "" before any replacement.
        If name Is Nothing OrElse name.Length = 0 Then
            Return ""
        End If
        ' The replacements first bring several spellings down to the two markers 't' and '*',
        ' which the loop below then works with.
        name = name.Replace("т", "t")
        name = name.Replace("×", "*")
        name = name.Replace("○H＝", "t")
        name = name.Replace("○H=", "*")
        Dim newName As String = String.Empty
        Try
            If name.Contains("t") Then
                Dim intPos1 As Double = Integer.MaxValue, intPos2 As Double = Integer.MaxValue
                Dim intShift As Integer = 0
                ' Characters other than the markers are copied to newName. When a 't' and a later
                ' '*' have both been seen, the text between them decides what is reinserted: for
                ' "t12*3" the digits "12" bring back 't' at 0 and 'H＝' after them, giving
                ' "t12H＝3".
                For i As Integer = 0 To name.Length - 1
                    If name(i) = "t" Then
                        If intPos1 = Integer.MaxValue Then intPos1 = i
                    ElseIf name(i) = "*" Then
                        If intPos2 = Integer.MaxValue Then intPos2 = i
                    Else
                        newName += name(i)
                    End If
                    If intPos1 <> Integer.MaxValue AndAlso intPos2 <> Integer.MaxValue Then
                        ' If the '*' comes before the 't', the length here is negative, Substring
                        ' throws, and the catch returns the normalized name.
                        Dim subStr As String = name.Substring(intPos1 + 1, intPos2 - intPos1 - 1)
                        If subStr IsNot Nothing AndAlso subStr.Length > 0 Then
                            If IsNumeric(subStr) Then
                                newName = newName.Insert(intPos1 + intShift, "t")
                                newName = newName.Insert(intPos2 + intShift, "H＝")
                                ' A numeric pair drops two marker characters and inserts three, so
                                ' the positions of later pairs shift right by one. A non-numeric
                                ' pair swaps two for two and adds no shift.
                                intShift += 1
                            Else
                                newName = newName.Insert(intPos1 + intShift, "t")
                                newName = newName.Insert(intPos2 + intShift, "*")
                            End If
                        End If
                        intPos1 = Integer.MaxValue
                        intPos2 = Integer.MaxValue
                    End If
                Next
            Else
                newName = name
            End If
        Catch ex As Exception
            newName = name
        End Try
        ' If every character was a marker, newName is empty and the normalized name is returned
        ' instead.
        If newName.Length <= 0 Then
            newName = name
        End If
        Return newName
    End Function
    ''获取全断面信息
    Public Sub GetTQD(ByVal curElem As Element, ByVal TQQType As String, ByRef TQD As Integer, ByRef KSDJ As Integer, ByRef strMSX As String, Optional ByRef HNTType As String = "")
        ' When IsIndividualComponentCalc is set, nothing is read and TQD, KSDJ and strMSX keep the
        ' caller's values.
        If Not IsIndividualComponentCalc Then
            Dim tmpTQD As String = ""
            Dim tmpKSDJ As String = ""
            GetPrjProperQDValue(m_doc, curElem, tmpTQD, HNTType, strMSX, tmpKSDJ)
            '设置全断面
            If tmpTQD Is Nothing OrElse tmpTQD = "" OrElse tmpTQD = "(空白)" Then
                TQD = -1
            Else
                Dim itemStr As String = ""
                If tmpTQD.Length > 0 Then
                    If IsNumeric(tmpTQD) Then
                        TQD = tmpTQD
                    Else
                        ' After each 't' or 'T', digits are gathered and the inner loop stops at
                        ' the first non-digit that follows at least one digit. Non-digits before
                        ' any digit are skipped, so "tX20" yields 20 and "A-t150" yields 150.
                        For i As Integer = 0 To tmpTQD.Length - 1
                            Dim breakWhile As Boolean = False
                            Dim tmpChar As String = tmpTQD.Substring(i, 1)
                            If tmpChar = "t" Or tmpChar = "T" Then
                                For j As Integer = i + 1 To tmpTQD.Length - 1
                                    tmpChar = tmpTQD.Substring(j, 1)
                                    If IsNumeric(tmpChar) Then
                                        itemStr += tmpChar
                                    ElseIf IsNumeric(itemStr) Then
                                        TQD = itemStr
                                        breakWhile = True
                                        Exit For
                                    End If
                                Next
                                If breakWhile Then
                                    Exit For
                                End If
                            End If
                        Next
                        ' This line sets the final TQD from the gathered digits, overriding the
                        ' assignment inside the loop; text with no digits after a 't' gives -1.
                        TQD = If(IsNumeric(itemStr), CInt(itemStr), -1)
                    End If
                Else
                    TQD = -1
                End If
            End If
            '设置开始深度
            If tmpKSDJ Is Nothing OrElse tmpKSDJ = "" OrElse tmpKSDJ = "(空白)" Then
                KSDJ = -1
            Else
                Dim itemKSDJStr As String = ""
                If tmpKSDJ.Length > 0 Then
                    If IsNumeric(tmpKSDJ) Then
                        KSDJ = tmpKSDJ
                    Else
                        ' Unlike the TQD scan, the first non-digit after 'h' or 'H' ends the inner
                        ' loop even when no digit has been gathered yet. So "h1500" gives 1500,
                        ' but "H=1500" gives -1 unless a later 'h' is followed directly by digits.
                        For i As Integer = 0 To tmpKSDJ.Length - 1
                            Dim blBreak As Boolean = False
                            Dim tmpChar As String = tmpKSDJ.Substring(i, 1)
                            If tmpChar = "h" Or tmpChar = "H" Then
                                For j As Integer = i + 1 To tmpKSDJ.Length - 1
                                    tmpChar = tmpKSDJ.Substring(j, 1)
                                    If IsNumeric(tmpChar) Then
                                        itemKSDJStr += tmpChar
                                    ElseIf IsNumeric(itemKSDJStr) Then
                                        KSDJ = itemKSDJStr
                                        blBreak = True
                                        Exit For
                                    Else
                                        Exit For
                                    End If
                                Next
                                If blBreak Then
                                    Exit For
                                End If
                            End If
                        Next
                        ' The gathered digits set the final KSDJ, and -1 is used when none were
                        ' found.
                        KSDJ = If(IsNumeric(itemKSDJStr), CInt(itemKSDJStr), -1)
                    End If
                Else
                    KSDJ = -1
                End If
            End If
        End If
    End Sub
End Class
