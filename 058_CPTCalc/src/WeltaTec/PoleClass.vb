' Computes the volume and area of a cap solid and writes each one into a CalcResult as a readable
' formula plus a numeric result. Each of the three methods first turns the rule list into a
' ZmInterElem by attaching the shared element collections whose rule names appear. It then
' measures the solid in metric units, asks GetZMSubVol or GetZMSubArea for the deductions and
' subtracts them, and finally passes the deduction collection to GetDedectionsCheckContent. The
' over-height paths can trim the solid at a height first, and the area paths sort faces by normal
' direction to decide which ones count.
Imports CPTCalc
Imports Func
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports ValbetorLib
Imports RevitLib
Imports LockClass
Imports Microsoft.VisualBasic.Collection

Namespace Global.WeltaTec
Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Height in millimetres; the area methods compare face elevations (feet × 304.8) against it to
    ''' decide whether a downward face counts.
    ''' </summary>
    Private downHeight As Integer
    ''' <summary>
    ''' Height in millimetres; adding CGCondition to it and dividing by 304.8 gives the cut-plane
    ''' elevation in Revit feet, e.g. (3000 + 3600) / 304.8 ≈ 21.65 ft.
    ''' </summary>
    Private zcDownHeight As Integer
    Private zcHeight As Integer
    ''' <summary>
    ''' These collections are not filled here; a method attaches one to a ZmInterElem slot only when
    ''' that slot's rule name is in arrRule, so an absent rule leaves the slot Nothing.
    ''' </summary>
    Private colZM1 As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Used only by the two area methods, which attach it together with colZM1 under the same rule.
    ''' </summary>
    Private colZM2 As Microsoft.VisualBasic.Collection
    Private colZD As Microsoft.VisualBasic.Collection
    Private colPole As Microsoft.VisualBasic.Collection
    Private colFloor As Microsoft.VisualBasic.Collection
    Private colTwall As Microsoft.VisualBasic.Collection
    Private colGirder As Microsoft.VisualBasic.Collection
    Private colDLJC As Microsoft.VisualBasic.Collection
    Private colMtj As Microsoft.VisualBasic.Collection
    Private colTxjc As Microsoft.VisualBasic.Collection
    Private colJCL As Microsoft.VisualBasic.Collection
    Private colJsj As Microsoft.VisualBasic.Collection
    Private colSbjc As Microsoft.VisualBasic.Collection
    '计算柱帽体积
    Private Sub CalcZMVol(ByVal zmSolid As Solid, ByVal isUltra As Boolean, ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                          ByVal calcItem As String, ByRef calcResult As CalcResult)
        ' Starts empty; GetZMSubVol receives this same collection, and GetDedectionsCheckContent
        ' later reads it, so the two calls must stay in this order.
        Dim colDedections As New Microsoft.VisualBasic.Collection
        ' Stays Nothing when arrRule is Nothing or empty, so GetZMSubVol is then called with no
        ' interacting elements.
        Dim interElem As ZmInterElem = Nothing

        ' Several rule names can map to one slot, for example either elevator-pit rule sets
        ' colInterDLJC; a repeated name only reassigns the same collection.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            interElem = New ZmInterElem
            If arrRule.Contains("山墙面积") Then
                interElem.colInterBoard = colFloor
            End If
            If arrRule.Contains("柱墙面积") Then
                interElem.colInterZM = colZM1
            End If
            If arrRule.Contains("集水井面积") Then
                interElem.colInterMTJ = colMtj
            End If
            If arrRule.Contains("电梯基坑面积") OrElse arrRule.Contains("电梯基坑底部") Then
                interElem.colInterDLJC = colDLJC
            End If
            If arrRule.Contains("自动扶梯面积") Then
                interElem.colInterJSJ = colJsj
            End If
            If arrRule.Contains("坡道面积") Then
                interElem.colInterZD = colZD
            End If
            If arrRule.Contains("集成料斗面积") Then
                interElem.colInterJCL = colJCL
            End If
            If arrRule.Contains("天沟加强筋面积") OrElse arrRule.Contains("天沟面积") Then
                interElem.colInterTXJC = colTxjc
            End If
            If arrRule.Contains("设备机槽") Then
                interElem.colInterSBJC = colSbjc
            End If
            If arrRule.Contains("构件梁面积") Then
                interElem.colInterPole = colPole
            End If
            If arrRule.Contains("构件板和基础底板面积") Then
                interElem.colInterTWall = colTwall
            End If
            If arrRule.Contains("构件墙面积") Then
                interElem.colInterGirder = colGirder
            End If
        End If
        ' CutWithHalfSpace keeps the part of the solid on the side the plane normal points to, so
        ' with BasisZ only the portion above the threshold height is measured.
        If isUltra Then
            Dim cutPlane As Plane
            ' The millimetre sum is divided by 304.8 to get Revit's internal feet before the plane
            ' is built.
            cutPlane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
            zmSolid = BooleanOperationsUtils.CutWithHalfSpace(zmSolid, cutPlane)
        End If

        Dim volInfo As ZmVolumeInfo = GetZMSubVol(zmSolid, interElem, colDedections, calcItem)
        ' Revit reports volume in cubic feet; multiplying by 0.3048³ gives cubic metres, e.g. 100
        ' ft³ ≈ 2.832 m³.
        Dim vol As Double = zmSolid.Volume * 0.3048 * 0.3048 * 0.3048
        calcResult.formula = "柱帽体积:" & CTDbl(vol) & "-(扣板洞口体积" & CTDbl(volInfo.interBoardVol) & "+" &
            "扣电梯基坑体积" & CTDbl(volInfo.interZDVol) & "+扣集水井体积" & CTDbl(volInfo.interMTJVol) & "+扣设备机槽体积" &
                    CTDbl(volInfo.interSBJCVol) & "+扣地沟井体积" & CTDbl(volInfo.interDLJCVol) & "+扣自动扶梯体积" &
                    CTDbl(volInfo.interJSJVol) & "+扣集成料斗体积" & CTDbl(volInfo.interJCLVol) & "+扣天沟体积" & CTDbl(volInfo.interTXJCVol) &
                    "+扣柱墙体积" & CTDbl(volInfo.interZMVol) & "+扣柱墙体积" & CTDbl(volInfo.interPoleVol) & "+扣柱墙体积" & CTDbl(volInfo.interTWallVol) &
                    "+扣柱墙体积" & CTDbl(volInfo.interGirderVol)
        ' The net result is the trimmed volume minus all twelve deduction volumes, and it matches
        ' the terms listed in the formula text.
        calcResult.result = vol - (volInfo.interBoardVol + volInfo.interTXJCVol + volInfo.interJCLVol + volInfo.interJSJVol +
                                   volInfo.interDLJCVol + volInfo.interSBJCVol + volInfo.interMTJVol + volInfo.interZDVol +
                                   volInfo.interZMVol + volInfo.interPoleVol + volInfo.interTWallVol + volInfo.interGirderVol)
        ' This path passes curEle, while the two area paths pass the collected faces.
        GetDedectionsCheckContent(curEle, colDedections, MemoryProperDataClass.CurType, calcItem, calcResult)
    End Sub
    '计算柱帽超高面积
    Private Sub CalcZMCGArea(ByVal zmSolid As Solid, ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                             ByVal isUltra As Boolean, ByVal CGAddFloorMode As String, ByVal CGSplitMode As String, ByVal calcItem As String, ByRef calcResult As CalcResult, ByVal characteristic As String)
        ' Shares the same role as in CalcZMVol: GetZMSubArea receives it before
        ' GetDedectionsCheckContent reads it.
        Dim colDedections As New Microsoft.VisualBasic.Collection
        Dim interElem As ZmInterElem = Nothing
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            interElem = New ZmInterElem
            If arrRule.Contains("山墙面积") Then
                interElem.colInterBoard = colFloor
            End If
            If arrRule.Contains("柱墙面积") Then
                interElem.colInterZM1 = colZM1
                interElem.colInterZM2 = colZM2
            End If
            If arrRule.Contains("集水井面积") Then
                interElem.colInterMTJ = colMtj
            End If
            If arrRule.Contains("电梯基坑面积") OrElse arrRule.Contains("电梯基坑底部") Then
                interElem.colInterDLJC = colDLJC
            End If
            If arrRule.Contains("自动扶梯面积") Then
                interElem.colInterJSJ = colJsj
            End If
            If arrRule.Contains("坡道面积") Then
                interElem.colInterZD = colZD
            End If
            If arrRule.Contains("集成料斗面积") Then
                interElem.colInterJCL = colJCL
            End If
            If arrRule.Contains("天沟加强筋面积") OrElse arrRule.Contains("天沟面积") Then
                interElem.colInterTXJC = colTxjc
            End If
            If arrRule.Contains("设备机槽") Then
                interElem.colInterSBJC = colSbjc
            End If
            If arrRule.Contains("构件梁面积") Then
                interElem.colInterPole = colPole
            End If
            If arrRule.Contains("构件板和基础底板面积") Then
                interElem.colInterTWall = colTwall
            End If
            If arrRule.Contains("构件墙面积") Then
                interElem.colInterGirder = colGirder
            End If
        End If

        ' Trims only when over-height is requested and downHeight lies below the cut elevation,
        ' e.g. 2800 < 3000 + 3600 triggers the cut and 7000 does not.
        If isUltra AndAlso downHeight < zcDownHeight + CGCondition Then
            Dim cutPlane As Plane
            cutPlane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
            zmSolid = BooleanOperationsUtils.CutWithHalfSpace(zmSolid, cutPlane)
        End If

        Dim zmFaces As New FaceArray
        Dim zmHTotalArea As Double = 0
        Dim zmHUnderArea As Double = 0
        ' Areas are converted from square feet to square metres (× 0.09290304); only faces added
        ' to zmFaces take part in the later deduction and check steps.
        For Each pFace As Face In zmSolid.Faces
            If TypeOf pFace Is PlanarFace Then
                ' Upward planar faces (normal Z ≈ +1) are skipped and never enter either total or
                ' zmFaces.
                If Math.Abs(pFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then

                ElseIf Math.Abs(pFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    ' The point at parameter (0.5, 0.5) is taken as the face's elevation sample
                    ' for the height test.
                    Dim pt As XYZ = pFace.Evaluate(New UV(0.5, 0.5))
                    ' A downward face counts only at or below downHeight, e.g. a face at 1 ft is
                    ' 304.8 mm and is excluded when downHeight is 300.
                    If pt.Z * 304.8 - downHeight <= 0 Then
                        zmHUnderArea += pFace.Area * 0.3048 * 0.3048
                        zmFaces.Append(pFace)
                    End If
                Else
                    ' Side and sloped planar faces, whose normals are neither straight up nor
                    ' straight down, count toward the total.
                    zmHTotalArea += pFace.Area * 0.3048 * 0.3048
                    zmFaces.Append(pFace)
                End If
            Else
                ' Curved faces are always counted and kept, with no normal test.
                zmFaces.Append(pFace)
                zmHTotalArea += pFace.Area * 0.3048 * 0.3048
            End If
        Next

        Dim interSolid As ZmModuleInfo = GetZMSubArea(zmSolid, zmFaces, interElem, colDedections, calcItem)
        ' Runs after the cut, so the cut above used CGCondition as it stood before this call;
        ' ZJCCondition is read right afterwards.
        GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
        ' Stays 0 unless GetAddfloor runs, which happens only when ZJCCondition is positive.
        Dim addModule As Integer = 0
        If ZJCCondition > 0 Then
            ' The remark accumulates with a trailing semicolon, so repeated calls append rather
            ' than replace.
            calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(CGCondition), ZJCCondition, CGAddFloorMode, addModule) & ";"
            calcResult.characteristic = characteristic & ",模数:" & CStr(addModule) & ""
        End If

        calcResult.formula = "柱帽面积:" & CTDbl(zmHTotalArea) & "-(扣防火带面积" & CTDbl(zmHUnderArea) & ")-" &
            "(扣山墙面积" & CTDbl(interSolid.interBoardModule) & "+扣地沟井面积" & CTDbl(interSolid.interZDModule) & "+扣自动扶梯面积" & CTDbl(interSolid.interJSJModule) &
                "+扣集成料斗面积" & CTDbl(interSolid.interJCLModule) & "+扣地沟井面积" & CTDbl(interSolid.interDLJCModule) & "+扣集水井面积" & CTDbl(interSolid.interMTJModule) & "+扣集水井面积" & CTDbl(interSolid.interSBJCModule) &
                    "+扣集水井面积" & CTDbl(interSolid.interTXJCModule) & "+扣柱墙面积:" & CTDbl(interSolid.interZMModule) & "+扣柱墙面积" & CTDbl(interSolid.interPoleModule) &
                    "+扣自动扶梯面积" & CTDbl(interSolid.interTWallModule) & "+扣集成料斗面积" & CTDbl(interSolid.interGirderModule)
        ' Adds the counted downward area to the total, then subtracts the twelve deduction areas
        ' returned by GetZMSubArea.
        calcResult.result = zmHTotalArea + zmHUnderArea - (interSolid.interBoardModule + interSolid.interZMModule + interSolid.interPoleModule + interSolid.interTWallModule + interSolid.interGirderModule + interSolid.interZDModule +
                                        interSolid.interJSJModule + interSolid.interJCLModule + interSolid.interDLJCModule + interSolid.interMTJModule + interSolid.interSBJCModule + interSolid.interTXJCModule)
        ' In this mode both the formula and the result are scaled by addModule; when ZJCCondition
        ' is not positive, addModule is 0 and the result becomes 0.
        If CGSplitMode = "分档计算" Then
            calcResult.formula = "(" & calcResult.formula & ")*" & CStr(addModule)
            calcResult.result *= addModule
        End If
        ' Receives zmFaces, so skipped upward faces and downward faces above downHeight take no
        ' part in this check.
        GetDedectionsCheckContent(zmFaces, colDedections, MemoryProperDataClass.CurType, calcItem, calcResult)
    End Sub
    '计算柱帽面积
    Private Sub CalcZMArea(ByVal zmSolid As Solid, ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                           ByVal calcItem As String, ByRef calcResult As CalcResult)
        ' Same pattern as the other methods: filled through GetZMSubArea, then read by
        ' GetDedectionsCheckContent.
        Dim colDedections As New Microsoft.VisualBasic.Collection
        Dim interElem As ZmInterElem = Nothing
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            interElem = New ZmInterElem
            If arrRule.Contains("山墙面积") Then
                interElem.colInterBoard = colFloor
            End If
            If arrRule.Contains("柱墙面积") Then
                interElem.colInterZM1 = colZM1
                interElem.colInterZM2 = colZM2
            End If
            If arrRule.Contains("构件梁面积") Then
                interElem.colInterPole = colPole
            End If
            If arrRule.Contains("集水井面积") Then
                interElem.colInterMTJ = colMtj
            End If
            If arrRule.Contains("电梯基坑面积") OrElse arrRule.Contains("电梯基坑底部") Then
                interElem.colInterDLJC = colDLJC
            End If
            If arrRule.Contains("自动扶梯面积") Then
                interElem.colInterJSJ = colJsj
            End If
            If arrRule.Contains("坡道面积") Then
                interElem.colInterZD = colZD
            End If
            If arrRule.Contains("集成料斗面积") Then
                interElem.colInterJCL = colJCL
            End If
            If arrRule.Contains("天沟加强筋面积") OrElse arrRule.Contains("天沟面积") Then
                interElem.colInterTXJC = colTxjc
            End If
            If arrRule.Contains("设备机槽") Then
                interElem.colInterSBJC = colSbjc
            End If
            If arrRule.Contains("构件板和基础底板面积") Then
                interElem.colInterTWall = colTwall
            End If
            If arrRule.Contains("构件墙面积") Then
                interElem.colInterGirder = colGirder
            End If
        End If

        ' No height trimming happens here, so the whole solid is measured.
        Dim zmFaces As New FaceArray
        Dim zmHTotalArea As Double = 0
        Dim zmHUnderArea As Double = 0
        For Each pFace As Face In zmSolid.Faces
            If TypeOf pFace Is PlanarFace Then
                If Math.Abs(pFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then

                ElseIf Math.Abs(pFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    zmHUnderArea += pFace.Area * 0.3048 * 0.3048
                    zmFaces.Append(pFace)
                Else
                    zmHTotalArea += pFace.Area * 0.3048 * 0.3048
                    zmFaces.Append(pFace)
                End If
            Else
                ' Non-planar faces go straight into the total and the face list.
                zmFaces.Append(pFace)
                zmHTotalArea += pFace.Area * 0.3048 * 0.3048
            End If
        Next

        Dim interSolid As ZmModuleInfo = GetZMSubArea(zmSolid, zmFaces, interElem, colDedections, calcItem)

        calcResult.formula = "柱帽面积:" & CTDbl(zmHTotalArea) & "-(扣防火带面积" & CTDbl(zmHUnderArea) & ")-" &
            "(扣山墙面积" & CTDbl(interSolid.interBoardModule) & "+扣电梯基坑体积" & CTDbl(interSolid.interZDModule) & "+扣集水井体积" & CTDbl(interSolid.interMTJModule) &
                "+扣设备机槽体积" & CTDbl(interSolid.interSBJCModule) & "+扣地沟井体积" & CTDbl(interSolid.interDLJCModule) & "+扣自动扶梯体积" & CTDbl(interSolid.interJSJModule) & "+扣集成料斗体积" & CTDbl(interSolid.interJCLModule) &
                    "+扣天沟体积" & CTDbl(interSolid.interTXJCModule) & "+扣柱墙面积:" & CTDbl(interSolid.interZMModule) & "+扣柱墙面积" & CTDbl(interSolid.interPoleModule) & "+扣自动扶梯面积" & CTDbl(interSolid.interTWallModule) &
                        "+扣集成料斗面积" & CTDbl(interSolid.interGirderModule)
        ' The net area is the side area plus the downward area minus all twelve deductions; the
        ' order of terms does not affect the sum.
        calcResult.result = zmHTotalArea + zmHUnderArea - (interSolid.interBoardModule + interSolid.interTXJCModule + interSolid.interJCLModule +
                                     interSolid.interJSJModule + interSolid.interDLJCModule + interSolid.interSBJCModule + interSolid.interMTJModule +
                                     interSolid.interZDModule + interSolid.interZMModule + interSolid.interPoleModule + interSolid.interTWallModule + interSolid.interGirderModule)
        ' Runs last so that it sees every deduction gathered by GetZMSubArea.
        GetDedectionsCheckContent(zmFaces, colDedections, MemoryProperDataClass.CurType, calcItem, calcResult)
    End Sub
End Class
End Namespace
