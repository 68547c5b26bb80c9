' Computes quantity data for door, window and wall-opening elements. The GetYD overloads take the
' solid styled "云梯" out of an element and sort its side faces. GetInterVol and GetInterArea
' measure how much of a solid, or of its faces, overlaps crossing poles and walls.
' GetMLCDoorWindowAreaFormula turns type parameters into opening areas and "A1=" formula strings.
' The methods share the class's m_doc document and read the current element curEle, which must
' already be set. OrderCountItem moves the door and window headers to the front of a count-item
' collection.
Imports System.Math
Imports System.Data.OleDb
Imports System.Collections.ObjectModel

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit

Imports ProjectXmlAndImge

Imports CptLib
Imports GraphyLib
Imports GraphicsMathLib
Imports CadLib

Imports CPTCalc.Intersect
Imports System.Windows.Forms

Imports CPTCalc.Data.CalcResultData
Imports RevitLib
Imports CPTCalc.CalcDataBase
Imports CPTCalc.ValueExtract
Imports CPTCalc.ExternalData

Partial Public Class DoorWindowClass
    Inherits BaseGraphy

#Region "计算函数"

    ''' <summary>
    ''' Takes the first solid of elem, at fine detail, whose graphics style is named "云梯", and
    ''' appends its faces to the two caller lists. A planar face counts only if its normal is within
    ''' 0.01 of perpendicular to Z. Such a face always reaches listAllFace, but reaches listFace
    ''' only when its area differs from dtArea by at least 1 mm²; the area is converted from square
    ''' feet to mm² by 304.8². Non-planar faces go into both lists. Returns Nothing, with the lists
    ''' untouched, when there are no solids or no such style.
    ''' </summary>
    Private Function GetYD(elem As Element,
                           dtArea As Double,
                           ByRef listFace As List(Of Face),
                           ByRef listAllFace As List(Of Face)) As Solid
        '得到云梯 包含云茶及梯子
        Dim allSolid() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If allSolid Is Nothing Then Return Nothing
        Dim solidYD As Solid = Nothing
        For Each sol As Solid In allSolid
            ' Styles are looked up through m_doc; a solid with no style gives Nothing and fails
            ' the IsNot test.
            Dim gicoStyle As GraphicsStyle = m_doc.GetElement(sol.GraphicsStyleId)
            If gicoStyle IsNot Nothing AndAlso gicoStyle.Name = "云梯" Then
                solidYD = sol
                ' Only the first matching solid is used; later solids with the same style are
                ' ignored, unlike the two-area overload, which unions them.
                Exit For
            End If
        Next
        If solidYD Is Nothing Then Return Nothing

        For Each face As Face In solidYD.Faces
            If TypeOf face Is PlanarFace Then
                ' A planar face has one normal everywhere, so sampling at (0.5, 0.5) gives the
                ' face normal. Horizontal and sloped planar faces fail this test and are left out
                ' of both lists.
                If Abs(face.ComputeNormal(New UV(0.5, 0.5)).DotProduct(XYZ.BasisZ)) < 0.01 Then
                    ' Example: a 2 ft² face is 2 × 92,903.04 = 185,806.08 mm². With dtArea
                    ' 185,806.5 the gap is 0.42 mm², under 1, so the face is kept out of listFace
                    ' but still added to listAllFace.
                    If Abs(face.Area * 304.8 * 304.8 - dtArea) >= 1 Then
                        listFace.Add(face)
                    End If
                    listAllFace.Add(face)
                End If
            Else
                ' Curved faces are kept without any orientation or area test.
                listFace.Add(face)
                listAllFace.Add(face)
            End If
        Next

        Return solidYD
    End Function

    ''' <summary>
    ''' Sorts faces the same way as the single-area overload, but with two differences. Every solid
    ''' styled "云梯" is merged through Intersect.GetUnionSolid into one solid. A side face is kept
    ''' out of listFace when its area is within 1 mm² of either dtArea1 or dtArea2.
    ''' </summary>
    Private Function GetYD(elem As Element,
                           dtArea1 As Double, dtArea2 As Double,
                           ByRef listFace As List(Of Face),
                           ByRef listAllFace As List(Of Face)) As Solid
        '得到云梯 包含云茶及梯子
        Dim allSolid() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If allSolid Is Nothing Then Return Nothing
        Dim solidYD As Solid = Nothing
        For Each sol As Solid In allSolid
            Dim gicoStyle As GraphicsStyle = m_doc.GetElement(sol.GraphicsStyleId)
            If gicoStyle IsNot Nothing AndAlso gicoStyle.Name = "云梯" Then
                If solidYD Is Nothing Then
                    solidYD = sol
                Else
                    ' The union is built step by step, so three matching solids give
                    ' union(union(a, b), c).
                    solidYD = Intersect.GetUnionSolid(solidYD, sol)
                End If
            End If
        Next
        If solidYD Is Nothing Then Return Nothing

        For Each face As Face In solidYD.Faces
            If TypeOf face Is PlanarFace Then
                If Abs(face.ComputeNormal(New UV(0.5, 0.5)).DotProduct(XYZ.BasisZ)) < 0.01 Then
                    ' Both gaps must be at least 1 mm² for the face to enter listFace; matching
                    ' either excluded area is enough to leave it out.
                    If Abs(face.Area * 304.8 * 304.8 - dtArea1) >= 1 AndAlso Abs(face.Area * 304.8 * 304.8 - dtArea2) >= 1 Then
                        listFace.Add(face)
                    End If
                    listAllFace.Add(face)
                End If
            Else
                listFace.Add(face)
                listAllFace.Add(face)
            End If
        Next

        Return solidYD
    End Function


    '获得相交的体积
    Private Sub GetInterVol(solid As Solid,
                            colCrossPole As Collection,
                            colCrossWall As Collection,
                            ByRef outPoleVol As Double,
                            ByRef outWallVol As Double,
                            calcItem As String)
        ' With no solid the method returns at once, leaving outPoleVol and outWallVol as the
        ' caller set them.
        If solid Is Nothing Then Return
        Dim newSolid = solid
        Dim colDeleteConfig = New Collection
        ' Pole volume is computed before wall volume. Both calls fill the same colDeleteConfig, so
        ' entries from the first call are still there for the second call and for AddErrorInfo.
        outPoleVol = GetIntersectVolume(colCrossPole, newSolid, colDeleteConfig, False)
        outWallVol = GetIntersectVolume(colCrossWall, newSolid, colDeleteConfig, False)
        ' Records the collected entries against curEle under calcItem, so curEle must be the
        ' element being measured.
        AddErrorInfo(curEle, colDeleteConfig, calcItem)
    End Sub

    '获得相交的暗梁的面积
    Private Sub GetInterArea(solid As Solid,
                             listFace As List(Of Face),
                             colCrossPole As Collection,
                             colCrossWall As Collection,
                             ByRef outPoleArea As Double,
                             ByRef outWallArea As Double,
                             calcItem As String)
        ' Returns without touching the totals when solid or listFace is missing. Otherwise it adds
        ' to outPoleArea and outWallArea with +=, so the caller must start them at zero or at a
        ' total to extend.
        If solid Is Nothing OrElse listFace Is Nothing Then Return
        Dim newSolid = solid
        Dim colDeleteConfig = New Collection
        '统一柱子和墙相交,云梯不作为碰撞删除配置传入
        Dim colYt As New Collection()
        ' The priority-1 solid used below comes from curEle, not from the solid argument: it is
        ' the first solid whose style name contains the YunTi layer name. If none matches, solidYD
        ' stays Nothing and is passed on as is.
        Dim allYunTi() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        Dim solidYD As Solid = Nothing
        For Each sol As Solid In allYunTi
            Dim gicoStyle As GraphicsStyle = m_doc.GetElement(sol.GraphicsStyleId)
            If gicoStyle IsNot Nothing AndAlso gicoStyle.Name.Contains(SolidLayerName.YunTi.ToString) Then
                solidYD = sol
                Exit For
            End If
        Next
        Dim colSolidInfoPole As New List(Of SolidInfo)
        Dim colSolidInfoPoleNo As New List(Of SolidInfo)
        Dim colSolidInfoPoleAll As New List(Of SolidInfo)
        ' Splits the crossing poles, then the crossing walls, into pieces that intersect newSolid
        ' and pieces that do not. These lists feed the priority 2 and 3 projections below.
        GetInterAndDiffSolid(newSolid, colCrossPole, colSolidInfoPole, colSolidInfoPoleNo, colDeleteConfig, False)
        Dim colSolidInfoWall As New List(Of SolidInfo)
        Dim colSolidInfoWallNo As New List(Of SolidInfo)
        Dim colSolidInfoWallAll As New List(Of SolidInfo)
        GetInterAndDiffSolid(newSolid, colCrossWall, colSolidInfoWall, colSolidInfoWallNo, colDeleteConfig, False)

        '选取面的相对坐标系
        Dim xAxis As Line = Nothing
        Dim yAxis As Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vX As XYZ = Nothing
        Dim vY As XYZ = Nothing
        Dim lenRef As Double = 0.0
        ' lenRef and areaRef stay 0 and are copied into moduleAxis for every face.
        Dim areaRef As Double = 0.0
        Dim axisBeginEnd As String = CommonConstStrC.c_XYZ00_V20
        Dim moduleAxis As New MTJClass.AxisInformation()
        '柱子和墙之间的遮挡
        Dim IsEleGT8M As Boolean = True
        If listFace IsNot Nothing AndAlso listFace.Count > 0 Then
            For Each face As Face In listFace
                If TypeOf face Is PlanarFace Then
                    Dim isHorizontal As Boolean = False
                    ' A face counts as horizontal when its normal's Z is within PRECISION of +1 or
                    ' -1. Horizontal faces are flattened without the face axis; all others are
                    ' flattened through moduleAxis.
                    If Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isHorizontal = True
                    End If
                    ' A face that gets no relative coordinate system contributes nothing.
                    ' moduleAxis is one object, overwritten for each face that succeeds.
                    If CalcGeometry3D.GetRelativeCoordinate(face, xAxis, yAxis, originPt, vX, vY, axisBeginEnd) Then
                        moduleAxis.axisX = xAxis
                        moduleAxis.axisY = yAxis
                        moduleAxis.originPt = originPt
                        moduleAxis.vectorX = vX
                        moduleAxis.vectorY = vY
                        moduleAxis.yRef = areaRef
                        moduleAxis.xRef = lenRef
                        moduleAxis.xyzRef = axisBeginEnd

                        '2)转换为CAD坐标
                        Dim graphyFace As CptLib.GraphicsWithHole() = Nothing
                        If isHorizontal Then
                            CalcTransform.TransformFaceToAreaGraphy(face, graphyFace)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(face, moduleAxis, graphyFace)
                        End If
                        ' Faces that cannot be turned into area graphics add nothing.
                        If graphyFace Is Nothing Then Continue For

                        '3)计算
                        For Each graphy As CptLib.GraphicsWithHole In graphyFace
                            '3.1)设置所有模数计算类
                            Dim listBasicOverClass As List(Of BasicOverObjClass1) = Nothing

                            '识别云梯
                            GetAreaGraphyParam(graphy, face, isHorizontal, solidYD, moduleAxis, 1, listBasicOverClass)

                            '识别柱子
                            GetAreaGraphyParam(graphy, face, isHorizontal, colSolidInfoPoleNo, colSolidInfoPole, moduleAxis, 2, listBasicOverClass)
                            '识别墙
                            GetAreaGraphyParam(graphy, face, isHorizontal, colSolidInfoWallNo, colSolidInfoWall, moduleAxis, 3, listBasicOverClass)


                            '3.2)得到计算优先级
                            If listBasicOverClass IsNot Nothing AndAlso listBasicOverClass.Count <> 0 Then
                                ' Each region of the face gets a priority-0 base object.
                                ' GetModuleOverObj resolves it against the collected projections,
                                ' priority 1 (云梯 solid), 2 (poles) and 3 (walls), and returns the
                                ' result in bClass.
                                Dim tempBasy As New BasicOverObjClass1
                                tempBasy.priority = 0
                                tempBasy.obj = graphy
                                Dim bClass As List(Of BasicOverObjClass) = Nothing
                                GetModuleOverObj(tempBasy, listBasicOverClass, bClass)
                                '3.2.3)对每一个部件的投影赋值        
                                If bClass IsNot Nothing AndAlso bClass.Count Then
                                    For Each bClassPT As BasicOverObjClass In bClass
                                        ' CalcArea is divided by 1000 twice, the same step the
                                        ' class applies to mm values elsewhere. Pieces of priority
                                        ' 2 go to pole area and pieces of priority 3 to wall area;
                                        ' priority 1 is counted in neither.
                                        Dim w = bClassPT.obj.CalcArea / 1000 / 1000
                                        Select Case bClassPT.priority
                                            Case 2
                                                outPoleArea += w
                                            Case 3
                                                outWallArea += w
                                        End Select
                                    Next
                                End If
                            End If
                        Next
                    End If
                Else
                    '非平面的情况
                    If IsEleGT8M Then
                        ' GetInterSolid gives the pole and wall solids that overlap newSolid.
                        ' GetNeedSubArea then measures, for each list, the part of this curved
                        ' face to subtract.
                        colSolidInfoPoleAll = GetInterSolid(colCrossPole, newSolid, colDeleteConfig, False)
                        colSolidInfoWallAll = GetInterSolid(colCrossWall, newSolid, colDeleteConfig, False)
                    End If
                    outPoleArea += GetNeedSubArea(face, colSolidInfoPoleAll, True)
                    outWallArea += GetNeedSubArea(face, colSolidInfoWallAll, True)
                End If

            Next
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Rebuilds the collection with the door header first, the window header second, then the other
    ''' items in their original order. Both headers appear even if countItem lacked them. Items are
    ''' keyed by their own text, so duplicates are skipped. Example: {X, window header, Y} becomes
    ''' {door header, window header, X, Y}. Missing or empty input is returned unchanged.
    ''' </summary>
    Public Sub OrderCountItem(ByRef countItem As Collection)
        If countItem Is Nothing OrElse countItem.Count = 0 Then Return
        Dim tempCount = New Collection
        tempCount.Add(c_cptHeader_DOOR_A1, c_cptHeader_DOOR_A1)
        tempCount.Add(c_cptHeader_WINDOW_A1, c_cptHeader_WINDOW_A1)
        For Each VARIABLE In countItem
            ' Each item is cast to String and used as its own key, so the cast fails on non-string
            ' items.
            Dim varString = CType(VARIABLE, String)
            If tempCount.Contains(varString) = False Then
                tempCount.Add(varString, varString)
            End If
        Next
        ' Replaces the caller's reference with the new collection instead of reordering the
        ' original one.
        countItem = tempCount
    End Sub

#Region "获取墙洞、门窗表达式"
    '获取墙洞、门窗表达式
    Private Function GetMLCDoorWindowAreaFormula(sectionType As String, profileArea As Double) As MLCProPerty
        ' Reads opening sizes from the type of curEle, according to sectionType, and builds door,
        ' window and combined areas with formula strings. Any other sectionType leaves all three
        ' areas at 0 and the formulas empty. The opening total is then subtracted from
        ' profileArea, which is divided by 1000 twice, and everything is returned in one
        ' MLCProPerty.
        Dim retMLCPro = New MLCProPerty
        Dim doorWindowArea As Double = 0
        Dim doorWindowFormula As String = String.Empty
        Dim doorArea As Double = 0
        Dim doorFormula As String = String.Empty
        Dim windowArea As Double = 0
        Dim windowFormula As String = String.Empty
        Dim subtractArea As Double = 0
        Dim subtractFormula As String = String.Empty
        Dim eleType = m_doc.GetElement(curEle.GetTypeId)
        Select Case sectionType
            Case CommonConstStrC.c_curveWall '曲墙墙洞
                Dim wallDoorHei As Double = 0
                ' Each parameter is read as text and used only when that text exists and is
                ' non-empty; it is then converted to Double. A missing value stays 0.
                If RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_bufferHeight) IsNot Nothing AndAlso RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_bufferHeight).Length > 0 Then
                    wallDoorHei = RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_bufferHeight)
                End If
                Dim wallDoorLen As Double = 0
                If RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_pianBanWidth) IsNot Nothing AndAlso RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_pianBanWidth).Length > 0 Then
                    wallDoorLen = RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_pianBanWidth)
                End If
                Dim doorHeight As Double = 0
                If RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorHeight_R1) IsNot Nothing AndAlso RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorHeight_R1).Length > 0 Then
                    doorHeight = RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorHeight_R1)
                End If
                Dim doorLen As Double = 0
                If RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorWidth_R1) IsNot Nothing AndAlso RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorWidth_R1).Length > 0 Then
                    doorLen = RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorWidth_R1)
                End If

                ' Curved wall: the door part is c_bufferHeight × c_pianBanWidth and the window
                ' part is c_doorHeight_R1 × c_doorWidth_R1. Both products are divided by 1000
                ' twice, and the formulas list each size divided by 1000.
                doorWindowArea = (wallDoorHei * wallDoorLen + doorHeight * doorLen) / 1000 / 1000
                doorWindowFormula = "A1=" + CTDbl(wallDoorHei / 1000) + "*" + CTDbl(wallDoorLen / 1000) + "+" + CTDbl(doorHeight / 1000) + "*" + CTDbl(doorLen / 1000)
                doorArea = wallDoorHei * wallDoorLen / 1000 / 1000
                doorFormula = "A1=" + CTDbl(wallDoorHei / 1000) + "*" + CTDbl(wallDoorLen / 1000)
                windowArea = doorHeight * doorLen / 1000 / 1000
                windowFormula = "A1=" + CTDbl(doorHeight / 1000) + "*" + CTDbl(doorLen / 1000)
            Case CommonConstStrC.c_rectangularHole '直线墙洞
                Dim doorHeight As Double = 0
                If RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorHeight_R1) IsNot Nothing AndAlso RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorHeight_R1).Length > 0 Then
                    doorHeight = RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorHeight_R1)
                End If
                Dim doorLen As Double = 0
                If RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorWidth_R1) IsNot Nothing AndAlso RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorWidth_R1).Length > 0 Then
                    doorLen = RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorWidth_R1)
                End If
                Dim doorRadius As Double = 0
                If RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_circularHoleRadius) IsNot Nothing AndAlso RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_circularHoleRadius).Length > 0 Then
                    doorRadius = RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_circularHoleRadius)
                End If

                ' Rectangular hole: the door part is height × width, and the window part is a
                ' circle using π rounded to 3.142. Example: 2000 × 1000 with radius 500 gives 2 +
                ' 3.142 × 0.25 = 2.7855; the formula lists the circle as radius*radius*3.142.
                doorWindowArea = (doorHeight * doorLen + Math.Round(Math.PI, 3) * doorRadius * doorRadius) / 1000 / 1000
                doorWindowFormula = "A1=" + CTDbl(doorHeight / 1000) + "*" + CTDbl(doorLen / 1000) + "+" + CTDbl(doorRadius / 1000) + "*" + CTDbl(doorRadius / 1000) + "*" + CTDbl(Math.Round(Math.PI, 3))
                doorArea = doorHeight * doorLen / 1000 / 1000
                doorFormula = "A1=" + CTDbl(doorHeight / 1000) + "*" + CTDbl(doorLen / 1000)
                windowArea = Math.Round(Math.PI, 3) * doorRadius * doorRadius / 1000 / 1000
                windowFormula = "A1=" + CTDbl(doorRadius / 1000) + "*" + CTDbl(doorRadius / 1000) + "*" + CTDbl(Math.Round(Math.PI, 3))
            Case CommonConstStrC.c_circularHole     '圆形洞
                Dim doorWidth As Double = 0
                If RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_onceDoorWidth) IsNot Nothing AndAlso RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_onceDoorWidth).Length > 0 Then
                    doorWidth = RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_onceDoorWidth)
                End If
                Dim doorThickness As Double = 0
                If RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorHoleDownWidth) IsNot Nothing AndAlso RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorHoleDownWidth).Length > 0 Then
                    doorThickness = RevitDBOClass.GetProperValue(eleType, m_doc, CommonConstStrC.c_doorHoleDownWidth)
                End If
                ' Circular hole: the two parameter values are added as read, with no /1000
                ' scaling, and serve directly as the door and window areas.
                doorWindowArea = doorWidth + doorThickness
                doorWindowFormula = "A1=" + CTDbl(doorWidth) + "+" + CTDbl(doorThickness)
                doorArea = doorWidth
                doorFormula = "A1=" + CTDbl(doorWidth)
                windowArea = doorThickness
                windowFormula = "A1=" + CTDbl(windowArea)
        End Select
        '减去剪力墙的墙柱墙梁,圈梁面积改为用户自定义
        subtractArea = profileArea / 1000 / 1000 - doorWindowArea
        If Math.Abs(subtractArea) < 0.0001 Then
            subtractArea = 0
        End If
        ' The formula shows profile minus door minus window, although the value was taken from the
        ' combined opening total.
        subtractFormula = "A1=" + CTDbl(profileArea / 1000 / 1000) + "-" + CTDbl(doorArea) + "-" + CTDbl(windowArea)
        ' When the openings exceed the profile, a single-component run shows a message for curEle
        ' and returns a new MLCProPerty with none of its fields set here. Any other run throws a
        ' plain Exception.
        If subtractArea < 0 Then
            If IsSingleComponentCalc Then
                Dim prompt As New Prompt
                prompt.ShowOutofSettingMessage(curEle)

                Return retMLCPro
            Else
                subtractArea = 0
                subtractFormula = ""
                Throw New Exception()
            End If
        End If

        retMLCPro.doorArea = doorArea
        retMLCPro.doorFormula = doorFormula
        retMLCPro.windowArea = windowArea
        retMLCPro.windowFormula = windowFormula
        retMLCPro.stableArea = subtractArea
        retMLCPro.stableFormula = subtractFormula
        retMLCPro.mlcArea = profileArea / 1000 / 1000
        ' mlcFormula holds only the number, without the "A1=" prefix used by the other formulas.
        retMLCPro.mlcFormula = CTDbl(profileArea / 1000 / 1000)
        Return retMLCPro
    End Function

#End Region


End Class
