' Computes the skirting-board area of the current wall and a readable formula into calcResult,
' driven by the rule strings in arrRule. Each rule that is present enables one deduction source:
' pole collections, other walls, or intersecting element collections gathered in a TWallInterElem.
' Two flag rules choose the height subtracted from the wall height and which girder IDs go into
' cola. The wall's side face then yields per-type intersection areas from GetWQMSubArea, GetJBLen
' yields the bottom length, and the result combines these in metres.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports CADLib
Imports CptLib
Imports ElevationLib
Imports CommonLib.CommonClass
Imports Func

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' calcResult is filled only when arrRule has entries and the wall is rectangular, but the
    ''' deduction check at the end always runs.
    ''' </summary>
    Private Sub CalcTWallDTJB(wallSideObjs As Collection, arrRule As ArrayList,
                              girderHeight As Double, colGirderBoard3DCheckId As Collection,
                              onlyGirderHeight As Double, colGirder3DCheckId As Collection,
                              rfqGirderVol As Double, isHaveGirder As Boolean, dtjbDoorWindowArea As Double, ByRef calcResult As CptLib.CalcResult,
                              countItem As String)
        ' Height in millimetres taken off the wall height; it stays 0 when neither flag rule is
        ' present.
        Dim girderAreaVal = 0.0
        Dim girderDesc = ""
        Dim interElem As New TWallInterElem

        Dim dtjbDoorArea As Double = 0
        ' Collects deducted element IDs keyed by their string form, so an ID added twice is
        ' skipped; it is passed to GetWQMSubArea and to the final check.
        Dim cola As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            Dim colPoleEf As Collection = Nothing
            Dim colPole1 As Collection = Nothing
            Dim colPoleEf1 As Collection = Nothing
            Dim colPole2 As Collection = Nothing
            Dim colPole As Collection = Nothing
            Dim colTwallEf As Collection = Nothing
            Dim colWD As Collection = Nothing
            Dim colWinDoor As Collection = Nothing
            Dim colOpening As Collection = Nothing

            Dim colJBBoardLoad As Collection = Me.colDTJB
            Dim andGbHole As Boolean = False
            Dim andGbLiangFlag As Boolean = False
            If arrRule.Contains(BaoWenDecorateBase.m_strFloorPoleDeduct) Then colPole1 = colQPole
            If arrRule.Contains(BaoWenDecorateBase.m_strGZDeduct) Then colPole2 = colGPole
            ' colPoleEf is still Nothing here, so these two merges combine the floor poles and the
            ' GZ poles through colPoleEf1 into colPole, which is used by GetJBLen.
            AddTwoCollection(colPoleEf, colPole1, colPoleEf1)
            AddTwoCollection(colPoleEf1, colPole2, colPole)
            If arrRule.Contains(BaoWenDecorateBase.m_strXLJLZDeduct) Then
            End If

            If arrRule.Contains(BaoWenDecorateBase.m_strFloorWallDeduct) Then colTwallEf = Me.colTwall
            If arrRule.Contains(BaoWenDecorateBase.m_strZDDeduct) Then interElem.colInterZD = Me.colZD
            If arrRule.Contains(BaoWenDecorateBase.m_strJSJDeduct) Then interElem.colInterJSJ = Me.colJSJ
            If arrRule.Contains(BaoWenDecorateBase.m_strJCLDeduct) Then interElem.colInterJCL = Me.colJCL
            If arrRule.Contains(BaoWenDecorateBase.m_strSBJCDeduct) Then interElem.colInterSBJC = Me.colSBJC
            If arrRule.Contains(BaoWenDecorateBase.m_strMTJDeduct) Then interElem.colInterMTJ = Me.colMtj
            ' Either of the two rule strings enables the DLJC intersections; TXJC below follows
            ' the same pattern.
            If arrRule.Contains(BaoWenDecorateBase.m_strDLJCDeduct) OrElse arrRule.Contains(BaoWenDecorateBase.m_strZDrfqDLJCDeduct) Then
                interElem.colInterDLJC = Me.colDLJC
            End If
            If arrRule.Contains(BaoWenDecorateBase.m_strTXJCDeduct) OrElse arrRule.Contains(BaoWenDecorateBase.m_strZDrfqTXJCDeduct) Then interElem.colInterTXJC = Me.colTXJC
            '暗柱 
            If arrRule.Contains(BaoWenDecorateBase.m_strGBFlag) Then andGbHole = True '暗柱
            '暗梁 
            If arrRule.Contains(BaoWenDecorateBase.m_strGOFlag) Then andGbLiangFlag = True


            ' The DtjbDM rule enables both doors and openings, while the MC and KD rules each
            ' enable only one of them.
            If arrRule.Contains(BaoWenDecorateBase.m_strMCDeduct) OrElse arrRule.Contains(BaoWenDecorateBase.m_strDtjbDMDeduct) Then
                colWinDoor = Me.colMC
            End If
            If arrRule.Contains(BaoWenDecorateBase.m_strDtjbKDDeduct) OrElse arrRule.Contains(BaoWenDecorateBase.m_strDtjbDMDeduct) Then
                colOpening = Me.colHole
            End If
            AddTwoCollection(colWinDoor, colOpening, colWD)
            '连梁加踢脚板还是加圈梁 
            If andGbHole = True AndAlso andGbLiangFlag = True Then
                girderAreaVal = girderHeight
                girderDesc = "踢脚板减算高度≤" + CTDbl(onlyGirderHeight / 1000) + "；圈梁内扣高度≤" + CTDbl((girderHeight - onlyGirderHeight) / 1000)
                For Each girderId As Integer In colGirderBoard3DCheckId
                    If Not cola.Contains(CStr(girderId)) Then
                        cola.Add(girderId, girderId.ToString(), Nothing, Nothing)
                    End If
                Next
                isHaveGirder = True
            ElseIf andGbHole = True Then
                girderAreaVal = onlyGirderHeight
                girderDesc = "踢脚板减算高度≤" + CTDbl(onlyGirderHeight / 1000)
                For Each girderId As Integer In colGirder3DCheckId
                    If Not cola.Contains(CStr(girderId)) Then
                        cola.Add(girderId, girderId.ToString(), Nothing, Nothing)
                    End If
                Next
                isHaveGirder = True
            ElseIf andGbLiangFlag = True Then
                Dim colJBBoardLoadBefore As Microsoft.VisualBasic.Collection = Nothing
                ' With only the ring-beam flag, the height is taken from the wall's average
                ' girder-board thickness, and cola is handed to that call instead of being filled
                ' here.
                girderAreaVal = GetWallAverGirderBoardPlyByEntity(curEle, False, 1, False, Nothing, Nothing, 0, colFloor, colJBBoardLoadBefore, cola, Nothing, Nothing)
                ' The text starts with a separator because it is appended directly after the wall
                ' height in the formula.
                girderDesc = "；圈梁内扣高度≤" + CTDbl(girderAreaVal / 1000)
                isHaveGirder = False
            End If

            ' The door and window area is subtracted only under the same rules that select the
            ' door collection.
            If arrRule.Contains(BaoWenDecorateBase.m_strMCDeduct) OrElse arrRule.Contains(BaoWenDecorateBase.m_strDtjbDMDeduct) Then
                dtjbDoorArea = dtjbDoorWindowArea
            End If

            Dim faceResults As Face = Nothing
            Dim WallSolidMatchFace As Solid = Nothing
            ' The side face is taken from the walls related to the current one, and the matching
            ' solid is returned through WallSolidMatchFace for the sub-area call.
            Dim relWall As List(Of Wall) = GetRelationWall(PubModule.m_doc, colWall, curEle, CurGraphy, DedMcmPRECISION)
            faceResults = GetSideFace(relWall, WallSolidMatchFace)
            Dim mdlResult As TWallModuleInfo = GetWQMSubArea(curEle, WallSolidMatchFace, faceResults, interElem, cola, countItem)
            Dim points As GraphicsBlock() = Nothing

            '计算底部长度
            Dim deductLen As Double
            Dim deductNum As Integer
            ' Returns the bottom length of one side in millimetres; deductLen is the part of that
            ' length that is subtracted.
            Dim jbLen As Double = GetJBLen(colJBBoardLoad, colPole, colTwallEf, curEle, ply, wallSideObjs, deductLen, deductNum, points)
            ' Non-rectangular walls get an empty formula and a zero result.
            If Not isRectWall Then
                calcResult.formula = ""
                calcResult.result = 0
            Else
                calcResult.formula = "墙踢脚板(m²)=(" & CTDbl(jbLen / 1000) & "（单面）" & "-" & CTDbl(deductLen / 1000) _
                    & ")×(" & CTDbl(Me.height / 1000) & girderDesc & ")" & " -" & CTDbl(dtjbDoorArea / 1000 / 1000) _
                    & "-" & CTDbl(mdlResult.interZDModule / 1000 / 1000) & "-" & CTDbl(mdlResult.interMTJModule / 1000 / 1000) & "-" & CTDbl(mdlResult.interDLJCModule / 1000 / 1000) & "-" & CTDbl(mdlResult.interJSJModule / 1000 / 1000) & "-" & CTDbl(mdlResult.interJCLModule / 1000 / 1000) _
                    & "-" & CTDbl(mdlResult.interTXJCModule / 1000 / 1000) _
                    & "-" & CTDbl(mdlResult.interSBJCModule / 1000 / 1000)

                ' Lengths are divided by 1000 and areas by 1000×1000 to give square metres. For
                ' example, jbLen 5000, deductLen 1000, height 3000, girderAreaVal 300, a door area
                ' of 500000 and no intersections give 4 × 2.7 − 0.5 = 10.3.
                calcResult.result = (jbLen - deductLen) / 1000 * (Me.height / 1000 - CDbl(girderAreaVal / 1000)) - dtjbDoorArea / 1000 / 1000 _
                    - mdlResult.interZDModule / 1000 / 1000 - mdlResult.interMTJModule / 1000 / 1000 _
                    - mdlResult.interDLJCModule / 1000 / 1000 _
                    - mdlResult.interJSJModule / 1000 / 1000 _
                    - mdlResult.interJCLModule / 1000 / 1000 _
                    - mdlResult.interTXJCModule / 1000 / 1000 _
                    - mdlResult.interSBJCModule / 1000 / 1000
            End If
        End If

        ' Runs even when arrRule is empty, in which case cola is passed with no IDs.
        GetDedectionsCheckContent(curEle, cola, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
