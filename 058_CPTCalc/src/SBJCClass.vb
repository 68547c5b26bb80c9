' Computes quantities for a stone block element, namely volume, side area, brush area and a border
' item, and writes a formula string and a metric result for each. Calc checks the element's
' classification, clears and refills three collections held by the object (colMtj, colZJ,
' colSlabEdge) with neighbouring elements found by a bounding-box search, then runs CalcSBJC.
' CalcSBJC reads the block's unioned solid, its two face sets, its height and its plan outlines
' once. For each count item it then either computes a gross quantity directly or, in rule mode,
' calls CalcSbjcVol, CalcSbjcArea or CalcSbjcBrushArea, which subtract overlaps with the collected
' elements. Revit lengths in feet are converted with 0.3048, and values treated as millimetres are
' divided by 1000 once per dimension.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib
Imports Func
Imports RevitLib
Imports CadLib
Imports CommonLib

Public Class SBJCClass : Inherits BasicClass

    '模数
    Public Shared MFno As Integer = 920
    ''' <summary>
    ''' Shared like MFno, so one array serves every instance. Its five names are the same ones
    ''' GetAllMTJInterElems matches: the first sends an element to colMtj and the other four send it
    ''' to colZJ.
    ''' </summary>
    Public Shared NeedSubClassNames() As String = {
        "幕墙嵌板",
        "幕墙竖挺",
        "外部竖梃",
        "异形竖挺",
        "幕墙横梁"}

    '计算石材面积体积
    Private Sub CalcSbjcVol(ByVal sbjcSolid As Solid, ByVal bottomArea As Double, ByVal height As Double,
                              ByVal stander As Boolean, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Each intersect collection stays Nothing unless the rule list asks for it.
        ' INTERSECTPICKMTJ pulls in both colMtj and colSlabEdge, and INTERSECTPICKZJ pulls in
        ' colZJ. With a Nothing or empty rule list, all three are passed to GetIntersectVolume as
        ' Nothing.
        Dim colInterMtj As Collection = Nothing
        Dim colInterSlabEdge As Collection = Nothing
        Dim colInterZJ As Collection = Nothing

        ' colDiff and col3DCheckId are filled only by the GetIntersectVolume calls below and are
        ' dropped when this method returns.
        Dim colDiff As New Collection
        Dim col3DCheckId As New Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(INTERSECTPICKMTJ) Then
                colInterMtj = Me.colMtj
                colInterSlabEdge = Me.colSlabEdge
            End If
            If arrRule.Contains(INTERSECTPICKZJ) Then
                colInterZJ = Me.colZJ
            End If
        End If
        ' Revit reports solid volume in cubic feet, and multiplying by 0.3048 three times gives
        ' cubic metres, e.g. 10 ft³ becomes about 0.283 m³. With no solid the base volume stays 0.
        Dim sbjcVolume = 0.0
        If sbjcSolid IsNot Nothing Then
            sbjcVolume = sbjcSolid.Volume * 0.3048 * 0.3048 * 0.3048
        End If
        ' The module-strip and slab-edge overlaps are summed into one deduction. The colZJ overlap
        ' is kept apart so it appears as its own term in the formula text.
        Dim interMtjVolume = GetIntersectVolume(colInterMtj, sbjcSolid, col3DCheckId, colDiff, False)
        Dim interSlabEdgeVolume = GetIntersectVolume(colInterSlabEdge, sbjcSolid, col3DCheckId, colDiff, False)
        interMtjVolume += interSlabEdgeVolume
        Dim interZjVolume = GetIntersectVolume(colInterZJ, sbjcSolid, col3DCheckId, colDiff, False)
        ' In plan mode the volume is bottom area (mm²) times height (mm), scaled to m³. For
        ' example, 2,000,000 mm² and 3000 mm give 2 × 3 = 6 m³, and the two intersect volumes,
        ' each divided by 1000 three times, are then subtracted.
        If stander Then
            calcResult.formula = "石材底面积*高度=" & CTDbl(bottomArea / 1000 / 1000) & "*" & CTDbl(height / 1000) & "-明柱体积-面砖灰缝体积" &
            CTDbl(interZjVolume / 1000 / 1000 / 1000) & "-模块体积" & CTDbl(interMtjVolume / 1000 / 1000 / 1000)
            calcResult.result = bottomArea / 1000 / 1000 * height / 1000 -
             interZjVolume / 1000 / 1000 / 1000 - interMtjVolume / 1000 / 1000 / 1000
        Else
            ' In solid mode the solid's own volume is the base, and the same two deductions apply.
            calcResult.formula = "石材实体体积=" & CTDbl(sbjcVolume) & "-明柱体积-面砖灰缝体积" &
            CTDbl(interZjVolume / 1000 / 1000 / 1000) & "-模块体积" & CTDbl(interMtjVolume / 1000 / 1000 / 1000)
            calcResult.result = sbjcVolume - interZjVolume / 1000 / 1000 / 1000 -
                interMtjVolume / 1000 / 1000 / 1000
        End If
    End Sub

    '计算石材面积
    Private Sub CalcSbjcArea(ByVal sbjcSolid As Solid, ByVal sbjcModuleFaces As FaceArray,
                           ByVal lowestAreaGraphy As GraphicsBlock, ByVal height As Double, ByVal stander As Boolean, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Unlike CalcSbjcVol, module strips and slab edges are merged into one border collection
        ' here, because GetSbjcSubArea takes only a border list and a column list.
        Dim colInterZJ As Collection = Nothing
        Dim colInterBorder As Collection = Nothing
        Dim col3DCheckId As New Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(INTERSECTPICKMTJ) Then
                ' colInterBorder is a new Collection holding the entries of Me.colMtj, so
                ' anything added to colInterBorder does not show up in Me.colMtj.
                '楼板边也算模数分隔条
                AddTwoCollection(Me.colMtj, Me.colSlabEdge, colInterBorder)
            End If
            If arrRule.Contains(INTERSECTPICKZJ) Then
                colInterZJ = Me.colZJ
            End If
        End If
        ' The deductions are face-based areas in m² from GetSbjcSubArea. When both collections are
        ' Nothing or empty it returns zeros, so the result equals the gross area.
        Dim sbjcInterInfo As VolumeModuleInfo = GetSbjcSubArea(sbjcSolid, sbjcModuleFaces, colInterZJ, colInterBorder, col3DCheckId, countItem)

        ' Plan mode takes the outline length of the lowest plan (mm) times height (mm), each
        ' divided by 1000, e.g. 4000 and 3000 give 4 × 3 = 12 m².
        If stander Then
            Dim sbjcArea = 0.0
            If lowestAreaGraphy IsNot Nothing Then
                sbjcArea = lowestAreaGraphy.CalcLen()
            End If
            calcResult.formula = "最低点平面图长度*高度=" & CTDbl(sbjcArea / 1000) & "*" & CTDbl(height / 1000) & "-明柱面积-模块面积" &
            CTDbl(sbjcInterInfo.interZJModule) & "-模块面积" & CTDbl(sbjcInterInfo.interMtjModule)
            calcResult.result = sbjcArea / 1000 * height / 1000 - sbjcInterInfo.interMtjModule - sbjcInterInfo.interZJModule
        Else
            ' Solid mode sums the faces from GetSBJCModuleFaces and converts ft² to m² by 0.3048
            ' squared, e.g. 10 ft² gives about 0.929 m².
            Dim sbjcArea = 0.0
            If sbjcModuleFaces IsNot Nothing Then
                For Each face In sbjcModuleFaces
                    sbjcArea += CType(face, Face).Area * 0.3048 * 0.3048
                Next
            End If
            calcResult.formula = "模块实体面积=" & CTDbl(sbjcArea) & "-明柱面积-模块面积" &
             CTDbl(sbjcInterInfo.interZJModule) & "-模块面积" & CTDbl(sbjcInterInfo.interMtjModule)
            calcResult.result = sbjcArea - sbjcInterInfo.interMtjModule - sbjcInterInfo.interZJModule
        End If
    End Sub

    '计算石材面积
    Private Sub CalcSbjcBrushArea(ByVal sbjcSolid As Solid, ByVal sbjcModuleFaces As FaceArray,
                       ByVal lowestAreaGraphy As GraphicsBlock, ByVal topArea As Double, ByVal height As Double, ByVal stander As Boolean, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Follows the same steps as CalcSbjcArea, plus the top area. Callers pass brush faces,
        ' which keep the top face, instead of module faces.
        Dim colInterBorder As Collection = Nothing
        Dim col3DCheckId As New Collection
        Dim colInterZJ As Collection = Nothing

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(INTERSECTPICKMTJ) Then
                '楼板边也算模数分隔条
                AddTwoCollection(Me.colMtj, Me.colSlabEdge, colInterBorder)
            End If
            If arrRule.Contains(INTERSECTPICKZJ) Then
                colInterZJ = Me.colZJ
            End If
        End If
        Dim sbjcInterInfo As VolumeModuleInfo = GetSbjcSubArea(sbjcSolid, sbjcModuleFaces, colInterZJ, colInterBorder, col3DCheckId, countItem)

        If stander Then
            Dim sbjcArea = 0.0
            If lowestAreaGraphy IsNot Nothing Then
                sbjcArea = lowestAreaGraphy.CalcLen()
            End If
            ' topArea is in mm² and is added after the side area, e.g. 12 m² of side plus
            ' 1,500,000 mm² of top gives 13.5 m² before deductions.
            calcResult.formula = "最低点平面图长度*高度=" & CTDbl(sbjcArea / 1000) & "*" & CTDbl(height / 1000) & "+顶面实际面积=" & CTDbl(topArea / 1000 / 1000) & "-明柱面积-模块面积" &
            CTDbl(sbjcInterInfo.interZJModule) & "-模块面积" & CTDbl(sbjcInterInfo.interMtjModule)
            calcResult.result = sbjcArea / 1000 * height / 1000 + topArea / 1000 / 1000 - sbjcInterInfo.interZJModule -
                sbjcInterInfo.interMtjModule
        Else
            ' Solid mode adds topArea on top of all brush faces, and those faces already include
            ' any upward-facing planar face.
            Dim sbjcArea = 0.0
            If sbjcModuleFaces IsNot Nothing Then
                For Each face In sbjcModuleFaces
                    sbjcArea += CType(face, Face).Area * 0.3048 * 0.3048
                Next
            End If
            calcResult.formula = "模块实体面积=" & CTDbl(sbjcArea) & "+顶面面积" & CTDbl(topArea / 1000 / 1000) & "-明柱面积-模块面积" &
           CTDbl(sbjcInterInfo.interZJModule) & "-模块面积" & CTDbl(sbjcInterInfo.interMtjModule)
            calcResult.result = sbjcArea + topArea / 1000 / 1000 - sbjcInterInfo.interZJModule - sbjcInterInfo.interMtjModule
        End If
    End Sub

    ''' <summary>
    ''' Nothing is computed when ClassifyError reports a problem. The collections must be reset
    ''' before GetAllMTJInterElems adds to them, and both steps must run before CalcSBJC, whose
    ''' helpers read colMtj, colZJ and colSlabEdge.
    ''' </summary>
    Public Overrides Sub Calc()
        If Not ClassifyError(Me.CurEle, Me.CurValue.CptClass) Then
            SetPosValue(True)
            InitIntersectComponent()
            GetAllMTJInterElems(Me.CurEle.Document, Me.CurEle)
            CalcSBJC()
        End If
    End Sub

    ''' <summary>
    ''' Assigning fresh collections means elements gathered for an earlier element are not carried
    ''' into this one.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colMtj = New Collection
        colZJ = New Collection
        colSlabEdge = New Collection
    End Sub

    Private Sub CalcSBJC()
        Dim stander As Boolean
        Dim lowestAreaGraphy As GraphicsBlock = Nothing
        Dim topAreaGraphy As GraphicsBlock = Nothing
        '返回最板块最低面平面图
        '返回最板块最高面(顶面)平面图
        Dim topArea As Double = 0.0

        ' IsStander chooses plan mode (True: quantities from plan outlines and height) or solid
        ' mode (False: quantities from the solid). topArea and both graphics are read afterwards
        ' as results of this call.
        stander = IsStander(Me.CurEle, topArea, lowestAreaGraphy, topAreaGraphy)

        ' GetSBJCSolid returns Nothing when the element yields no solid, and the face lookups
        ' below then return empty face arrays.
        Dim componentSolid As Solid = GetSBJCSolid(Me.CurEle)

        Dim height As Double
        ' The formulas below divide height by 1000, treating it as millimetres.
        MemoryProperDataClass.GetComponentHeight(m_doc, Me.CurEle, height)

        ' Both face arrays come from the same unioned solid. Module faces drop top and bottom
        ' planar faces, while brush faces drop only the bottom.
        Dim componentModuleFaces As FaceArray = GetSBJCModuleFaces(componentSolid)
        Dim componentBrushFaces As FaceArray = GetSBJCBrushFaces(componentSolid)

        ' qdType and rotate are handed to GetTQD with -1 defaults. Its outputs feed the
        ' paving-method characteristic and the border item's remark.
        Dim qdType = -1
        Dim rotate = -1
        Dim txsd = String.Empty
        Dim qdsx As String = RevitDBOClass.GetProperValue(Me.CurEle, m_doc, CLASSNAME)
        Dim tqfbl = ""
        GetTQD(Me.CurEle, qdsx, qdType, rotate, txsd, tqfbl)
        Dim msFlag As Boolean = IsMs(txsd)

        ' arrCn lists the count items for the current type, and each one gets its own pair of
        ' results in the loop.
        Dim arrCn As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim itemsResult As New Collection
        Dim QDItemsResult As New Collection
        Dim curType As String = MemoryProperDataClass.CurType
        Dim characteristic = ""
        ' The characteristic text is built up by four calls in turn and is then shared by every
        ' result made in the loop.
        AddCharacteristic(Me.CurEle, characteristic)
        '修改：现在按要求特征中添加“铺贴方式”
        AddTQDCharacteristic(qdType, rotate, msFlag, tqfbl, characteristic)
        Dim sxnr As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(Me.CurEle.GetTypeId), ITEMCHARACTER, m_doc)
        AddCharacteristic(ITEMCHARACTER, sxnr, characteristic)
        AddAnnotation(Me.CurEle, characteristic)
        ' Each item makes two results: QDItemResult goes to itemsResult, and qdResult goes to
        ' QDItemsResult only when a user rule supplies both lists. Both collections are keyed by
        ' countItem, so a repeated item name in arrCn would make Collection.Add raise an error.
        For Each countItem As String In arrCn
            Dim QDItemResult As New CptLib.CalcResult
            QDItemResult.characteristic = characteristic
            QDItemResult.remark = GetRemark(Me.CurEle, Me.CurValue.CptClass, countItem)

            Dim qdResult As New CptLib.CalcResult
            qdResult.characteristic = characteristic
            qdResult.remark = GetRemark(Me.CurEle, Me.CurValue.CptClass, countItem)

            Select Case countItem
                ' Outside rule mode the border item gets only its characteristic, remark and TQD
                ' remark, and its formula and result are left unset.
                Case ITEMNAME_SBJCBORDER
                    AddTQDRemark(qdType, rotate, msFlag, tqfbl, QDItemResult, qdResult)
                    If isQDDERule Then
                        Dim arrQDZyRule As ArrayList = Nothing
                        Dim arrDeZyRule As ArrayList = Nothing

                        ' When GetUserDefineRule returns False only the QD rule list is used, and
                        ' the same result object is added to both collections.
                        If Not GetUserDefineRule(curType, countItem, arrQDZyRule, arrDeZyRule) Then
                            Me.CalcSbjcVol(componentSolid, topArea, height, stander, arrQDZyRule, QDItemResult, countItem)
                            itemsResult.Add(QDItemResult, countItem)
                            QDItemsResult.Add(QDItemResult, countItem)
                        Else
                            ' With a user rule, the QD list drives QDItemResult and the DE list
                            ' drives qdResult.
                            Me.CalcSbjcVol(componentSolid, topArea, height, stander, arrQDZyRule, QDItemResult, countItem)
                            Me.CalcSbjcVol(componentSolid, topArea, height, stander, arrDeZyRule, qdResult, countItem)
                            itemsResult.Add(QDItemResult, countItem)
                            QDItemsResult.Add(qdResult, countItem)
                        End If
                    Else
                        itemsResult.Add(QDItemResult, countItem)
                    End If

                Case ITEMNAME_SBJCVOLUME

                    If isQDDERule Then
                        Dim arrQDZyRule As ArrayList = Nothing
                        Dim arrDeZyRule As ArrayList = Nothing

                        If Not GetUserDefineRule(curType, countItem, arrQDZyRule, arrDeZyRule) Then
                            Me.CalcSbjcVol(componentSolid, topArea, height, stander, arrQDZyRule, QDItemResult, countItem)
                            itemsResult.Add(QDItemResult, countItem)
                            QDItemsResult.Add(QDItemResult, countItem)
                        Else
                            Me.CalcSbjcVol(componentSolid, topArea, height, stander, arrQDZyRule, QDItemResult, countItem)
                            Me.CalcSbjcVol(componentSolid, topArea, height, stander, arrDeZyRule, qdResult, countItem)
                            itemsResult.Add(QDItemResult, countItem)
                            QDItemsResult.Add(qdResult, countItem)
                        End If
                    Else
                        ' Without rules no deductions are made. Plan mode multiplies topArea by
                        ' height, and solid mode takes the solid volume.
                        If stander Then
                            QDItemResult.formula = "石材底面积*高度=" & CTDbl(topArea / 1000 / 1000) & "*" & CTDbl(height / 1000)
                            QDItemResult.result = topArea / 1000 / 1000 * height / 1000
                        Else
                            Dim sbjcVolume = 0.0
                            If componentSolid IsNot Nothing Then
                                sbjcVolume = componentSolid.Volume * 0.3048 * 0.3048 * 0.3048
                            End If
                            QDItemResult.formula = "石材实体体积=" & CTDbl(sbjcVolume)
                            QDItemResult.result = sbjcVolume
                        End If
                        itemsResult.Add(QDItemResult, countItem)
                    End If

                Case ITEMNAME_SBJCAREA

                    If isQDDERule Then
                        Dim arrQDZyRule As ArrayList = Nothing
                        Dim arrDeZyRule As ArrayList = Nothing

                        If Not GetUserDefineRule(curType, countItem, arrQDZyRule, arrDeZyRule) Then
                            Me.CalcSbjcArea(componentSolid, componentModuleFaces, lowestAreaGraphy, height, stander, arrQDZyRule, QDItemResult, countItem)
                            itemsResult.Add(QDItemResult, countItem)
                            QDItemsResult.Add(QDItemResult, countItem)
                        Else
                            Me.CalcSbjcArea(componentSolid, componentModuleFaces, lowestAreaGraphy, height, stander, arrQDZyRule, QDItemResult, countItem)
                            Me.CalcSbjcArea(componentSolid, componentModuleFaces, lowestAreaGraphy, height, stander, arrDeZyRule, qdResult, countItem)
                            itemsResult.Add(QDItemResult, countItem)
                            QDItemsResult.Add(qdResult, countItem)
                        End If
                    Else
                        ' Only the gross side area is taken: outline length times height in plan
                        ' mode, or the summed module faces in solid mode.
                        If stander Then
                            Dim sbjcArea = 0.0
                            If lowestAreaGraphy IsNot Nothing Then
                                sbjcArea = lowestAreaGraphy.CalcLen()
                            End If
                            QDItemResult.formula = "最低点平面图长度*高度=" & CTDbl(sbjcArea / 1000) & "*" & CTDbl(height / 1000)
                            QDItemResult.result = sbjcArea / 1000 * height / 1000
                        Else
                            Dim sbjcArea = 0.0
                            If componentModuleFaces IsNot Nothing Then
                                For Each face In componentModuleFaces
                                    sbjcArea += CType(face, Face).Area * 0.3048 * 0.3048
                                Next
                            End If
                            QDItemResult.formula = "模块实体面积=" & CTDbl(sbjcArea)
                            QDItemResult.result = sbjcArea
                        End If
                        itemsResult.Add(QDItemResult, countItem)
                    End If

                Case ITEMNAME_BRUSHAREA

                    ' The brush top area comes from topAreaGraphy.CalcArea, not from the topArea
                    ' filled by IsStander. It stays 0 when there is no top graphic.
                    Dim topAreaValue As Double = 0
                    If Not topAreaGraphy Is Nothing Then
                        topAreaValue = topAreaGraphy.CalcArea()
                    End If
                    If isQDDERule Then
                        Dim arrQDZyRule As ArrayList = Nothing
                        Dim arrDeZyRule As ArrayList = Nothing

                        If Not GetUserDefineRule(curType, countItem, arrQDZyRule, arrDeZyRule) Then
                            Me.CalcSbjcBrushArea(componentSolid, componentBrushFaces, lowestAreaGraphy, topAreaValue, height, stander, arrQDZyRule, QDItemResult, countItem)
                            itemsResult.Add(QDItemResult, countItem)
                            QDItemsResult.Add(QDItemResult, countItem)
                        Else
                            '获取工料号为清单的计量
                            Me.CalcSbjcBrushArea(componentSolid, componentBrushFaces, lowestAreaGraphy, topAreaValue, height, stander, arrQDZyRule, QDItemResult, countItem)
                            Me.CalcSbjcBrushArea(componentSolid, componentBrushFaces, lowestAreaGraphy, topAreaValue, height, stander, arrDeZyRule, qdResult, countItem)

                            itemsResult.Add(QDItemResult, countItem)
                            QDItemsResult.Add(qdResult, countItem)

                        End If
                    Else
                        If stander Then
                            Dim sbjcArea = 0.0
                            If lowestAreaGraphy IsNot Nothing Then
                                sbjcArea = lowestAreaGraphy.CalcLen()
                            End If
                            QDItemResult.formula = "最低点平面图长度*高度=" & CTDbl(sbjcArea / 1000) & "*" & CTDbl(height / 1000) & "+顶部面积=" & CTDbl(topAreaValue / 1000 / 1000)
                            QDItemResult.result = sbjcArea / 1000 * height / 1000 + topAreaValue / 1000 / 1000
                        Else
                            Dim sbjcArea = 0.0
                            If componentBrushFaces IsNot Nothing Then
                                For Each face In componentBrushFaces
                                    sbjcArea += CType(face, Face).Area * 0.3048 * 0.3048
                                Next
                            End If
                            QDItemResult.formula = "模块实体面积+顶部面积=" & CTDbl(sbjcArea) & "+" & CTDbl(topAreaValue / 1000 / 1000)
                            QDItemResult.result = sbjcArea + topAreaValue / 1000 / 1000
                        End If
                        itemsResult.Add(QDItemResult, countItem)
                    End If

                ' Unknown count items get an empty formula and zero, but they are not added to
                ' either collection.
                Case Else
                    QDItemResult.formula = ""
                    QDItemResult.result = 0
            End Select
        Next
        ' Post-processing runs only in rule mode. Otherwise itemsResult is built but not passed on
        ' here.
        If isQDDERule Then
            GetItemResult(itemsResult, BaseGraphy.Mode.ZDYDE)
            GetItemResult(QDItemsResult, BaseGraphy.Mode.ZDYQD)
            GetQDResult(itemsResult, QDItemsResult)
            GetEnterpriseResult(QDItemsResult)
        End If
    End Sub

    '得到石材块体的实际面积
    Private Function GetSbjcSubArea(ByVal sbjcSolid As Solid, ByVal sbjcModuleFaces As FaceArray,
                                    ByVal colInterZj As Collection, ByVal colInterMtj As Collection,
                                    ByVal col3DCheckId As Collection, ByVal calcItem As String)
        ' Returns zero deductions when neither collection holds anything to subtract.
        Dim m_VolumeModule As New VolumeModuleInfo
        If (colInterMtj Is Nothing OrElse colInterMtj.Count = 0) AndAlso (colInterZj Is Nothing OrElse colInterZj.Count = 0) Then Return m_VolumeModule
        Dim interSolid = sbjcSolid
        Dim colDiffSolids As New Collection
        Dim m_InterMtjSolidList As New List(Of SolidInfo)
        Dim m_InterZjSolidList As New List(Of SolidInfo)
        Dim m_DiffMtjSolidList As New List(Of SolidInfo)
        Dim m_DiffZjSolidList As New List(Of SolidInfo)
        Dim m_MtjSolidList As New List(Of SolidInfo)
        Dim m_ZjSolidList As New List(Of SolidInfo)
        ' GetInterAndDiffSolid fills an inter list and a diff list for each collection and adds to
        ' colDiffSolids, which AddErrorInfo receives at the end.
        GetInterAndDiffSolid(interSolid, colInterMtj, m_InterMtjSolidList, m_DiffMtjSolidList, colDiffSolids, False)
        GetInterAndDiffSolid(interSolid, colInterZj, m_InterZjSolidList, m_DiffZjSolidList, colDiffSolids, False)
        ' needGetModuleInfo makes the GetInterSolid calls for non-planar faces run at most once
        ' per call, however many such faces there are.
        Dim needGetModuleInfo = True
        Dim xDir As Line = Nothing
        Dim yDir As Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        Dim xAxisMinValue = 0.0
        Dim yAxisMinValue = 0.0
        Dim xyzRef As String = "YZ"
        Dim axisInfo As New MTJClass.AxisInformation
        ' sbjcModuleFaces must not be Nothing. The callers pass arrays from GetSBJCModuleFaces or
        ' GetSBJCBrushFaces, which return an empty FaceArray rather than Nothing.
        For Each face As Face In sbjcModuleFaces
            '获得x,y方向的参考线以及原点点
            If TypeOf face Is PlanarFace Then
                Dim isCross As Boolean = False
                ' A face whose normal at UV (0.5, 0.5) is within PRECISION of +Z or -Z counts as
                ' horizontal, e.g. normal (0,0,-1) gives Z+1 = 0. Such faces are turned into plan
                ' graphics without the axis information.
                If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isCross = True
                End If
                '获取X,Y轴
                If CalcGeometry3D.GetRelativeCoordinate(face, xDir, yDir, originPt, vectorX, vectorY, xyzRef) Then
                    axisInfo.axisX = xDir
                    axisInfo.axisY = yDir
                    axisInfo.originPt = originPt
                    axisInfo.vectorX = vectorX
                    axisInfo.vectorY = vectorY
                    axisInfo.yRef = yAxisMinValue
                    axisInfo.xRef = xAxisMinValue
                    axisInfo.xyzRef = xyzRef

                    Dim m_SubArea() As GraphicsWithHole = Nothing
                    If isCross Then
                        CalcTransform.TransformFaceToAreaGraphy(face, m_SubArea)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(face, axisInfo, m_SubArea)
                    End If
                    If m_SubArea IsNot Nothing Then
                        For Each areagraphy In m_SubArea
                            Dim arroverObj As List(Of BasicOverObjClass1) = Nothing
                            '将solid与当前平面组成的open solid求交集，并作图
                            GetAreaGraphyParam(areagraphy, face, isCross, m_DiffZjSolidList, m_InterZjSolidList, axisInfo, 1, arroverObj)
                            GetAreaGraphyParam(areagraphy, face, isCross, m_DiffMtjSolidList, m_InterMtjSolidList, axisInfo, 2, arroverObj)
                            '求area的重叠区域
                            If arroverObj Is Nothing OrElse arroverObj.Count = 0 Then Continue For
                            Dim baseOverObj As New BasicOverObjClass1
                            baseOverObj.priority = 0
                            baseOverObj.obj = areagraphy
                            Dim realOverObj As List(Of BasicOverObjClass) = Nothing
                            GetModuleOverObj(baseOverObj, arroverObj, realOverObj)
                            If realOverObj Is Nothing OrElse realOverObj.Count = 0 Then Continue For
                            For Each item In realOverObj
                                Dim volume = item.obj.CalcArea / 1000 / 1000
                                Select Case item.priority
                                    Case 1
                                        m_VolumeModule.interZJModule += volume
                                    Case 2
                                        m_VolumeModule.interMtjModule += volume
                                End Select
                                ' The string form of the id is the key, so an element touching
                                ' several faces is recorded once.
                                If Not col3DCheckId.Contains(item.id.ToString) Then col3DCheckId.Add(item.id, item.id.ToString)
                            Next
                        Next
                    End If
                End If
            Else
                '减去与最底面求相交于内的体积
                If needGetModuleInfo Then
                    m_MtjSolidList = GetInterSolid(colInterMtj, interSolid, colDiffSolids, False)
                    m_ZjSolidList = GetInterSolid(colInterZj, interSolid, colDiffSolids, False)
                    needGetModuleInfo = False
                End If
                '计算模数分隔条与块体相交于模数分隔条内的体积
                m_VolumeModule.interZJModule += GetNeedSubArea(face, m_ZjSolidList, True)
                m_VolumeModule.interMtjModule += GetNeedSubArea(face, m_MtjSolidList, True)
            End If
        Next
        AddErrorInfo(Me.CurEle, colDiffSolids, calcItem)
        Return m_VolumeModule
    End Function

    '获取石材solid
    Private Function GetSBJCSolid(ByVal sbjc As Element) As Solid
        ' Solids are read at fine detail and unioned into one. If there are no solids, the result
        ' is Nothing.
        Dim componentSolids() As Solid = CalcGeometry3D.GetSolids(sbjc, False, ViewDetailLevel.Fine)

        Dim componentSolid As Solid = Nothing
        If componentSolids IsNot Nothing AndAlso componentSolids.Length > 0 Then
            componentSolid = Intersect.GetUnionSolid(componentSolids)
        End If
        Return componentSolid
    End Function

    '获取模块的所有面
    Private Function GetSBJCModuleFaces(ByVal sbjcSolid As Solid) As FaceArray
        Dim componentModuleFaces As New FaceArray
        If sbjcSolid Is Nothing Then Return componentModuleFaces
        For Each face As Face In sbjcSolid.Faces
            ' Non-planar faces are always kept. Planar faces are kept unless their normal at UV
            ' (0.5, 0.5) is within PRECISION of straight up or down, e.g. (1,0,0) is kept and
            ' (0,0,1) dropped, so sloped planar faces stay.
            If Not TypeOf face Is PlanarFace Then
                componentModuleFaces.Append(face)    '柱
            ElseIf Not (Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION) AndAlso
                 Not (Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION) Then
                '只添加除了顶面平面、底面平面的其它面
                componentModuleFaces.Append(face)
            End If
        Next
        Return componentModuleFaces
    End Function

    '获取刷子的所有面
    Private Function GetSBJCBrushFaces(ByVal sbjcSolid As Solid) As FaceArray
        Dim componentModuleFaces As New FaceArray
        If sbjcSolid Is Nothing Then Return componentModuleFaces
        For Each face As Face In sbjcSolid.Faces
            If Not TypeOf face Is PlanarFace Then
                componentModuleFaces.Append(face)    '柱
            ElseIf Not (Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION) Then
                '只添加除了底面平面的其它面
                componentModuleFaces.Append(face)
            End If
        Next
        Return componentModuleFaces
    End Function


    '获取石材元素相交的所有模数分隔条以及楼板边
    Private Sub GetAllMTJInterElems(ByVal doc As Document, ByVal mtj As Element)
        ' Candidates come from a bounding-box search and are filtered by class name below. If the
        ' search returns Nothing, the collections stay empty.
        Dim arrInterElem = Intersect.GetAllIntersectElemInBox(doc, mtj, False, False, False)
        If arrInterElem Is Nothing Then Exit Sub
        MemoryProperDataClass.GetBoardPlyByType(doc, mtj)

        For Each elem In arrInterElem
            ' The element itself can turn up in its own box search, so it is skipped.
            If elem.Id.IntegerValue = mtj.Id.IntegerValue Then Continue For
            ' A slab edge is kept only if it has one of the two class names. It then still falls
            ' through to the class-name Select Case below.
            If TypeOf elem Is SlabEdge Then
                Dim templatestr = RevitDBOClass.GetProperValue(elem, doc, CLASSNAME)
                If templatestr = FPBQD OrElse templatestr = PMTBBQD Then
                    colSlabEdge.Add(elem)
                Else
                    Continue For
                End If
            End If
            ' The class name decides the bucket: "幕墙嵌板" goes to colMtj, the four other names go to
            ' colZJ, and any other name is ignored.
            Select Case MemoryProperDataClass.GetComponentClassName(elem, elem.Document, CLASSNAME)
                Case "幕墙嵌板"
                    colMtj.Add(elem)
                Case "幕墙竖挺", "外部竖梃", "异形竖挺", "幕墙横梁"
                    colZJ.Add(elem)
            End Select
        Next

    End Sub

End Class
