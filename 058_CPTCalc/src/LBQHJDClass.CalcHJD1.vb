' Computes the quantity results for one support element in a Revit model. It gathers the girder,
' board and wall members of curEle and resolves each group into block and element arrays. It then
' walks the item codes returned for the current type and fills one zj result and one qd result per
' code. Volumes, lengths and water stops are stored as single CalcResult entries keyed by the
' code, while the area codes 013001007 to 013001009 are stored as nested collections of CalcResult
' copies, one per add-value pair. GetUserDefineRule decides which rule lists drive each
' calculation, and when isQDDERule is set both result collections are grouped, combined and passed
' to the enterprise step after the loop.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports CPTCalc.PubModule
Imports CADLib
Imports GeometryLib
Imports GraphicsMathLib
Imports DevExpress.XtraGrid.Columns
Imports FuncExtension
Imports GraphicsExtension
Imports DevExpress.XtraVerticalGrid.Rows
Imports RevitLib
Imports DevExpress.XtraReports.Expressions
Imports ElevationLib
Imports System.Windows
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Creation
Imports DevExpress.XtraExport
Imports System.Data.SqlClient
Imports RevitLib.NumberExtension
Imports RevitGeometryLib.SolidHelper
Imports Autodesk.Revit.DB.Structure
Imports GraphicsMathLib.MathHelper
Imports CptLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Takes no parameters and returns nothing. It reads curEle, m_doc and the current type from
    ''' MemoryProperDataClass, and its effect comes through the calls after the loop that consume
    ''' zjResultlist and qdResultlist. Codes outside 013001001 to 013001014 reach Case Else and
    ''' contribute nothing.
    ''' </summary>
    Private Sub CalcHJD1()
        '各个结果的计算过程中，完成清单定额规则判定
        Dim qdIsNeed As Boolean = False

        '获取支护梁信息
        Dim m_hjdgridbarList As Collection = Nothing
        Dim m_hjdboardlist As Collection = Nothing
        Dim m_hjdwalllist As Collection = Nothing
        ' GetHjdElem fills the three collections with the girder, board and wall members of
        ' curEle. The group lookups below read them, and the length and water-stop calculations
        ' also take them directly.
        GetHjdElem(m_doc, curEle, m_hjdgridbarList, m_hjdboardlist, m_hjdwalllist)
        ' Held at 1 and passed unchanged to the girder volume and length calculations and to every
        ' board calculation. The girder area and all wall calculations take no scale argument.
        Dim scale As Double = 1
        '根据revit元素获取cad块参照
        Dim hjdgriderObj() As GraphicsBlock = Nothing
        Dim hjdgriderrevitObj() As Element = Nothing
        Dim hjdgriderIsMs As Integer = -1
        Dim griderBlockcount As Integer = -1
        Dim griderIsUp As Boolean = False
        Dim girderName As String = ""
        Dim hjdGirderFace As FaceArray = Nothing

        ' Resolves the girder collection into matching block and element arrays, plus a flag, a
        ' block count, an up flag, a name and a face array. The flag, count, up flag and name feed
        ' AddTQDRemark for code 013001001, and the face array feeds the girder area for 013001007.
        GetHJDGriderObj(m_hjdgridbarList, hjdgriderObj, hjdgriderrevitObj, hjdgriderIsMs, griderBlockcount, griderIsUp, girderName, hjdGirderFace)
        Dim m_curHjdGrider = New Collection

        Dim isDefineRule = IsUserDefineRule
        Dim dx = "001"

        Dim hjdBoardObj() As GraphicsBlock = Nothing
        Dim hjdBoardrevitObj() As Element = Nothing
        Dim hjdBoardIsMs As Integer = -1
        Dim boardBlockCount As Integer = -1
        Dim boardIsUp As Boolean = False
        Dim boardName As String = ""
        Dim hjdBoardFace As FaceArray = Nothing
        ' The board group is resolved the same way. Its outputs serve codes 013001003, 013001004,
        ' 013001008, 013001010 and 013001013.
        GetHJDBoardObj(m_hjdboardlist, hjdBoardObj, hjdBoardrevitObj, hjdBoardIsMs, boardBlockCount, boardIsUp, boardName, hjdBoardFace)
        Dim m_curHjdBoard = New Collection
        isDefineRule = IsUserDefineRule

        Dim hjdWallObj() As GraphicsBlock = Nothing
        Dim hjdExWallObj() As GraphicsBlock = Nothing
        Dim hjdBaseWallObj() As GraphicsBlock = Nothing
        Dim hjdWallrevitObj() As Element = Nothing
        Dim hjdWallIsMs As Integer = -1
        Dim wallBlockCount As Integer = -1
        Dim wallIsUp As Boolean = False
        Dim wallName As String = ""
        Dim hjdWallFace As FaceArray = Nothing
        ' The wall group yields three block arrays instead of one. The wall volume, area and
        ' water-stop calls take all three together with the element array, while the wall length
        ' call takes only the first block array.
        GetHJDWallObj(m_hjdwalllist, hjdWallObj, hjdExWallObj, hjdBaseWallObj, hjdWallrevitObj, hjdWallIsMs, wallBlockCount, wallIsUp, wallName, hjdWallFace)
        Dim m_curHjdWall = New Collection

        isDefineRule = IsUserDefineRule
        Dim hjdtqdIsms = -1
        Dim hjdtqdstring = -1
        Dim tqdName = String.Empty

        Dim soildept = ""
        ' Looks up the soil category of curEle by its parameter name. The flag, value and depth it
        ' returns, together with the up flag derived from tqdName on the next line, are written
        ' into the characteristic text before the loop.
        GetTQD(curEle, "土壤类别", hjdtqdIsms, hjdtqdstring, tqdName, soildept)
        Dim hjdtqdIsUp = IsMs(tqdName)
        ' Item codes to evaluate for the current type. Each code becomes the key when adding to
        ' zjResultlist and qdResultlist, so a repeated code would make Collection.Add raise an
        ' ArgumentException on its second occurrence.
        Dim classnamelist = GetClassnameCount(MemoryProperDataClass.CurType)
        ' Per-code results for the two sides. An entry is either a single CalcResult or, for the
        ' area codes, a Collection of CalcResult copies.
        Dim zjResultlist As Collection = New Collection
        Dim qdResultlist As Collection = New Collection
        Dim curelevation As String = MemoryProperDataClass.CurType

        Dim curdirection As String = String.Empty
        Dim curHeight As String = ""
        ' curHeight accumulates the shared characteristic text: element characteristics first,
        ' then the soil entries, then the annotation. Every result built in the loop copies the
        ' finished string, so these three calls must stay ahead of the loop.
        AddCharacteristic(curEle, curHeight)
        AddTQDCharacteristic(hjdtqdIsms, hjdtqdstring, hjdtqdIsUp, soildept, curHeight)
        AddAnnotation(curEle, curHeight)
        For Each cur As String In classnamelist
            ' Both results start with the same characteristic and the same remark for this code.
            ' The case below then fills formula and result through the calculation calls.
            Dim zjresult = New CalcResult With {.characteristic = curHeight, .remark = GetRemark(curEle, curValue.cptClass, cur)}
            Dim qdresult = New CalcResult With {.characteristic = curHeight, .remark = GetRemark(curEle, curValue.cptClass, cur)}
            Dim checklist As Collection = New Collection
            Select Case cur
                ' Girder volume. For this code and for 013001002, nothing is recorded when
                ' isQDDERule is False. The later codes in that situation fall back to the
                ' deduction check instead.
                Case "013001001"
                    ' Writes the girder group's flag, block count, up flag and name into both
                    ' results before the volume is computed, so the remark is present whichever
                    ' rule path follows.
                    AddTQDRemark(hjdgriderIsMs, griderBlockcount, griderIsUp, girderName, zjresult, qdresult)
                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then

                            ' When GetUserDefineRule returns True, only the zj rule list is used.
                            ' The volume is computed once, and zjresult is added under this code
                            ' to both collections, so the qd side carries the zj figures.
                            CalcHJDGirderVol(hjdgriderrevitObj, hjdgriderObj, scale, zjList, zjresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(zjresult, cur)
                        Else

                            ' Otherwise each side gets its own pass with its own rule list, so the
                            ' zj and qd volumes can differ.
                            CalcHJDGirderVol(hjdgriderrevitObj, hjdgriderObj, scale, zjList, zjresult, cur)
                            CalcHJDGirderVol(hjdgriderrevitObj, hjdgriderObj, scale, qdList, qdresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    End If
                ' Second girder volume code. It follows the same flow as 013001001, but makes no
                ' remark call.
                Case "013001002"
                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then

                            CalcHJDGirderVol(hjdgriderrevitObj, hjdgriderObj, scale, zjList, zjresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(zjresult, cur)
                        Else

                            CalcHJDGirderVol(hjdgriderrevitObj, hjdgriderObj, scale, zjList, zjresult, cur)
                            CalcHJDGirderVol(hjdgriderrevitObj, hjdgriderObj, scale, qdList, qdresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    End If
                ' Board volume under an excavation-depth condition. The remark comes from the
                ' board group's flag, count, up flag and name.
                Case "013001003"
                    AddTQDRemark(hjdBoardIsMs, boardBlockCount, boardIsUp, boardName, zjresult, qdresult)
                    Dim zjminHeight As Double = 0
                    Dim qdminHeight As Double = 0
                    Dim conditon = "挖土深度"
                    ' GetConditionValue supplies one minimum depth per side for the
                    ' excavation-depth condition. The local defaults are 0.
                    GetConditionValue(conditon, zjminHeight, qdminHeight)
                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then
                            ' Even with a shared rule, a single pass serves both sides only when
                            ' the depths match. For example, zj 2.0 and qd 2.0 give one result
                            ' recorded twice, while 2.0 and 3.0 fall to the two-pass branch.
                            If zjminHeight = qdminHeight Then
                                CalcHjdBoardVol(hjdBoardrevitObj, hjdBoardObj, scale, zjList, zjresult, cur, zjminHeight)
                                zjResultlist.Add(zjresult, cur)
                                qdResultlist.Add(zjresult, cur)
                            Else

                                ' The depths differ, so the qd pass runs with qdList and
                                ' qdminHeight even though GetUserDefineRule reported a shared
                                ' rule.
                                CalcHjdBoardVol(hjdBoardrevitObj, hjdBoardObj, scale, zjList, zjresult, cur, zjminHeight)
                                CalcHjdBoardVol(hjdBoardrevitObj, hjdBoardObj, scale, qdList, qdresult, cur, qdminHeight)
                                zjResultlist.Add(zjresult, cur)
                                qdResultlist.Add(qdresult, cur)
                            End If

                        Else

                            ' Separate rules: each side uses its own rule list and its own depth.
                            CalcHjdBoardVol(hjdBoardrevitObj, hjdBoardObj, scale, zjList, zjresult, cur, zjminHeight)
                            CalcHjdBoardVol(hjdBoardrevitObj, hjdBoardObj, scale, qdList, qdresult, cur, qdminHeight)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    Else
                        ' Without rule-based calculation, GetDedectionsCheckContent fills zjresult
                        ' from the deduction check for this code. That single result is then
                        ' recorded for both sides.
                        GetDedectionsCheckContent(curEle, checklist, MemoryProperDataClass.CurType, cur, zjresult)
                        zjResultlist.Add(zjresult, cur)
                        qdResultlist.Add(zjresult, cur)
                    End If
                ' Second board volume code. It uses the same depth handling and branches as
                ' 013001003, without the remark call.
                Case "013001004"
                    Dim zjminHeight As Double = 0
                    Dim qdminHeight As Double = 0
                    Dim conditon = "挖土深度"
                    GetConditionValue(conditon, zjminHeight, qdminHeight)
                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then
                            If zjminHeight = qdminHeight Then

                                CalcHjdBoardVol(hjdBoardrevitObj, hjdBoardObj, scale, zjList, zjresult, cur, zjminHeight)
                                zjResultlist.Add(zjresult, cur)
                                qdResultlist.Add(zjresult, cur)
                            Else

                                CalcHjdBoardVol(hjdBoardrevitObj, hjdBoardObj, scale, zjList, zjresult, cur, zjminHeight)
                                CalcHjdBoardVol(hjdBoardrevitObj, hjdBoardObj, scale, qdList, qdresult, cur, qdminHeight)
                                zjResultlist.Add(zjresult, cur)
                                qdResultlist.Add(qdresult, cur)
                            End If

                        Else

                            CalcHjdBoardVol(hjdBoardrevitObj, hjdBoardObj, scale, zjList, zjresult, cur, zjminHeight)
                            CalcHjdBoardVol(hjdBoardrevitObj, hjdBoardObj, scale, qdList, qdresult, cur, qdminHeight)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    Else
                        GetDedectionsCheckContent(curEle, checklist, MemoryProperDataClass.CurType, cur, zjresult)
                        zjResultlist.Add(zjresult, cur)
                        qdResultlist.Add(zjresult, cur)
                    End If
                ' Wall volume. The remark comes from the wall group, and the volume is computed
                ' over all three wall block arrays.
                Case "013001005"
                    AddTQDRemark(hjdWallIsMs, wallBlockCount, wallIsUp, wallName, zjresult, qdresult)
                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then

                            ' Shared rule: one volume pass with zjList, and its result is recorded
                            ' on both sides.
                            CalcTWallVol(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, zjList, zjresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(zjresult, cur)
                        Else

                            ' Separate rules: zj and qd each get a wall volume pass with their own
                            ' list.
                            CalcTWallVol(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, zjList, zjresult, cur)
                            CalcTWallVol(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, qdList, qdresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    Else
                        GetDedectionsCheckContent(curEle, checklist, MemoryProperDataClass.CurType, cur, zjresult)
                        zjResultlist.Add(zjresult, cur)
                        qdResultlist.Add(zjresult, cur)
                    End If
                ' Second wall volume code. It behaves like 013001005 without the remark call.
                Case "013001006"
                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then

                            CalcTWallVol(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, zjList, zjresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(zjresult, cur)
                        Else
                            CalcTWallVol(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, zjList, zjresult, cur)
                            CalcTWallVol(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, qdList, qdresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    Else
                        GetDedectionsCheckContent(curEle, checklist, MemoryProperDataClass.CurType, cur, zjresult)
                        zjResultlist.Add(zjresult, cur)
                        qdResultlist.Add(zjresult, cur)
                    End If
                ' Girder area with add values. Each side receives a collection of CalcResult
                ' copies keyed by the names in the add-value list, and that collection is what
                ' gets added under the code. Nothing is recorded here when isQDDERule is False.
                Case "013001007"
                    zjresult.formula = ""
                    zjresult.result = 0
                    Dim zjjgResultlist As Collection = New Collection
                    Dim qdjgResultlist As Collection = New Collection
                    If isQDDERule Then
                        Dim zjList As Collection = Nothing
                        Dim qdList As Collection = Nothing
                        ' GetItemAddValue returns a flat collection per side that is read in
                        ' pairs. Position i holds the add factor and position i + 1 holds the name
                        ' the resulting entry is stored under. An even count is required, since
                        ' the last i + 1 read would otherwise fall outside the collection.
                        GetItemAddValue(MemoryProperDataClass.CurType, cur, classname.ssxlj, zjList, qdList)
                        Dim zjdeList As ArrayList = Nothing
                        Dim qdedeList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjdeList, qdedeList) Then
                            '计算清单
                            Dim alresult As String = ""
                            Dim alresultvalue As Double = 0
                            ' Shared rule: one area pass with zjdeList fills zjresult. The loops
                            ' below then scale alresultvalue and append alresult, as left by this
                            ' call.
                            CalcHjlGirderArea(hjdgriderrevitObj, hjdgriderObj, hjdGirderFace, zjdeList, zjresult, alresultvalue, alresult, cur)
                            Dim addqdresultlist As Collection = New Collection
                            ' Each distinct factor is computed once. addqdresultlist maps a factor
                            ' to its finished result, so a repeated factor reuses that result
                            ' instead of rebuilding the formula.
                            If zjList.Count > 0 Then
                                ' Worked pass: with zjList = {1.2, A, 1.0, B, 1.2, C} and a base
                                ' area of 10, i = 1 stores 12 under A and caches it under 1.2.
                                ' Then i = 3 stores 10 under B, and i = 5 hits the cache and
                                ' stores a copy of the 12 result under C.
                                For i = 1 To zjList.Count Step 2
                                    If addqdresultlist.Contains(zjList(i)) Then
                                        ' On a cache hit, a copy of the cached entry becomes the
                                        ' working result and a copy of it is stored under the new key.
                                        zjresult = addqdresultlist(zjList(i)).Copy
                                        zjjgResultlist.Add(zjresult.Copy, zjList(i + 1))
                                    Else
                                        ' The factor is read by implicit conversion to Double, so
                                        ' a non-numeric entry at an odd position raises a cast
                                        ' error here.
                                        Dim addvalue As Double = zjList(i)
                                        ' The formula is the add-value label, then the base
                                        ' formula text, then x and the factor. The result is base
                                        ' times factor, so a base of 10 and a factor of 1.5 give
                                        ' 15.
                                        zjresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        zjresult.result = alresultvalue * addvalue
                                        ' A copy is stored because zjresult is overwritten on the
                                        ' next pair. Names at i + 1 must be unique within a list,
                                        ' or Collection.Add raises.
                                        zjjgResultlist.Add(zjresult.Copy, zjList(i + 1))
                                        ' The cache entry is stored under the factor itself,
                                        ' converted to the Collection's string key.
                                        addqdresultlist.Add(zjresult.Copy, zjList(i))
                                    End If
                                Next
                            End If
                            ' The qd pairs consult the same cache, so a qd factor already seen on
                            ' the zj side takes a copy of that zj result. Both sides share one
                            ' base area in this branch.
                            If qdList.Count > 0 Then
                                For i = 1 To qdList.Count Step 2
                                    If addqdresultlist.Contains(qdList(i)) Then
                                        zjresult = addqdresultlist(qdList(i)).Copy
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                    Else
                                        Dim addvalue As Double = qdList(i)
                                        zjresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        zjresult.result = alresultvalue * addvalue
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                        addqdresultlist.Add(zjresult.Copy, qdList(i))
                                    End If
                                Next
                            End If
                            ' The nested collections, not zjresult itself, are what this code
                            ' contributes to each side.
                            zjResultlist.Add(zjjgResultlist, cur)
                            qdResultlist.Add(qdjgResultlist, cur)
                        Else

                            ' Separate rules: each side computes its own base area with its own
                            ' rule list and keeps its own cache, so cached factors never cross
                            ' between zj and qd.
                            Dim addqdresultlist As Collection = New Collection
                            If zjList.Count > 0 Then
                                Dim alresult As String = ""
                                Dim alresultvalue As Double = 0
                                ' The zj-side area is worked in the qdresult object, and its
                                ' copies land in zjjgResultlist. The base area is only computed
                                ' when zjList has entries.
                                CalcHjlGirderArea(hjdgriderrevitObj, hjdgriderObj, hjdGirderFace, zjdeList, qdresult, alresultvalue, alresult, cur)
                                For i = 1 To zjList.Count Step 2
                                    If addqdresultlist.Contains(zjList(i)) Then
                                        qdresult = addqdresultlist(zjList(i)).Copy
                                        zjjgResultlist.Add(qdresult.Copy, zjList(i + 1))
                                    Else
                                        Dim addvalue As Double = zjList(i)
                                        qdresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        qdresult.result = alresultvalue * addvalue
                                        zjjgResultlist.Add(qdresult.Copy, zjList(i + 1))
                                        addqdresultlist.Add(qdresult.Copy, zjList(i))
                                    End If
                                Next
                            End If

                            ' Separate cache for the qd side, so a factor shared with the zj list
                            ' is recomputed against the qd base area.
                            Dim addqdedresultlist As Collection = New Collection
                            If qdList.Count > 0 Then
                                Dim alresult As String = ""
                                Dim alresultvalue As Double = 0
                                ' The qd-side area uses qdedeList and is worked in the zjresult
                                ' object. Its copies go to qdjgResultlist.
                                CalcHjlGirderArea(hjdgriderrevitObj, hjdgriderObj, hjdGirderFace, qdedeList, zjresult, alresultvalue, alresult, cur)

                                For i = 1 To qdList.Count Step 2
                                    If addqdedresultlist.Contains(qdList(i)) Then
                                        zjresult = addqdedresultlist(qdList(i)).Copy
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                    Else
                                        Dim addvalue As Double = qdList(i)
                                        zjresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        zjresult.result = alresultvalue * addvalue
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                        addqdedresultlist.Add(zjresult.Copy, qdList(i))
                                    End If
                                Next
                            End If
                            zjResultlist.Add(zjjgResultlist, cur)
                            qdResultlist.Add(qdjgResultlist, cur)
                        End If
                    End If

                ' Board area with add values. It uses the same pair, cache and nesting scheme as
                ' 013001007, and each area pass also receives a minimum depth.
                Case "013001008"
                    zjresult.formula = ""
                    zjresult.result = 0
                    Dim minheight As Double = 0
                    Dim qdminheight As Double = 0
                    ' The condition name here comes from localized UI text through GetText,
                    ' whereas the board volume codes pass a literal name.
                    Dim conditon = GetText(uiText.CondtionBoardWakuiDepth)
                    GetConditionValue(conditon, minheight, qdminheight)
                    Dim zjjgResultlist As Collection = New Collection
                    Dim qdjgResultlist As Collection = New Collection
                    If isQDDERule Then
                        Dim zjList As Collection = Nothing
                        Dim qdList As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, cur, classname.ssxlj, zjList, qdList)
                        Dim zjdeList As ArrayList = Nothing
                        Dim qdedeList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjdeList, qdedeList) Then

                            Dim alresult As String = ""
                            Dim alresultvalue As Double = 0
                            ' Shared rule: only the zj depth minheight is used, and no second pass
                            ' is made when qdminheight differs, unlike the board volume codes.
                            CalcHjdBoardArea(hjdBoardrevitObj, hjdBoardObj, hjdBoardFace, scale, zjdeList, zjresult, alresultvalue, alresult, cur, minheight)
                            Dim addqdresultlist As Collection = New Collection
                            If zjList.Count > 0 Then
                                For i = 1 To zjList.Count Step 2
                                    If addqdresultlist.Contains(zjList(i)) Then
                                        zjresult = addqdresultlist(zjList(i)).Copy
                                        zjjgResultlist.Add(zjresult.Copy, zjList(i + 1))
                                    Else

                                        Dim addvalue As Double = zjList(i)
                                        zjresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        zjresult.result = alresultvalue * addvalue
                                        zjjgResultlist.Add(zjresult.Copy, zjList(i + 1))
                                        addqdresultlist.Add(zjresult.Copy, zjList(i))
                                    End If
                                Next
                            End If
                            If qdList.Count > 0 Then
                                For i = 1 To qdList.Count Step 2
                                    If addqdresultlist.Contains(qdList(i)) Then
                                        zjresult = addqdresultlist(qdList(i)).Copy
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                    Else

                                        Dim addvalue As Double = qdList(i)
                                        zjresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        zjresult.result = alresultvalue * addvalue
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                        addqdresultlist.Add(zjresult.Copy, qdList(i))
                                    End If
                                Next
                            End If
                            zjResultlist.Add(zjjgResultlist, cur)
                            qdResultlist.Add(qdjgResultlist, cur)
                        Else
                            Dim addqdresultlist As Collection = New Collection
                            If zjList.Count > 0 Then
                                Dim alresult As String = ""
                                Dim alresultvalue As Double = 0
                                ' The zj side uses zjdeList and minheight, working in qdresult,
                                ' with copies stored in zjjgResultlist.
                                CalcHjdBoardArea(hjdBoardrevitObj, hjdBoardObj, hjdBoardFace, scale, zjdeList, qdresult, alresultvalue, alresult, cur, minheight)
                                For i = 1 To zjList.Count Step 2
                                    If addqdresultlist.Contains(zjList(i)) Then
                                        qdresult = addqdresultlist(zjList(i)).Copy
                                        zjjgResultlist.Add(qdresult.Copy, zjList(i + 1))
                                    Else

                                        Dim addvalue As Double = zjList(i)
                                        qdresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        qdresult.result = alresultvalue * addvalue
                                        zjjgResultlist.Add(qdresult.Copy, zjList(i + 1))
                                        addqdresultlist.Add(qdresult.Copy, zjList(i))
                                    End If
                                Next
                            End If
                            Dim addqdedresultlist As Collection = New Collection
                            If qdList.Count > 0 Then
                                Dim alresult As String = ""
                                Dim alresultvalue As Double = 0
                                ' The qd side uses qdedeList and qdminheight, working in zjresult,
                                ' with copies stored in qdjgResultlist.
                                CalcHjdBoardArea(hjdBoardrevitObj, hjdBoardObj, hjdBoardFace, scale, qdedeList, zjresult, alresultvalue, alresult, cur, qdminheight)
                                For i = 1 To qdList.Count Step 2
                                    If addqdedresultlist.Contains(qdList(i)) Then
                                        zjresult = addqdedresultlist(qdList(i)).Copy
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                    Else

                                        Dim addvalue As Double = qdList(i)
                                        zjresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        zjresult.result = alresultvalue * addvalue
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                        addqdedresultlist.Add(zjresult.Copy, qdList(i))
                                    End If
                                Next
                            End If
                            zjResultlist.Add(zjjgResultlist, cur)
                            qdResultlist.Add(qdjgResultlist, cur)
                        End If

                    End If
                ' Wall area with add values. It uses the same scheme as 013001007, but each area
                ' pass takes all three wall block arrays and the wall face array.
                Case "013001009"
                    zjresult.formula = ""
                    zjresult.result = 0
                    Dim zjjgResultlist As Collection = New Collection
                    Dim qdjgResultlist As Collection = New Collection
                    If isQDDERule Then
                        Dim zjList As Collection = Nothing
                        Dim qdList As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, cur, classname.ssxlj, zjList, qdList)
                        Dim zjdeList As ArrayList = Nothing
                        Dim qddeList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjdeList, qddeList) Then

                            Dim alresult As String = ""
                            Dim alresultvalue As Double = 0
                            ' Shared rule: one wall area pass, and every zj and qd pair scales its
                            ' base value.
                            CalcHjdTWallArae(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, hjdWallFace, zjdeList, zjresult, alresultvalue, alresult, cur)
                            Dim addqdresultlist As Collection = New Collection
                            If zjList.Count > 0 Then
                                For i = 1 To zjList.Count Step 2
                                    If addqdresultlist.Contains(zjList(i)) Then
                                        zjresult = addqdresultlist(zjList(i)).Copy
                                        zjjgResultlist.Add(zjresult.Copy, zjList(i + 1))
                                    Else
                                        Dim addvalue As Double = zjList(i)
                                        zjresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        zjresult.result = alresultvalue * addvalue
                                        zjjgResultlist.Add(zjresult.Copy, zjList(i + 1))
                                        addqdresultlist.Add(zjresult.Copy, zjList(i))
                                    End If
                                Next
                            End If
                            If qdList.Count > 0 Then
                                For i = 1 To qdList.Count Step 2
                                    If addqdresultlist.Contains(qdList(i)) Then
                                        zjresult = addqdresultlist(qdList(i)).Copy
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                    Else
                                        Dim addvalue As Double = qdList(i)
                                        zjresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        zjresult.result = alresultvalue * addvalue
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                        addqdresultlist.Add(zjresult.Copy, qdList(i))
                                    End If
                                Next
                            End If
                            zjResultlist.Add(zjjgResultlist, cur)
                            qdResultlist.Add(qdjgResultlist, cur)
                        Else

                            Dim addqdresultlist As Collection = New Collection
                            If zjList.Count > 0 Then
                                Dim alresult As String = ""
                                Dim alresultvalue As Double = 0
                                ' The zj side computes its own wall base area with zjdeList, only
                                ' when zjList has entries.
                                CalcHjdTWallArae(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, hjdWallFace, zjdeList, qdresult, alresultvalue, alresult, cur)
                                For i = 1 To zjList.Count Step 2
                                    If addqdresultlist.Contains(zjList(i)) Then
                                        qdresult = addqdresultlist(zjList(i)).Copy
                                        zjjgResultlist.Add(qdresult.Copy, zjList(i + 1))
                                    Else
                                        Dim addvalue As Double = zjList(i)
                                        qdresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        qdresult.result = alresultvalue * addvalue
                                        zjjgResultlist.Add(qdresult.Copy, zjList(i + 1))
                                        addqdresultlist.Add(qdresult.Copy, zjList(i))
                                    End If
                                Next
                            End If

                            Dim addqdedresultlist As Collection = New Collection
                            If qdList.Count > 0 Then
                                Dim alresult As String = ""
                                Dim alresultvalue As Double = 0
                                ' The qd side computes its own wall base area with qddeList, only
                                ' when qdList has entries.
                                CalcHjdTWallArae(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, hjdWallFace, qddeList, zjresult, alresultvalue, alresult, cur)
                                For i = 1 To qdList.Count Step 2
                                    If addqdedresultlist.Contains(qdList(i)) Then
                                        zjresult = addqdedresultlist(qdList(i)).Copy
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                    Else
                                        Dim addvalue As Double = qdList(i)
                                        zjresult.formula = GetText(uiText.AlAddValue) + alresult + "x" + CStr(addvalue)
                                        zjresult.result = alresultvalue * addvalue
                                        qdjgResultlist.Add(zjresult.Copy, qdList(i + 1))
                                        addqdedresultlist.Add(zjresult.Copy, qdList(i))
                                    End If
                                Next
                            End If
                            zjResultlist.Add(zjjgResultlist, cur)
                            qdResultlist.Add(qdjgResultlist, cur)
                        End If

                    End If
                ' Board water stop, a single-result code. Its calculation reads the raw board
                ' collection in addition to the resolved arrays.
                Case "013001010"
                    zjresult.formula = ""
                    zjresult.result = 0

                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then

                            ' Shared rule: one pass, recorded on both sides.
                            CalcHjdBoardWaterStop(hjdBoardrevitObj, hjdBoardObj, m_hjdboardlist, scale, zjList, zjresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(zjresult, cur)
                        Else

                            ' Separate rules: one pass per side, each with its own list.
                            CalcHjdBoardWaterStop(hjdBoardrevitObj, hjdBoardObj, m_hjdboardlist, scale, zjList, zjresult, cur)
                            CalcHjdBoardWaterStop(hjdBoardrevitObj, hjdBoardObj, m_hjdboardlist, scale, qdList, qdresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    Else
                        GetDedectionsCheckContent(curEle, checklist, MemoryProperDataClass.CurType, cur, zjresult)
                        zjResultlist.Add(zjresult, cur)
                        qdResultlist.Add(zjresult, cur)
                    End If

                ' Wall water stop. It uses all three wall block arrays and takes no scale or raw
                ' collection.
                Case "013001011"
                    zjresult.formula = ""
                    zjresult.result = 0
                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then

                            ' Shared rule: one pass, recorded on both sides.
                            CalcHjdTWallWaterStop(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, zjList, zjresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(zjresult, cur)
                        Else

                            CalcHjdTWallWaterStop(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, zjList, zjresult, cur)
                            CalcHjdTWallWaterStop(hjdWallrevitObj, hjdWallObj, hjdExWallObj, hjdBaseWallObj, qdList, qdresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    Else
                        GetDedectionsCheckContent(curEle, checklist, MemoryProperDataClass.CurType, cur, zjresult)
                        zjResultlist.Add(zjresult, cur)
                        qdResultlist.Add(zjresult, cur)
                    End If
                ' Girder length. It reads the raw girder collection alongside the resolved block
                ' and element arrays.
                Case "013001012"
                    zjresult.formula = ""
                    zjresult.result = 0
                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then

                            ' Shared rule: one length pass, recorded on both sides.
                            CalcHjdGirderLen(m_hjdgridbarList, hjdgriderrevitObj, hjdgriderObj, scale, zjList, zjresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(zjresult, cur)
                        Else

                            CalcHjdGirderLen(m_hjdgridbarList, hjdgriderrevitObj, hjdgriderObj, scale, zjList, zjresult, cur)
                            CalcHjdGirderLen(m_hjdgridbarList, hjdgriderrevitObj, hjdgriderObj, scale, qdList, qdresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    Else
                        GetDedectionsCheckContent(curEle, checklist, MemoryProperDataClass.CurType, cur, zjresult)
                        zjResultlist.Add(zjresult, cur)
                        qdResultlist.Add(zjresult, cur)
                    End If
                ' Board length. It reads the raw board collection alongside the resolved arrays.
                Case "013001013"
                    zjresult.formula = ""
                    zjresult.result = 0
                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then

                            ' Shared rule: one length pass, recorded on both sides.
                            CalcHjdBoardLen(hjdBoardrevitObj, hjdBoardObj, m_hjdboardlist, scale, zjList, zjresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(zjresult, cur)
                        Else

                            CalcHjdBoardLen(hjdBoardrevitObj, hjdBoardObj, m_hjdboardlist, scale, zjList, zjresult, cur)
                            CalcHjdBoardLen(hjdBoardrevitObj, hjdBoardObj, m_hjdboardlist, scale, qdList, qdresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    Else
                        GetDedectionsCheckContent(curEle, checklist, MemoryProperDataClass.CurType, cur, zjresult)
                        zjResultlist.Add(zjresult, cur)
                        qdResultlist.Add(zjresult, cur)
                    End If
                ' Wall length. It reads the raw wall collection and only the first wall block
                ' array.
                Case "013001014"
                    zjresult.formula = ""
                    zjresult.result = 0
                    If isQDDERule Then
                        Dim zjList As ArrayList = Nothing
                        Dim qdList As ArrayList = Nothing
                        '定额计算
                        If GetUserDefineRule(curelevation, cur, zjList, qdList) Then

                            ' Shared rule: one length pass, recorded on both sides.
                            CalcTWallLen(m_hjdwalllist, hjdWallrevitObj, hjdWallObj, zjList, zjresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(zjresult, cur)
                        Else

                            CalcTWallLen(m_hjdwalllist, hjdWallrevitObj, hjdWallObj, zjList, zjresult, cur)
                            CalcTWallLen(m_hjdwalllist, hjdWallrevitObj, hjdWallObj, qdList, qdresult, cur)
                            zjResultlist.Add(zjresult, cur)
                            qdResultlist.Add(qdresult, cur)
                        End If

                    Else
                        GetDedectionsCheckContent(curEle, checklist, MemoryProperDataClass.CurType, cur, zjresult)
                        zjResultlist.Add(zjresult, cur)
                        qdResultlist.Add(zjresult, cur)
                    End If
                ' Unlisted codes clear zjresult but add nothing, so they have no entry in either
                ' collection.
                Case Else
                    zjresult.formula = ""
                    zjresult.result = 0
            End Select
        Next
        '第二遍直接从规则中获取子目和单位，编码等等
        If isQDDERule Then
            '定额结果分组
            GetItemResult(zjResultlist, Mode.ZDYDE)
            ' Post-processing runs only with rule-based calculation. Each side is grouped under
            ' its own mode first, zj then qd. The grouping must accept both single CalcResult
            ' entries and the nested collections from the area codes.
            GetItemResult(qdResultlist, Mode.ZDYQD)
            ' GetQDResult then works on both grouped collections, so it must follow the grouping.
            ' The enterprise step runs last on the qd side.
            GetQDResult(zjResultlist, qdResultlist)
            '企业定额结果
            GetEnterpriseResult(qdResultlist)
        End If
    End Sub
End Class
