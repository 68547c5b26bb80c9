' Builds the quantity results for one frame-type door or window element, computed from its own
' parameter values. It reads the element's parameters and converts lengths from feet to
' millimetres (×304.8). It derives widths, heights and slope lengths from them and gets the host
' wall's thickness. It then walks the calculation item names for the current type, giving each one
' a formula text and a result in metres, square metres, cubic metres or a count. Each result goes
' into two collections, resultColl and resultColl1, and those are handed on only when isQDDERule
' is set. The item cases share the local brief strings and totals, so the order of the items
' changes some results.
#Region "Imports"

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports CptLib
Imports RevitGeometryLib

#End Region

Partial Public Class DoorWindowClass
    Inherits BaseGraphy

#Region "根据构件具体参数计算工程量"


#Region "框构件（气泡垫方式）"

    ''' <summary>
    ''' Reads curEle, curValue, isQDDERule and MemoryProperDataClass.CurType from class state. The
    ''' method has no return value, so its only output is what the calls at its end do with the two
    ''' collections.
    ''' </summary>
    Private Sub CalcPC3()
        ' Each name in this list picks one Select Case branch below and is also the key under
        ' which that branch's result is added to both collections.
        Dim eleClass = GetClassnameCount(MemoryProperDataClass.CurType)
        ' The two collections get the same item in most branches. They differ only where a
        ' user-defined rule gives separate left and right lists: the left result goes into
        ' resultColl and the right result into resultColl1.
        Dim resultColl As New Collection
        Dim resultColl1 As New Collection  '分项求和

        ' Every local starts at 0 (or False), so a parameter that GetElemParameter does not return
        ' leaves its value at 0 in all the formulas below.
        Dim dD15 As Double = 0
        Dim dXB As Double = 0
        Dim dA15 As Double = 0
        Dim dL15 As Double = 0
        Dim dW1 As Double = 0
        Dim dXB1 As Double = 0
        Dim dU15 As Double = 0
        Dim dH1 As Double = 0
        Dim dW2 As Double = 0
        Dim dXB2 As Double = 0
        Dim dV15 As Double = 0
        Dim dH2 As Double = 0
        Dim JKZK As Double = 0
        Dim houzhi As Double = 0
        Dim dW15 As Double = 0
        Dim dBX As Double = 0
        Dim dBY As Double = 0
        Dim dDB As Double = 0
        Dim dJJK As Double = 0
        Dim dJJH As Double = 0
        Dim dSYDCXJE As Boolean = False
        Dim dYBJ As Double = 0
        Dim dH7 As Double = 0
        Dim dH5 As Double = 0
        Dim dL7 As Double = 0
        Dim dL5 As Double = 0
        Dim dB7 As Double = 0
        Dim dU7 As Double = 0

        '宽D15
        Dim D15 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7238))
        Dim A15 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7080))
        '总高度L15
        Dim L15 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7088))
        '框厚
        Dim U15 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7096))
        Dim V15 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7106))
        Dim dT15 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7186))
        Dim dMc = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7196))
        Dim JJK = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20626))
        Dim JJH = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20636))
        '判断开口是否左右对称
        Dim SYDCXJE = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7156))
        Dim YBJ = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21116))
        Dim H7 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7374))
        Dim H5 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7206))
        Dim L7 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7304))
        Dim L5 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274))
        Dim B7 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7296))
        Dim U7 = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7266))

        ' CInt rounds the millimetre value to a whole number, and halves round to even. A 0.5 ft
        ' width gives 152.4, which becomes 152.
        If D15 IsNot Nothing Then
            dD15 = CInt(D15.AsDouble() * 304.8)
        End If
        If A15 IsNot Nothing Then
            dA15 = CInt(A15.AsDouble() * 304.8)
        End If
        If L15 IsNot Nothing Then
            dL15 = CInt(L15.AsDouble() * 304.8)
        End If
        If U15 IsNot Nothing Then
            dU15 = CInt(U15.AsDouble() * 304.8)
        End If
        If V15 IsNot Nothing Then
            dV15 = CInt(V15.AsDouble() * 304.8)
        End If
        If dT15 IsNot Nothing Then
            dW15 = CInt(dT15.AsDouble() * 304.8)
        End If
        If dMc IsNot Nothing Then
            houzhi = CInt(dMc.AsDouble() * 304.8)
        End If
        If JJK IsNot Nothing Then
            dJJK = CInt(JJK.AsDouble() * 304.8)
        End If
        If JJH IsNot Nothing Then
            dJJH = CInt(JJH.AsDouble() * 304.8)
        End If
        If SYDCXJE IsNot Nothing Then
            ' Any nonzero integer value of the parameter counts as True, which enables the
            ' branches that need the opening to be symmetric.
            dSYDCXJE = CBool(SYDCXJE.AsInteger())
        End If
        If H7 IsNot Nothing Then
            ' These values use CDbl rather than CInt, so they keep the fraction of a millimetre.
            dH7 = CDbl(H7.AsDouble() * 304.8)
        End If
        If H5 IsNot Nothing Then
            dH5 = CDbl(H5.AsDouble() * 304.8)
        End If
        If L7 IsNot Nothing Then
            dL7 = CDbl(L7.AsDouble() * 304.8)
        End If
        If L5 IsNot Nothing Then
            dL5 = CDbl(L5.AsDouble() * 304.8)
        End If
        If B7 IsNot Nothing Then
            dB7 = CDbl(B7.AsDouble() * 304.8)
        End If
        If U7 IsNot Nothing Then
            dU7 = CDbl(U7.AsDouble() * 304.8)
        End If
        If YBJ IsNot Nothing Then
            ' This value is not multiplied by 304.8, because it is used as an angle in the
            ' trigonometry below.
            dYBJ = CDbl(YBJ.AsDouble())
        End If

        ' Outer widths add the side allowance twice and outer heights add it once. With dD15 =
        ' 1200 and dB7 = 100, dW1 = 1400; with dL15 = 800 and dU7 = 100, dH1 = 900.
        dW1 = dD15 + dB7 * 2
        dW2 = dD15 + dL7 * 2
        dH1 = dL15 + dU7
        dH2 = dL15 + dL5
        ' Each slope length is the hypotenuse of half the width and the full height. With dD15 =
        ' 1200 and dL15 = 800: √(600² + 800²) = 1000.
        dXB = Math.Sqrt((dD15 / 2) ^ 2 + dL15 ^ 2)
        dXB1 = Math.Sqrt((dW1 / 2) ^ 2 + dH1 ^ 2)
        dXB2 = Math.Sqrt((dW2 / 2) ^ 2 + dH2 ^ 2)
        ' dYBJ is used as an angle in radians, and the frame thickness is projected onto the
        ' horizontal and the vertical. With houzhi 30 and dYBJ = π/6: dHzX = 30 / 0.5 = 60 and
        ' dHzY = 30 / 0.866 ≈ 34.6. With dYBJ at 0, Sin is 0, so dHzX stays 0, like a missing
        ' parameter.
        Dim dHzX As Double = 0
        If Math.Sin(dYBJ) <> 0 Then
            dHzX = houzhi / Math.Sin(dYBJ)
        End If
        Dim dHzY As Double = houzhi / Math.Cos(dYBJ)
        ' dBX, dBY and dDB are computed from houzhi as read, before houzhi and dW15 may be reset
        ' to 0 further down, so that reset does not change these three values.
        dBX = dD15 - dHzX
        dBY = Math.Sqrt((dBX / 2) ^ 2 + (dL15 - dHzY / 2) ^ 2)
        dDB = Math.Sqrt(((dD15 - dHzX * 2) / 2) ^ 2 + (dL15 - dHzY) ^ 2)

        '腹板圆，腹板宽X腹板单圆开口，腹板宽Y腹板单圆开口
        Dim dFBY As Double = 0
        ' Each of these three parameters is converted to millimetres through CTDbl, and each stays
        ' 0 when the parameter is absent.
        Dim FBY = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20646))
        If FBY IsNot Nothing Then
            dFBY = CTDbl(FBY.AsDouble() * 304.8)
        End If

        Dim dFBX As Double = 0
        Dim FBX = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20656))
        If FBX IsNot Nothing Then
            dFBX = CTDbl(FBX.AsDouble() * 304.8)
        End If

        '腹板宽度
        Dim dFBH As Double = 0
        Dim FBH = GetElemParameter(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20672))
        If FBH IsNot Nothing Then
            dFBH = CTDbl(FBH.AsDouble() * 304.8)
        End If

        Dim lstLeftFb As New List(Of Face)
        Dim lstRightFb As New List(Of Face)
        Dim FBWidth As Double = 0
        '获得窗所在墙的厚度（主墙）
        Dim hostEle = CType(curEle, FamilyInstance).Host
        If Not hostEle Is Nothing AndAlso TypeOf hostEle Is Wall Then
            ' Wall.Width is in feet, so it is scaled to millimetres like the other lengths.
            FBWidth = CType(hostEle, Wall).Width * 304.8
        End If

        ' The length passed in is the wall thickness times dFBY. The two face lists are created
        ' empty just before this call and are passed on to CalcYdArea3 later.
        Dim leftFB = GetYD(curEle, FBWidth * dFBY, lstLeftFb, lstRightFb)

        ' These brief values are shared across loop iterations. The branches that call CalcYdVol3
        ' and CalcYdArea3 pass them in and, on the rule path, copy them into the matching FS
        ' variables. The branches calling CalcPcVol3 and CalcPcArea3 first compare each pair. If
        ' such a branch runs first, both values of a pair are still 0 and the comparison passes.
        Dim ydBriefYS As String = ""
        Dim ydBrieftj As Double = 0
        Dim ydBriefYSFS As String = ""
        Dim ydBrieftjFS As Double = 0

        Dim rqydYSArea As String = ""
        Dim rqydTjArea As Double = 0
        Dim rqydYSAreaFS As String = ""
        Dim rqydTjAreaFS As Double = 0

        '门窗材料、算量统一排序，需求单852
        OrderCountItem(eleClass)

        ' If either the thickness or the depth value is 0, both become 0. The products that use
        ' them, such as dBY·2·houzhi·dW15 and dBX·2·houzhi, then give 0 together.
        If (houzhi = 0 OrElse dW15 = 0) Then
            houzhi = 0
            dW15 = 0
        End If

        ' JKZK is the depth plus dA15. With dW15 = 50 and dA15 = 200 it is 250. If the reset above
        ' fired, it is dA15 alone.
        JKZK = dW15 + dA15

        Dim eleTypeName = MemoryProperDataClass.CurType

        Dim eleunit = ""
        Dim newCharac = ""
        ' newCharac is built up over these calls. The two values added here are divided by 1000,
        ' so they appear in metres; 2100 mm shows as 2.1.
        AddCharacteristic(curEle, newCharac)

        AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20320), CTDbl(dJJH / 1000), newCharac)
        AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20330), CTDbl(dJJK / 1000), newCharac)
        AddAnnotation(curEle, newCharac)

        ' The loop runs in the order left by OrderCountItem. Collection.Add throws
        ' ArgumentException if the same name appears twice, because each name is used as a key.
        For Each strCalc As String In eleClass
            ' Both items get the same characteristic and remark. calcResultTotal is filled only in
            ' the rule branches that compute a separate right-hand result.
            Dim resultItem As New CalcResult With {.characteristic = newCharac, .remark = GetRemark(curEle, curValue.cptClass, strCalc)}
            Dim calcResultTotal As New CalcResult With {.characteristic = newCharac, .remark = GetRemark(curEle, curValue.cptClass, strCalc)}

            ' A new deduction list is made for each item, so checks from one item never carry into
            ' the next.
            Dim lstDetCheckItems As New Collection
            Select Case strCalc
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20422)

                    resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20858) & CTDbl(dL15 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21124) & CTDbl(dA15 / 1000)
                    ' This is twice dL15 times dA15, in m². With dL15 = 800 and dA15 = 200:
                    ' 800·2·200 / 10⁶ = 0.32.
                    resultItem.result = dL15 * 2 * dA15 / 1000 / 1000

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13216)

                    resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20886) & CTDbl(dJJH / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20898) & CTDbl(dJJK / 1000)
                    ' This is the product of the two opening sizes, in m². 2100 × 1000 mm gives
                    ' 2.1.
                    resultItem.result = dJJH * dJJK / 1000 / 1000

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20688)

                    resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10916)
                    ' The result is a count of 1 for the element, and no dimensions are used.
                    resultItem.result = 1
                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20696)

                    Dim lstLeftSPLQ As ArrayList = Nothing
                    Dim lstRightSPLQ As ArrayList = Nothing
                    ' GetUserDefineRule fills the left and right lists for this item. Its Boolean
                    ' result, together with equal brief totals, decides whether one calculation
                    ' serves both collections.
                    Dim ret = GetUserDefineRule(eleTypeName, strCalc, lstLeftSPLQ, lstRightSPLQ)
                    ' PRECISION is the tolerance for the two brief totals to count as equal. A
                    ' single calculation is then enough for both collections.
                    If ret AndAlso Math.Abs(ydBrieftjFS - ydBrieftj) < PRECISION Then
                        CalcPcVol3(lstLeftSPLQ, resultItem, strCalc, dSYDCXJE, dW1, dH1, dU15, dW2, dH2, dV15, dBY, houzhi, dW15, ydBriefYS, ydBrieftj)
                        resultColl.Add(resultItem, strCalc)
                        resultColl1.Add(resultItem, strCalc)
                    Else
                        ' Two separate calculations are made here. The left list and the plain
                        ' brief values feed resultColl, and the right list and the FS brief values
                        ' feed resultColl1.
                        CalcPcVol3(lstLeftSPLQ, resultItem, strCalc, dSYDCXJE, dW1, dH1, dU15, dW2, dH2, dV15, dBY, houzhi, dW15, ydBriefYS, ydBrieftj)
                        CalcPcVol3(lstRightSPLQ, calcResultTotal, strCalc, dSYDCXJE, dW1, dH1, dU15, dW2, dH2, dV15, dBY, houzhi, dW15, ydBriefYSFS, ydBrieftjFS)
                        resultColl.Add(resultItem, strCalc)
                        resultColl1.Add(calcResultTotal, strCalc)
                    End If

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19346)

                    ' Without symmetry, the formula and result are left at the values CalcResult
                    ' starts with, but the item is still checked and added.
                    If dSYDCXJE Then '判断开口是否左右对称
                        resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5798) & CTDbl(dW1 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8968) & CTDbl(dH1 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19888) & CTDbl(dU15 / 1000)
                        ' This is a triangular prism: outer width × height / 2 × thickness, in m³.
                        ' With 1400, 900 and 100 mm: 1400·900/2·100 / 10⁹ = 0.063.
                        resultItem.result = dW1 * dH1 / 2 * dU15 / 1000 / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19360)
                    ' The += appends to an item created in this iteration, not to the symmetric
                    ' branch's item, and this branch has no symmetry check.
                    resultItem.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5798) & CTDbl(dW2 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8968) & CTDbl(dH2 / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19888) & CTDbl(dV15 / 1000)
                    resultItem.result += dW2 * dH2 / 2 * dV15 / 1000 / 1000 / 1000

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19374)

                    ' This item has no formula of its own; only the deduction check fills it
                    ' before it is added.
                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19386)
                    Dim lstLeftYDTJ As ArrayList = Nothing
                    Dim lstRightYDTJ As ArrayList = Nothing
                    Dim ret = GetUserDefineRule(eleTypeName, strCalc, lstLeftYDTJ, lstRightYDTJ)
                    If ret Then
                        ' On the rule path, only the left list is calculated. Its brief text and
                        ' total are then copied into the FS variables, so a later comparison of
                        ' the pair finds them equal.
                        CalcYdVol3(lstLeftYDTJ, resultItem, strCalc, leftFB, dW2, dFBX, dFBH, FBWidth, dFBY, ydBriefYS, ydBrieftj)
                        ydBriefYSFS = ydBriefYS
                        ydBrieftjFS = ydBrieftj
                        resultColl.Add(resultItem, strCalc)
                        resultColl1.Add(resultItem, strCalc)

                    Else

                        CalcYdVol3(lstLeftYDTJ, resultItem, strCalc, leftFB, dW2, dFBX, dFBH, FBWidth, dFBY, ydBriefYS, ydBrieftj)
                        CalcYdVol3(lstRightYDTJ, calcResultTotal, strCalc, leftFB, dW2, dFBX, dFBH, FBWidth, dFBY, ydBriefYSFS, ydBrieftjFS)
                        resultColl.Add(resultItem, strCalc)
                        resultColl1.Add(calcResultTotal, strCalc)

                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19398)
                    resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5798) & CTDbl(dBY * 2 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8968) & CTDbl(houzhi / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8370) & CTDbl(dW15 / 1000)
                    ' This is the doubled slope length × thickness × depth, in m³. It is 0
                    ' whenever the reset above zeroed houzhi and dW15.
                    resultItem.result = dBY * 2 * houzhi * dW15 / 1000 / 1000 / 1000

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20710)
                    Dim lstLeft As ArrayList = Nothing
                    Dim lstRight As ArrayList = Nothing
                    Dim ret = GetUserDefineRule(eleTypeName, strCalc, lstLeft, lstRight)
                    ' Here the area briefs are compared, which the CalcYdArea3 branch fills. It
                    ' works the same way as the volume comparison above.
                    If ret AndAlso Math.Abs(rqydTjAreaFS - rqydTjArea) < PRECISION Then
                        CalcPcArea3(lstLeft, resultItem, strCalc, dSYDCXJE, dW1, dXB1, dH1, dU15, dW2, dH2, dXB2, dV15, dD15, houzhi, dW15, rqydYSArea, rqydTjArea)
                        resultColl.Add(resultItem, strCalc)
                        resultColl1.Add(resultItem, strCalc)
                    Else
                        CalcPcArea3(lstLeft, resultItem, strCalc, dSYDCXJE, dW1, dXB1, dH1, dU15, dW2, dH2, dXB2, dV15, dD15, houzhi, dW15, rqydYSArea, rqydTjArea)
                        CalcPcArea3(lstRight, calcResultTotal, strCalc, dSYDCXJE, dW1, dXB1, dH1, dU15, dW2, dH2, dXB2, dV15, dD15, houzhi, dW15, rqydYSAreaFS, rqydTjAreaFS)
                        resultColl.Add(resultItem, strCalc)
                        resultColl1.Add(calcResultTotal, strCalc)
                    End If

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19532)
                    If dSYDCXJE Then
                        resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5798) & CTDbl(dW1 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8968) & CTDbl(dH1 / 1000) & _
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20004) & CTDbl(dXB1 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19596) & CTDbl(dU15 / 1000)
                        ' This is the triangle face plus two slope strips, each slope length ×
                        ' thickness, in m². With 1400 × 900, a slope of 1000 and 100: (630000 +
                        ' 200000) / 10⁶ = 0.83.
                        resultItem.result = (dW1 * dH1 / 2 + 2 * dXB1 * dU15) / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19546)

                    resultItem.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5798) & CTDbl(dW2 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8968) & CTDbl(dH2 / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20004) & CTDbl(dXB2 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19596) & CTDbl(dV15 / 1000)
                    ' This is the same face-plus-strips area for the second width and height. It
                    ' uses += onto this iteration's new item and runs without a symmetry check.
                    resultItem.result += (dW2 * dH2 / 2 + 2 * dXB2 * dV15) / 1000 / 1000

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19560)

                    ' Like the earlier formula-less item, the result comes only from the deduction
                    ' check.
                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19572)

                    Dim lstLeftYDMJ As ArrayList = Nothing
                    Dim lstRightYDMJ As ArrayList = Nothing
                    Dim ret = GetUserDefineRule(eleTypeName, strCalc, lstLeftYDMJ, lstRightYDMJ)
                    If ret Then
                        CalcYdArea3(lstLeftYDMJ, resultItem, strCalc, lstLeftFb, lstRightFb, leftFB, dW2, dFBX, dFBH, dFBY, dV15, FBWidth, rqydYSArea, rqydTjArea)
                        ' The area brief is copied so that the comparison in the CalcPcArea3
                        ' branch passes if that branch comes later in the loop.
                        rqydYSAreaFS = rqydYSArea
                        rqydTjAreaFS = rqydTjArea
                        resultColl.Add(resultItem, strCalc)
                        resultColl1.Add(resultItem, strCalc)
                    Else
                        CalcYdArea3(lstLeftYDMJ, resultItem, strCalc, lstLeftFb, lstRightFb, leftFB, dW2, dFBX, dFBH, dFBY, dV15, FBWidth, rqydYSArea, rqydTjArea)
                        CalcYdArea3(lstRightYDMJ, calcResultTotal, strCalc, lstLeftFb, lstRightFb, leftFB, dW2, dFBX, dFBH, dFBY, dV15, FBWidth, rqydYSAreaFS, rqydTjAreaFS)
                        resultColl.Add(resultItem, strCalc)
                        resultColl1.Add(calcResultTotal, strCalc)

                    End If

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(19584)
                    resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20912) & CTDbl(dXB / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21292) & CTDbl(dDB / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21316) & CTDbl(dW15 / 1000)
                    ' This is two slope lengths plus two inner slope lengths, times the depth, in
                    ' m².
                    resultItem.result = (dXB * 2 + 2 * dDB) * dW15 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20722)
                    If dSYDCXJE Then '判断开口是否左右对称
                        resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20928) & CTDbl(dD15 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20940) & CTDbl(dL15 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21144)
                        ' This is the inner triangle area, in m², for symmetric openings only.
                        ' With 1200 × 800: 480000 / 10⁶ = 0.48.
                        resultItem.result = dD15 * dL15 / 2 / 1000 / 1000
                    End If

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20740)

                    resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20928) & CTDbl(dD15 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20940) & CTDbl(dL15 / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21152) & CTDbl(dBX * 2 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8968) & CTDbl(houzhi / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                    ' From the inner triangle it takes away a strip that is the doubled reduced
                    ' width times the thickness.
                    resultItem.result = (dD15 * dL15 / 2 - dBX * 2 * houzhi) / 1000 / 1000

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)


                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20758)

                    If dSYDCXJE Then
                        resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5798) & CTDbl(dW1 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8968) & CTDbl(dH1 / 1000) & _
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21342) & CTDbl(dD15 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20940) & CTDbl(dL15 / 1000) & _
                            btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21144)
                        ' This is the outer triangle minus the inner one. With 1400 × 900 and 1200
                        ' × 800: (630000 − 480000) / 10⁶ = 0.15.
                        resultItem.result = (dW1 * dH1 / 2 - dD15 * dL15 / 2) / 1000 / 1000
                    End If

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20776)
                    resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5798) & CTDbl(dW2 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8968) & CTDbl(dH2 / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21342) & CTDbl(dD15 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20940) & CTDbl(dL15 / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21144)
                    ' This is the same outer-minus-inner difference using the second outer size,
                    ' with no symmetry check.
                    resultItem.result = (dW2 * dH2 / 2 - dD15 * dL15 / 2) / 1000 / 1000

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20830)
                    resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4750) & CTDbl(dD15 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8370) & CTDbl(JKZK / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20990) & CTDbl(dJJH / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20898) & CTDbl(dJJK / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21008) & CTDbl(dJJH / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21036) & CTDbl(dJJK / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21050) & CTDbl(FBWidth / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                    ' This is width × JKZK, less the opening area, plus the opening perimeter half
                    ' doubled times the wall thickness, in m². Since FBWidth is 0 without a wall
                    ' host, the last term then drops out.
                    resultItem.result = (dD15 * JKZK - dJJH * dJJK + (dJJH + dJJK) * 2 * FBWidth) / 1000 / 1000

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20846)
                    resultItem.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21360) & CTDbl(dXB1 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21070) & CTDbl(dU15 / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21386) & CTDbl(dXB2 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(21070) & CTDbl(dV15 / 1000) & _
                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                    ' This adds both pairs of slope strips (slope length × thickness on each side)
                    ' onto the item started in this iteration.
                    resultItem.result += (2 * dXB1 * dU15 + 2 * dXB2 * dV15) / 1000 / 1000

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20442)
                    resultItem.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20872) & CTDbl(dXB / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8236)
                    ' This is the total slope length, in metres. With a slope of 1000 mm: 2·1000 /
                    ' 1000 = 2.
                    resultItem.result = dXB * 2 / 1000

                    GetDedectionsCheckContent(curEle, lstDetCheckItems, MemoryProperDataClass.CurType, strCalc, resultItem)
                    resultColl.Add(resultItem, strCalc)
                    resultColl1.Add(resultItem, strCalc)

            End Select
        Next

        ' This passes resultColl and resultColl1 through GetItemResult in two different modes,
        ' then through GetQDResult together, then resultColl1 alone through GetEnterpriseResult.
        ' When isQDDERule is False, nothing here passes the collections on.
        If isQDDERule Then
            GetItemResult(resultColl, Mode.ZDYDE)
            GetItemResult(resultColl1, Mode.ZDYQD)

            '计算分项求和
            GetQDResult(resultColl, resultColl1)

            GetEnterpriseResult(resultColl1)
        End If
    End Sub


#End Region



#End Region

End Class
