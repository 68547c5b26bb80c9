' Picks, from candidate elements, those whose height range meets a given range. It then finds the
' crossing element above or below that range and reports the lengths outside and inside it, plus
' an interface width. GetAllLinkInfoByHeight runs first: it reads the shared m_doc, keeps
' upward-facing elements and turns their bounding boxes into rounded millimetre heights stored as
' NewElementBaseInfo. GetUpperCrossInformation and GetLowerCrossInformation each take that list,
' pick an extreme candidate, walk through stacked elements to a contiguous boundary and build a
' CrossInfoClass. Both get the width from GetInstercertElemBhc, which asks CalParamManager for a
' value keyed by element class and side.
Imports Autodesk.Revit.DB
Imports RevitGeometryLib
Imports RebarEngine.Calculate
Imports RevitLib.LevelClass

Public Class IntersectionFilteringClass
    ''' <summary>
    ''' 计算条件：添加底部筋或顶部筋（size 定义的值）
    ''' </summary>
    ''' <param name="listEle"></param>
    ''' <param name="AbsoluteUpHeight"></param>
    ''' <param name="AbsoluteDownHeight"></param>
    ''' <returns></returns>
    Public Shared Function GetAllLinkInfoByHeight(ByVal listEle As List(Of Element), _
                                      ByVal AbsoluteUpHeight As Double, ByVal AbsoluteDownHeight As Double,
                                      ByRef intersectDic As Dictionary(Of String, BoundingBoxXYZ)) As List(Of NewElementBaseInfo)
        
        ' Null or empty input gives Nothing rather than an empty list, so callers must test for
        ' Nothing.
        If listEle Is Nothing OrElse listEle.Count = 0 Then
            Return Nothing
        End If

        '过滤后的所有构建
        Dim allLinkList As New List(Of NewElementBaseInfo)


        For Each ele As Element In listEle
            ' Elements with no top planar face are skipped.
            Dim planetoFace As PlanarFace = GeometryGraphy.GetFloorTopPlanarFace(m_doc.Application, ele)
            If planetoFace Is Nothing Then
                Continue For
            End If

            ' Only elements whose top face normal has Z within 0.001 of 1, that is faces pointing
            ' straight up, are kept; sloped or downward faces are dropped.
            If Math.Abs(planetoFace.FaceNormal.Z - 1) >= 0.001 Then
                Continue For
            End If

            ' The box is fetched with intersectDic passed through by reference; only its Z extents
            ' are used below.
            Dim KZJBox As BoundingBoxXYZ = BoxRelate.GetSolidBox(ele, 0, intersectDic)

            ' Z values in feet times 304.8 give millimetres, rounded to whole numbers; a box from
            ' 0 to 10 ft becomes heights 0 and 3048.
            Dim upHeight As Double = Math.Round(KZJBox.Max.Z * 304.8)
            Dim DownHeight As Double = Math.Round(KZJBox.Min.Z * 304.8)

            ' Overlap test with 1 mm slack on each side: for a range 0–3000, an element whose
            ' bottom is 3001 is kept because 3000 is not above 3000, but one starting at 3002 is
            ' skipped; merely touching elements therefore count.
            If DownHeight - 1 > AbsoluteUpHeight OrElse upHeight + 1 < AbsoluteDownHeight Then
                Continue For
            End If

            ' The class name is empty and both graphics blocks are Nothing; the cross methods use
            ' only the element and its heights.
            Dim eleInfo As New NewElementBaseInfo(ele, "", upHeight, DownHeight, Nothing, Nothing)
            allLinkList.Add(eleInfo)
        Next

        ' The list can be empty when every element is filtered out, and the cross methods then
        ' return Nothing for it.
        Return allLinkList
    End Function

    ''' <summary>
    ''' 获取非顶部筋
    ''' </summary>
    ''' <param name="allLinkList"></param>
    ''' <param name="AbsoluteUpHeight"></param>
    ''' <param name="AbsoluteDownHeight"></param>
    ''' <param name="ParamMgr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUpperCrossInformation(ByVal allLinkList As List(Of NewElementBaseInfo), _
                                          ByVal AbsoluteUpHeight As Double, ByVal AbsoluteDownHeight As Double,
                                          ByRef ParamMgr As CalParamManager) As CrossInfoClass
        ' A Nothing or empty list yields Nothing, the same result as finding no crossing element.
        If allLinkList Is Nothing OrElse allLinkList.Count = 0 Then
            Return Nothing
        End If

        '上面交叉构件
        Dim UpperCross As NewElementBaseInfo = Nothing
        '上面交叉构件高度
        Dim UpperCrossHeight As Double = Double.MinValue

        For Each eleInfo As NewElementBaseInfo In allLinkList

            ' Candidates must reach the range top (within 0.1) and have their bottom strictly
            ' above the range bottom; the highest top among them wins, and on ties the first one
            ' stays.
            Dim eleTopHeight As Double = eleInfo.upHeight
            Dim eleBottomHeight As Double = eleInfo.downHeight

            '判断构件高度是否和计算构件高度有交集
            If Not (eleTopHeight + 0.1 >= AbsoluteUpHeight AndAlso eleBottomHeight > AbsoluteDownHeight) Then
                Continue For
            End If


            If eleTopHeight > UpperCrossHeight Then
                '差向上的交叉构件
                UpperCross = eleInfo
                UpperCrossHeight = eleTopHeight
            End If
        Next

        Dim rtInfo As CrossInfoClass = Nothing

        If Not UpperCross Is Nothing Then

            '查找到的最高层若不与上一层连通，则更改为连通楼层
            Dim tmpElem As Element = UpperCross.elem
            ' Starting from the winner's bottom, each pass looks for any element spanning that
            ' level (top above it, bottom more than 0.1 below it) and steps down to that element's
            ' bottom, stopping when none spans it. Each step lowers the level by more than 0.1
            ' over a finite list, so the loop ends. Example: a winner at 3000–3500 and another
            ' element at 2800–3100 move the level from 3000 to 2800.
            Dim tmpUpHeight As Double = UpperCross.downHeight
            Do While True
                Dim bContinue As Boolean = False
                For Each pNextEleInfo As NewElementBaseInfo In allLinkList
                    If pNextEleInfo.upHeight + 0.1 > tmpUpHeight AndAlso pNextEleInfo.downHeight + 0.1 < tmpUpHeight Then
                        tmpUpHeight = pNextEleInfo.downHeight
                        bContinue = True
                        Exit For
                    End If
                Next
                If Not bContinue Then
                    Exit Do
                End If
            Loop
            Dim OutS As Double '构件外部长度
            Dim InS As Double '构件内部长度
            Dim xyCol As Double '构件交界面宽度
            ' OutS is the part of the range above the boundary, never negative; InS runs from the
            ' boundary up to the winner's top. Continuing the example with range top 3000: OutS =
            ' 200 and InS = 3500 − 2800 = 700.
            OutS = Math.Round(Math.Max(0, AbsoluteUpHeight - tmpUpHeight))
            InS = Math.Round(UpperCross.upHeight - tmpUpHeight)
            ' The width comes from the winning element with the Top side.
            xyCol = GetInstercertElemBhc(tmpElem, BHCSideEnum.Top, ParamMgr)

            rtInfo = New CrossInfoClass(OutS, InS, xyCol)
        End If

        ' Nothing when no element qualified.
        Return rtInfo
    End Function


    Public Shared Function GetLowerCrossInformation(ByVal allLinkList As List(Of NewElementBaseInfo), _
                                          ByVal AbsoluteUpHeight As Double, ByVal AbsoluteDownHeight As Double,
                                          ByRef ParamMgr As CalParamManager) As CrossInfoClass
        If allLinkList Is Nothing OrElse allLinkList.Count = 0 Then
            Return Nothing
        End If

        '下面交叉构件
        Dim DownperCross As NewElementBaseInfo = Nothing
        '下面交叉构件高度
        Dim DownperCrossHeight As Double = Double.MaxValue

        For Each eleInfo As NewElementBaseInfo In allLinkList

            ' Candidates lie below: top strictly under the range top and bottom more than 0.1
            ' under the range bottom; the lowest bottom wins, and on ties the first one stays.
            Dim eleTopHeight As Double = eleInfo.upHeight
            Dim eleBottomHeight As Double = eleInfo.downHeight

            '判断构件高度是否和计算构件高度有交集
            If eleTopHeight < AbsoluteUpHeight AndAlso eleBottomHeight + 0.1 < AbsoluteDownHeight Then
                If eleBottomHeight < DownperCrossHeight Then
                    DownperCross = eleInfo
                    DownperCrossHeight = eleBottomHeight
                End If
            End If

        Next

        Dim rtInfo As CrossInfoClass = Nothing
        If Not DownperCross Is Nothing Then


            '判断是否是连通
            Dim tmpElem As Element = DownperCross.elem
            ' Mirror of the upper walk: starting at the winner's top, it repeatedly steps up to
            ' the top of any element whose bottom is at or below the level plus 0.1 and whose top
            ' is more than 0.1 above it. Each step raises the level by more than 0.1, so the loop
            ' ends.
            Dim tmpDownHeight As Double = DownperCross.upHeight
            Do While True
                Dim bContinue As Boolean = False
                For Each pNextEleInfo As NewElementBaseInfo In allLinkList
                    If pNextEleInfo.downHeight < tmpDownHeight + 0.1 AndAlso pNextEleInfo.upHeight > tmpDownHeight + 0.1 Then
                        tmpDownHeight = pNextEleInfo.upHeight
                        bContinue = True
                        Exit For
                    End If
                Next
                If Not bContinue Then
                    Exit Do
                End If
            Loop

            Dim OutS As Double '构件外部长度
            Dim InS As Double '构件内部长度
            Dim xyCol As Double '构件交界面宽度

            ' Example with range 0–3000, a winner at −500–0 and another element at −100–300: the
            ' level climbs from 0 to 300, so OutS = 300 and InS = 300 − (−500) = 800.
            OutS = Math.Round(Math.Max(0, tmpDownHeight - AbsoluteDownHeight))
            InS = Math.Round(tmpDownHeight - DownperCross.downHeight)
            ' The width comes from the winning element with the Bottom side.
            xyCol = GetInstercertElemBhc(tmpElem, BHCSideEnum.Bottom, ParamMgr)

            rtInfo = New CrossInfoClass(OutS, InS, xyCol)
        End If

        Return rtInfo
    End Function

    ''' <summary>
    ''' Returns 0 when no parameter manager is supplied; otherwise the element's CInstance supplies
    ''' the value through GetBhcByKey.
    ''' </summary>
    Public Shared Function GetInstercertElemBhc(ByVal ele As Element, ByVal sideCase As BHCSideEnum, ByRef ParamMgr As CalParamManager) As Double
        If ParamMgr Is Nothing Then
            Return 0.0
        End If

        Dim Ci As DB.CInstance = ParamMgr.CreateCInstance(ele)

        Dim FilterStr As String = ""
        ' For C柱 the key depends on side: Bottom gives "B边" and Top gives "H边". The listed beam
        ' classes always use "围梁". Any other class, or a C柱 with side None or Side, passes the
        ' initial empty key.
        Select Case Ci.ClassName
            Case C柱
                If sideCase = BHCSideEnum.Bottom Then
                    FilterStr = "B边"
                ElseIf sideCase = BHCSideEnum.Top Then
                    FilterStr = "H边"
                End If
            Case C梁, C次梁, C主梁, C砖混梁, C墙梁
                FilterStr = "围梁"
            Case Else

        End Select

        Return Ci.GetBhcByKey(FilterStr)
    End Function

    ''' <summary>
    ''' Side values passed to GetInstercertElemBhc; only Top and Bottom change the C柱 key.
    ''' </summary>
    Public Enum BHCSideEnum
        None = 0
        Top = 1
        Bottom = 2
        Side = 3
    End Enum
End Class
