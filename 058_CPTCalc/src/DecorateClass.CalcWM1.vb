' Computes the wall-face quantities of the current element curEle and stores one result per
' configured subclass name into two parallel sets, wmColRltDe and wmColRltQd. CalcWM1 first
' derives the base area and its formula text (from CurGraphy for standard boards, from the area
' returned by IsStanderBoard otherwise), the slope factor xs and the hole deductions, using the
' two "吊顶高度" values as area thresholds for the De and Qd sides. It then builds one characteristic
' text and walks the subclass names, choosing for each name between user-defined rules, deduction
' checks and added-quantity lists. GetWmHoleArea supplies the deduction totals and their formula
' text, and IsAllJqHeightsEquals checks that the second item of every eight-item record in a flat
' list is equal. The instance state CalcWM1 reads, such as curEle, CurGraphy, m_doc, isQDDERule
' and the DedMcm precision fields, has to be set before it runs.
Imports NPOI.HSSF.UserModel
Imports System.Management
Imports DevExpress.XtraEditors


Imports BaoWenFrmModify.Datas
Imports DevExpress.XtraEditors.Container
Imports System.Collections.Generic
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.IFC
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports System.Math
Imports Autodesk.Revit.Utility
Imports Autodesk.Revit
Imports Microsoft.SqlServer
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.Collections.ObjectModel
Imports System.IO.Compression


Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList.Columns
Imports System.Data.OleDb
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports CadLib
Imports CptLib

Partial Public Class DecorateClass : Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 墙面
    ''' </summary>
    Private Sub CalcWM1()
        ' listBoard holds the boards related to this wall; it is only read by
        ' GetLDMHoleAreaByEntity and GetWmHoleArea, which look for board pieces overlapping the
        ' wall outline.
        Dim listBoard = GetWMRelationBoard(colFloor, curEle)
        Dim bwArea As Double = 0
        Dim lsFace As New List(Of Face)
        ' IsStanderBoard picks the area path: when it returns False, bwArea (filled by the call)
        ' becomes the wall area, xs stays 1 and no hole deduction is computed, so both deduction
        ' totals stay 0.
        Dim bStander As Boolean = IsStanderBoard(curEle, bwArea, lsFace)
        Dim xs As Double = 1
        If bStander Then
            ' The slope factor is rounded to three decimals before any use, so the formula text
            ' and the numeric results share one value; for example 1.15470 becomes 1.155.
            xs = GetWMXs(curEle)
            xs = Math.Round(xs, 3)

        End If
        Dim wmArea As Double = 0
        Dim wmFormula As String = ""
        If bStander Then
            Dim wmw As Double = 0
            Dim wmh As Double = 0
            ' When CalcArea can report width and height, the formula shows each divided by 1000
            ' joined by "*", so 3000 and 2800 appear as 3 and 2.8; otherwise only the area divided
            ' by 1000*1000 is shown.
            If BaseGraphy.CalcArea(CurGraphy, wmw, wmh, wmArea) Then
                wmFormula = CTDbl(wmw / 1000) + "*" + CTDbl(wmh / 1000)
            Else
                wmFormula = CTDbl(wmArea / 1000 / 1000)
            End If

        Else
            wmArea = bwArea
            wmFormula = CTDbl(bwArea / 1000 / 1000)
        End If
        Dim colObjHole As Collection = Nothing
        Dim holeBlock As Collection = Nothing
        ' GetHoleObj returns the hole blocks and fills colObjHole; GetWmHoleArea later receives
        ' holeBlock as its hole list and colObjHole as the collection it appends overlapping board
        ' pieces to.
        holeBlock = GetHoleObj(m_doc, m_app, curEle, colObjHole)

        Dim begin_height As Double = 0
        Dim end_height As Double = 0
        Dim ceilDesc As String = "吊顶高度"
        ' Both "吊顶高度" values are multiplied by 1000*1000 wherever they are used below and act as
        ' minimum areas, since GetWmHoleArea deducts only pieces strictly larger; the begin value
        ' feeds the De side and the end value the Qd side.
        GetConditionValue(ceilDesc, begin_height, end_height)

        Dim begin_height_qd As Double = 0
        Dim end_height_qd As Double = 0
        ' This pair is never used as an area threshold; it goes to CalcWnQjArea and CalcWnFSArea,
        ' and its two ends must be equal for those branches to share one result.
        GetConditionValue("吊顶结束端部扣减", begin_height_qd, end_height_qd)
        Dim wmHeight As Double = 0
        Dim wmDesc As String = ""
        ' wmHeight from the "墙面离地高度" parameter is only passed on to CalcWnQjArea and CalcWnFSArea.
        Call RoomDecorateClass.GetParamHeight(curEle, "墙面离地高度", wmHeight, wmDesc)

        Dim colJsj As Collection = New Collection()
        Dim colJsjFace As Collection = New Collection()
        ' colJsj, filled by this call, is what GetLDMHoleAreaByEntity receives below.
        Dim jsjArea As Double = CalcJSJArea(colLDMJSJ, 300000, colJsj, colJsjFace)

        Dim formulaHole As String = ""       '墙面扣减总面积
        Dim formulaHole_qd As String = ""    '墙面扣减总面积 (墙面3米扣减）

        If bStander Then

            Dim colHole1 As Collection = Nothing
            Dim colHole2 As Collection = Nothing
            ' When the two thresholds agree within PRECISION, the deduction text is computed once
            ' and reused for the Qd side; otherwise each side gets its own threshold.
            If Math.Abs(begin_height - end_height) < PRECISION Then

                Call GetLDMHoleAreaByEntity(curEle, CurGraphy, colObjHole, listBoard, begin_height * 1000 * 1000, colJsj, formulaHole, colHole1)
                formulaHole_qd = formulaHole
                colHole2 = colHole1
            Else
                Call GetLDMHoleAreaByEntity(curEle, CurGraphy, colObjHole, listBoard, begin_height * 1000 * 1000, colJsj, formulaHole, colHole1)
                Call GetLDMHoleAreaByEntity(curEle, CurGraphy, colObjHole, listBoard, end_height * 1000 * 1000, colJsj, formulaHole_qd, colHole2)
            End If
        End If

        Dim wmHoleArea_Standard As Double = 0 '标准墙面扣减总面积不乘放坡系数
        Dim wmHoleArea_Standard_qd As Double = 0 '标准墙面扣减总面积不乘放坡系数(墙面3米扣减）

        If bStander Then
            ' GetWmHoleArea assigns formulaHole and formulaHole_qd whenever CurGraphy is set,
            ' replacing the text from GetLDMHoleAreaByEntity; only with CurGraphy Nothing does the
            ' earlier text remain, with a deduction of 0. Both calls append board pieces to the
            ' same colObjHole, so the second call also sees those added by the first.
            wmHoleArea_Standard = GetWmHoleArea(CurGraphy, holeBlock, colObjHole, begin_height * 1000 * 1000, listBoard, formulaHole)
            wmHoleArea_Standard_qd = GetWmHoleArea(CurGraphy, holeBlock, colObjHole, end_height * 1000 * 1000, listBoard, formulaHole_qd)
        End If
        Dim colFormula As New Collection
        Dim colFormual_qd As New Collection
        Dim intWallpfid As Integer
        intWallpfid = GetIntWallpfid()
        ' Each name returned here becomes a key in wmColRltDe and wmColRltQd, so a repeated name
        ' would make Collection.Add throw.
        Dim sideViewCount As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim wmColRltDe As New Collection
        Dim wmColRltQd As New Collection
        Dim wallType As String = ElevationLib.MemoryProperDataClass.CurType

        Dim condtionValue As String = String.Empty
        Dim characteristic As String = ""
        AddCharacteristic(curEle, characteristic)

        ' The roughness value is read from the element's type, not from the instance.
        Dim wmAreaAV As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), "粗糙系数", m_doc)

        AddCharacteristic("粗糙系数", wmAreaAV, characteristic)

        ' The slope angle is acos(1/xs) in degrees: xs = 1 gives 0 and xs = 2 gives 60; an xs
        ' below 1 makes Math.Acos return NaN.
        Dim acos As Double = CTDbl(Math.Acos(1 / xs) * 180 / Math.PI)
        Call AddCharacteristic("放坡角度", CStr(acos), characteristic)
        AddAnnotation(curEle, characteristic)

        ' Each pass prepares a De result and a Qd result with the same characteristic, remark and
        ' pfid; when both sides would be computed identically, a branch stores one object in both
        ' sets instead.
        For Each strClassName As String In sideViewCount
            Dim midResult As New Collection
            Dim colResult As New CalcResult

            colResult.characteristic = characteristic
            colResult.remark = GetRemark(curEle, curValue.cptClass, strClassName)
            colResult.pfid = intWallpfid
            Dim colResult_qd As New CalcResult
            colResult_qd.characteristic = characteristic
            colResult_qd.remark = GetRemark(curEle, curValue.cptClass, strClassName)
            colResult_qd.pfid = intWallpfid

            Select Case strClassName
                Case "墙面", ""

                    ' Sharing one result needs GetUserDefineRule to succeed and the begin and end
                    ' thresholds to be exactly equal, stricter than the PRECISION test above; a
                    ' False from GetUserDefineRule also takes the separate path.
                    If isQDDERule Then

                        Dim listDe As ArrayList = Nothing
                        Dim listQd As ArrayList = Nothing
                        If GetUserDefineRule(wallType, strClassName, listDe, listQd) AndAlso begin_height = end_height Then
                            CalcWmArea(wmArea, wmFormula, xs, listDe, wmHoleArea_Standard, formulaHole, colResult, strClassName)

                            wmColRltDe.Add(colResult, strClassName)
                            wmColRltQd.Add(colResult, strClassName)
                            Continue For

                        Else
                            CalcWmArea(wmArea, wmFormula, xs, listDe, wmHoleArea_Standard, formulaHole, colResult, strClassName)
                            CalcWmArea(wmArea, wmFormula, xs, listQd, wmHoleArea_Standard_qd, formulaHole_qd, colResult_qd, strClassName)
                            wmColRltDe.Add(colResult, strClassName)
                            wmColRltQd.Add(colResult_qd, strClassName)
                            Continue For

                        End If
                    End If

                    ' Without isQDDERule the result comes from GetDedectionsCheckContent and the
                    ' same object is stored for both sides.
                    GetDedectionsCheckContent(curEle, midResult, ElevationLib.MemoryProperDataClass.CurType, strClassName, colResult)
                    wmColRltDe.Add(colResult, strClassName)
                    wmColRltQd.Add(colResult, strClassName)
                Case "墙裙"
                    ''墙裙

                    Dim midResultDe As New Collection
                    Dim midResultQd As New Collection
                    If isQDDERule Then
                        Dim listDe As ArrayList = Nothing
                        Dim listQd As ArrayList = Nothing
                        If GetUserDefineRule(wallType, strClassName, listDe, listQd) AndAlso begin_height = end_height Then
                            CalcWmArea(wmArea, wmFormula, xs, listDe, wmHoleArea_Standard, formulaHole, colResult, strClassName)
                            ' The Qd side starts as colResult.Copy(), and both objects are handed
                            ' to GetXsPly, which fills midResultDe and midResultQd.
                            colResult_qd = colResult.Copy()
                        Else
                            CalcWmArea(wmArea, wmFormula, xs, listDe, wmHoleArea_Standard, formulaHole, colResult, strClassName)
                            CalcWmArea(wmArea, wmFormula, xs, listQd, wmHoleArea_Standard_qd, formulaHole_qd, colResult_qd, strClassName)

                        End If

                    End If
                    GetXsPly(strClassName, colResult, colResult_qd, midResultDe, midResultQd, characteristic)

                    ' midResultQd is stored in the De set and midResultDe in the Qd set; the "角线"
                    ' branch uses the same pairing, where midResultQd holds the items computed
                    ' from the De list.
                    wmColRltDe.Add(midResultQd, strClassName)
                    wmColRltQd.Add(midResultDe, strClassName)
                Case "墙围", ""
                    '墙围
                    Dim midResultSide As New Collection
                    If isQDDERule Then
                        Dim listDe As ArrayList = Nothing
                        Dim listQd As ArrayList = Nothing
                        ' Sharing one result here also needs DedMcmPRECISION to equal
                        ' DedMcmPRECISIONQD and the "吊顶结束端部扣减" pair to be equal; otherwise the Qd
                        ' side uses DedMcmPRECISIONQD and end_height_qd.
                        If GetUserDefineRule(wallType, strClassName, listDe, listQd) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD AndAlso begin_height = end_height AndAlso begin_height_qd = end_height_qd Then
                            CalcWnQjArea(wmArea, xs, wmFormula, listDe, wmHoleArea_Standard, formulaHole, DedMcmPRECISION, colResult, strClassName, wmHeight, begin_height_qd)
                            wmColRltDe.Add(colResult, strClassName)
                            wmColRltQd.Add(colResult, strClassName)
                            Continue For
                        Else
                            CalcWnQjArea(wmArea, xs, wmFormula, listDe, wmHoleArea_Standard, formulaHole, DedMcmPRECISION, colResult, strClassName, wmHeight, begin_height_qd)
                            CalcWnQjArea(wmArea, xs, wmFormula, listQd, wmHoleArea_Standard_qd, formulaHole_qd, DedMcmPRECISIONQD, colResult_qd, strClassName, wmHeight, end_height_qd)
                            wmColRltDe.Add(colResult, strClassName)
                            wmColRltQd.Add(colResult_qd, strClassName)
                            Continue For
                        End If

                    End If

                    GetDedectionsCheckContent(curEle, midResult, ElevationLib.MemoryProperDataClass.CurType, strClassName, colResult)
                    GetSideFaceCheckContent(midResultSide, colResult)
                    wmColRltDe.Add(colResult, strClassName)
                    wmColRltQd.Add(colResult, strClassName)
                Case "腰线"
                    '腰线
                    Dim listDe As ArrayList = Nothing
                    Dim listQd As ArrayList = Nothing
                    ' Unlike the other branches, "腰线" applies the user rules even when isQDDERule
                    ' is False, and every path ends with Continue For.
                    If GetUserDefineRule(wallType, strClassName, listDe, listQd) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD AndAlso begin_height = end_height AndAlso begin_height_qd = end_height_qd Then
                        CalcWnFSArea(wmArea, xs, wmFormula, listDe, wmHoleArea_Standard, formulaHole, DedMcmPRECISION, colResult, strClassName, wmHeight, begin_height_qd)


                        wmColRltDe.Add(colResult, strClassName)
                        wmColRltQd.Add(colResult, strClassName)
                        Continue For
                    Else
                        CalcWnFSArea(wmArea, xs, wmFormula, listDe, wmHoleArea_Standard, formulaHole, DedMcmPRECISION, colResult, strClassName, wmHeight, begin_height_qd)
                        CalcWnFSArea(wmArea, xs, wmFormula, listQd, wmHoleArea_Standard_qd, formulaHole_qd, DedMcmPRECISIONQD, colResult_qd, strClassName, wmHeight, end_height_qd)
                        wmColRltDe.Add(colResult, strClassName)
                        wmColRltQd.Add(colResult_qd, strClassName)
                        Continue For

                    End If

                Case "角线"

                    Dim midResultDe As New Collection
                    Dim midResultQd As New Collection
                    If isQDDERule Then
                        Dim listDe As Collection = Nothing
                        Dim listQd As Collection = Nothing
                        ' listDe and listQd come back as flat pairs: an odd position holds a value
                        ' read with CDbl, the next position the key its result is stored under.
                        ' Each list needs an even count, since position n + 1 is read for every
                        ' odd n.
                        Call GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, strClassName, "添加工程量", listDe, listQd)
                        Dim listRltDe As ArrayList = Nothing
                        Dim listRltQd As ArrayList = Nothing
                        If GetUserDefineRule(wallType, strClassName, listRltDe, listRltQd) Then

                            ' colTemp caches one result per value string, so for listDe = 100, A,
                            ' 100, B the value 100 is computed once, stored under A, and a copy of
                            ' the cached result is stored under B. The cache is shared by both
                            ' loops, so a Qd value already seen in listDe reuses the result
                            ' computed with listRltDe.
                            Dim colTemp As New Collection
                            If listDe.Count > 0 Then
                                Dim m As Integer = listDe.Count
                                Dim n As Integer = 1
                                Do While n <= m
                                    If colTemp.Contains(CStr(listDe(n))) Then

                                        colResult_qd = colTemp(listDe(n)).Copy()
                                        ' Keys must be unique within a list, or Collection.Add
                                        ' throws.
                                        midResultQd.Add(colResult_qd.Copy(), CStr(listDe(n + 1)))
                                    Else

                                        Dim dblResult As Double = CDbl(listDe(n))
                                        CalcWmGeReVol(dblResult, wmArea, xs, wmFormula, listRltDe, wmHoleArea_Standard, formulaHole, colResult_qd)
                                        midResultQd.Add(colResult_qd.Copy(), CStr(listDe(n + 1)))

                                        colTemp.Add(colResult_qd.Copy(), CStr(listDe(n)))

                                    End If
                                    n = n + 2

                                Loop
                            End If

                            If listQd.Count > 0 Then
                                Dim m As Integer = listQd.Count
                                Dim n As Integer = 1
                                Do While n <= m
                                    If colTemp.Contains(CStr(listQd(n))) Then
                                        colResult = colTemp(listQd(n)).Copy()
                                        midResultDe.Add(colResult.Copy(), CStr(listQd(n + 1)))
                                    Else
                                        Dim dblResult As Double = CDbl(listQd(n))
                                        CalcWmGeReVol(dblResult, wmArea, xs, wmFormula, listRltQd, wmHoleArea_Standard, formulaHole, colResult)
                                        midResultDe.Add(colResult.Copy(), CStr(listQd(n + 1)))
                                        colTemp.Add(colResult.Copy(), CStr(listQd(n)))
                                    End If
                                    n = n + 2

                                Loop
                            End If

                            wmColRltDe.Add(midResultQd, strClassName)
                            wmColRltQd.Add(midResultDe, strClassName)
                            Continue For
                        Else

                            ' When GetUserDefineRule returns False, each list gets its own cache,
                            ' so Qd values are computed with listRltQd.
                            Dim colTempDe As New Collection
                            If listDe.Count > 0 Then
                                Dim m As Integer = listDe.Count
                                Dim n As Integer = 1
                                Do While n <= m
                                    If colTempDe.Contains(CStr(listDe(n))) Then
                                        colResult_qd = colTempDe(listDe(n)).Copy()
                                        midResultQd.Add(colResult_qd.Copy(), CStr(listDe(n + 1)))
                                    Else
                                        Dim dblResult As Double = CDbl(listDe(n))
                                        CalcWmGeReVol(dblResult, wmArea, xs, wmFormula, listRltDe, wmHoleArea_Standard, formulaHole, colResult_qd)
                                        midResultQd.Add(colResult_qd.Copy(), CStr(listDe(n + 1)))
                                        colTempDe.Add(colResult_qd.Copy(), CStr(listDe(n)))
                                    End If
                                    n = n + 2

                                Loop
                            End If

                            Dim colTempQd As New Collection
                            If listQd.Count > 0 Then
                                Dim m As Integer = listQd.Count
                                Dim n As Integer = 1
                                Do While n <= m
                                    If colTempQd.Contains(CStr(listQd(n))) Then
                                        colResult = colTempQd(listQd(n)).Copy()
                                        midResultDe.Add(colResult.Copy(), CStr(listQd(n + 1)))
                                    Else
                                        Dim dblResult As Double = CDbl(listQd(n))
                                        CalcWmGeReVol(dblResult, wmArea, xs, wmFormula, listRltQd, wmHoleArea_Standard, formulaHole, colResult)
                                        midResultDe.Add(colResult.Copy(), CStr(listQd(n + 1)))
                                        colTempQd.Add(colResult.Copy(), CStr(listQd(n)))
                                    End If
                                    n = n + 2

                                Loop
                            End If

                            wmColRltDe.Add(midResultQd, strClassName)
                            wmColRltQd.Add(midResultDe, strClassName)
                            Continue For
                        End If

                    End If

                    ' Reached only without isQDDERule, because every "角线" path under isQDDERule
                    ' ends with Continue For. listAdded comes from GetQDAddValue and listAddedDe
                    ' from GetItemAddValue, both in the same value/key pair layout.
                    Dim i As Integer = 0
                    Dim listAdded As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, strClassName, "添加工程量")
                    Dim j As Integer = 0
                    Dim listAddedDe As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, strClassName, "添加工程量")

                    Dim listRule As ArrayList = GetUserDefineRule(wallType, strClassName)
                    Dim add As Double = 0
                    Dim addFormual As String = String.Empty
                    ' The Qd side subtracts the hole deduction only when the rule list contains
                    ' "墙面"; the De loop below always subtracts it.
                    If (Not listRule Is Nothing) AndAlso listRule.Count > 0 Then
                        If listRule.Contains("墙面") Then
                            add = wmHoleArea_Standard
                            addFormual = formulaHole
                        End If
                    End If
                    If listAdded.Count > 0 Then
                        Dim m As Integer = listAdded.Count
                        Dim n As Integer = 1
                        Do While n <= m

                            ' CInt rounds a fractional value to the nearest integer before it
                            ' scales the area.
                            i = CInt(listAdded(n))
                            colResult.formula = ""
                            colResult.result = 0
                            If (Math.Abs(xs - 1) < 0.00001) Then
                                colResult.formula = "*" + wmFormula + addFormual + "*" + CTDbl(i / 1000)
                            Else
                                colResult.formula = "*" + wmFormula + addFormual + "*" + CTDbl(i / 1000) + "*" + CTDbl(xs)
                            End If

                            ' For wmArea = 12,000,000, add = 2,000,000, xs = 1 and i = 50 the
                            ' result is (12 - 2) * 1 * 50 / 1000 = 0.5. The formula text begins
                            ' with "*" and appends xs only when it differs from 1.
                            colResult.result = CDbl((wmArea / 1000 / 1000 - add / 1000 / 1000) * xs * i / 1000)
                            ' colResult.Copy() is stored, since colResult itself is reset and
                            ' refilled on the next pass.
                            midResultDe.Add(colResult.Copy(), CStr(listAdded(n + 1)))
                            n = n + 2

                        Loop
                    End If
                    If listAddedDe.Count > 0 Then
                        Dim m As Integer = listAddedDe.Count
                        Dim n As Integer = 1
                        Do While n <= m

                            j = CInt(listAddedDe(n))
                            colResult_qd.formula = ""
                            colResult_qd.result = 0
                            If (Math.Abs(xs - 1) < 0.00001) Then
                                colResult_qd.formula = "*" + wmFormula + formulaHole + "*" + CTDbl(j / 1000)
                            Else
                                colResult_qd.formula = "*" + wmFormula + formulaHole + "*" + CTDbl(j / 1000) + "*" + CTDbl(xs)
                            End If

                            ' Same calculation with the full deduction and formulaHole; with the
                            ' numbers above and j = 20 the result is 0.2.
                            colResult_qd.result = CDbl((wmArea / 1000 / 1000 - wmHoleArea_Standard / 1000 / 1000) * xs * j / 1000)
                            midResultQd.Add(colResult_qd.Copy(), CStr(listAddedDe(n + 1)))
                            n = n + 2

                        Loop
                    End If


                    wmColRltDe.Add(midResultQd, strClassName)
                    wmColRltQd.Add(midResultDe, strClassName)


                    Continue For
                ' Unmatched class names only clear colResult; nothing is stored for them.
                Case Else
                    colResult.formula = ""
                    colResult.result = 0
            End Select

        Next

        ' The two sets are passed on only under isQDDERule: GetItemResult runs on each with its
        ' own mode, then GetQDResult on both and GetEnterpriseResult on the Qd set.
        If isQDDERule Then
            GetItemResult(wmColRltDe, BaseGraphy.Mode.ZDYDE)
            GetItemResult(wmColRltQd, BaseGraphy.Mode.ZDYQD)

            GetQDResult(wmColRltDe, wmColRltQd)
            GetEnterpriseResult(wmColRltQd)
        End If
    End Sub
    ''' <summary>
    ''' Reads param as records of eight items and checks that the second item of each record is
    ''' equal, so 16 items compare param(2) with param(10). Checking neighbours is enough because
    ''' equality carries through the chain; the comparison is exact, with no tolerance.
    ''' </summary>
    Private Function IsAllJqHeightsEquals(ByVal param As Collection) As Boolean
        If param Is Nothing OrElse param.Count = 0 Then Return True
        Dim vArr() As Double = Nothing
        ' Each record must reach position i + 1, and the array grows by one slot per record
        ' through ReDim Preserve.
        For i = 1 To param.Count Step 8
            If vArr Is Nothing Then
                ReDim vArr(0)
            Else
                ReDim Preserve vArr(UBound(vArr) + 1)
            End If
            vArr(UBound(vArr)) = param(i + 1)
        Next
        ' No records returns True. A single record also returns True, because no pair is ever
        ' compared.
        If vArr Is Nothing Then Return True
        Dim bResult As Boolean = True
        ' The first unequal neighbour ends the loop with False.
        For j = 0 To UBound(vArr)
            If j + 1 <= UBound(vArr) Then
                If vArr(j) = vArr(j + 1) Then
                    bResult = True
                Else
                    bResult = False
                    Exit For
                End If
            End If
        Next
        Return bResult
    End Function
    ''' <summary>
    ''' Returns the summed deduction area in the units of CalcArea and writes its formula text to
    ''' formula. Two sources add up: hole blocks in colObjHole larger than condition and, when
    ''' listBoard is set, overlap pieces whose element class is "门".
    ''' </summary>
    Private Function GetWmHoleArea(ByVal wmAreaGraphy As GraphicsBlock, ByVal colObjHole As Collection, ByVal colHoleParam As Collection, ByVal condition As Double, listBoard As List(Of Element), ByRef formula As String) As Double
        ' With no outline the result is 0 and formula is left untouched, so the caller keeps
        ' whatever text it already held.
        If wmAreaGraphy Is Nothing Then Return 0
        Dim holeArea As Double = 0
        Dim topHeight As Double = 0
        Dim bottonHeight As Double = 0
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, topHeight, bottonHeight)
        Dim strHoleFormula As String = ""
        If Not colObjHole Is Nothing AndAlso colObjHole.Count > 0 Then
            For Each childHole As GraphicsBlock In colObjHole
                Dim areaHole As Double = childHole.CalcArea
                Dim subHoleFormula As String = ""
                Call CalcArea(childHole, subHoleFormula)
                ' Only holes strictly above condition count: with condition 1,000,000, holes of
                ' 3,000,000 and 500,000 add 3,000,000 and one formula term.
                If areaHole > condition Then
                    strHoleFormula = strHoleFormula + subHoleFormula + "+"
                    holeArea = holeArea + areaHole
                End If
            Next
            '计算总的扣除墙裙、墙面面积：

            If Not strHoleFormula Is Nothing AndAlso strHoleFormula.Length > 0 Then strHoleFormula = "扣减（" + strHoleFormula.Substring(0, strHoleFormula.Length - 1) + "）"
        End If

        Dim subHoleFormula2 As String = ""
        If Not listBoard Is Nothing Then
            ' tmpCol is the caller's collection itself, so board pieces added below remain after
            ' return and are seen again by a later call with the same collection.
            Dim tmpCol As Collection = colHoleParam

            For Each boardTemp As Element In listBoard
                Dim colAreas As Collection = BoardClass.GetBoardEdgeColl(m_doc, m_app, boardTemp)
                If Not colAreas Is Nothing AndAlso colAreas.Count <> 0 Then
                    For Each coltemp As Collection In colAreas
                        Dim graphyTemp As GraphicsBlock = Nothing
                        Graphics2DLib.Graphics2D.GetGraphyByObjCol(coltemp, graphyTemp)
                        If Not graphyTemp Is Nothing Then
                            ' A board outline is kept when it overlaps the wall outline and its
                            ' area exceeds condition; it receives the wall's own top and bottom
                            ' heights, not the board's.
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(wmAreaGraphy, graphyTemp) AndAlso graphyTemp.CalcArea > condition Then

                                Dim topOverObj As New OverObjClass
                                topOverObj.obj = graphyTemp
                                topOverObj.upHeight = topHeight
                                topOverObj.downHeight = bottonHeight
                                topOverObj.id = boardTemp.Id.IntegerValue
                                tmpCol.Add(topOverObj)
                            End If
                        End If
                    Next
                End If
            Next
            ' The wall itself is the reference object GetOverObjWithoutRepeat uses to pick entries
            ' from tmpCol, under the condition keys "参照墙裙", "参照独立面" and "参照墙围".
            Dim topOverObj2 As OverObjClass = New OverObjClass
            topOverObj2.obj = wmAreaGraphy
            topOverObj2.upHeight = topHeight
            topOverObj2.downHeight = bottonHeight
            topOverObj2.id = curEle.Id.IntegerValue

            ''找出相同高度的相交的图形
            '判断条件：相交，且李底高度相同
            Dim colConditions As New Collection
            colConditions.Add("参照墙裙", "参照墙裙")
            colConditions.Add("参照独立面", "参照独立面")
            colConditions.Add("参照墙围", "参照墙围")
            Dim colObjs As Collection = Nothing
            GetOverObjWithoutRepeat(topOverObj2, colConditions, Nothing, tmpCol, colObjs)
            If Not colObjs Is Nothing AndAlso colObjs.Count > 0 Then
                For i = 1 To colObjs.Count
                    Dim objTemp As OverObjClass = colObjs(i)
                    ' Entries with id 0 are skipped; the rest are looked up by element id, and
                    ' only those classified as "门" add their area and formula term.
                    If Not IsDBNull(objTemp.id) AndAlso objTemp.id <> 0 Then
                        Dim tmpClass As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(objTemp.id)), m_doc, ProperDataClass.m_class_classification)
                        If tmpClass <> "" Then
                            If tmpClass = "门" Then


                                Dim area As Double = objTemp.obj.CalcArea()
                                Dim subFormula As String = ""
                                Call CalcArea(objTemp.obj, subFormula)
                                subHoleFormula2 = subHoleFormula2 + subFormula + "+"
                                holeArea = holeArea + area
                            End If
                        End If
                    End If
                Next
            End If

            ' Each group is wrapped as "扣减（…）" after its trailing "+" is dropped, and the final
            ' formula is the hole group followed by the board group; either can be empty.
            If Not subHoleFormula2 Is Nothing AndAlso subHoleFormula2.Length > 0 Then subHoleFormula2 = "扣减（" + subHoleFormula2.Substring(0, subHoleFormula2.Length - 1) + "）"
        End If
        formula = strHoleFormula + subHoleFormula2
        Return holeArea
    End Function

End Class
