' Computes a stair side-area quantity and runs the stair calculation. CalcStairSideArea appends a
' readable formula to the shared calcResult and adds the matching number to its result. For
' elements that are not Revit stairs it reads the quantity from length/height pairs; for Revit
' stairs it reads 13-value run records. It then passes the same calcResult and a de-duplicated id
' list to GetStairDedectionsCheckContent. Calc resets the intersection collections, gathers the
' elements around curEle, sets position values and dispatches by component class.
Imports CptLib

Partial Public Class StairClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Adds to calcResult rather than overwriting it, so any formula text or result already present
    ''' is kept and extended.
    ''' </summary>
    Private Sub CalcStairSideArea(ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal stairsParam As Collection, ByVal collStairsRunParam As Collection, ByVal colALL3DCheck As Collection, ByVal tjxheight As Double)
        Dim colYfloor As Collection = Nothing
        Dim colJCZ As Collection = Nothing
        Dim colTFloor As Collection = Nothing
        '梁跟板跟楼梯不是一个剖面
        Dim isSamePro As Boolean = False
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("[考虑剖面]") Then
                isSamePro = True
            End If
        End If
        ' Each id is also stored under its string key, so Contains skips repeats: ids 5, 7, 5 give
        ' a two-item collection.
        Dim arrGCId As New Collection
        For Each GCId As Integer In colALL3DCheck
            If Not arrGCId.Contains(GCId) Then
                arrGCId.Add(GCId, GCId.ToString, Nothing, Nothing)
            End If
        Next

        ' When this is False, only the deduction step at the end runs, and no area is added.
        If IsUserDefineRule = True Then
            If TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs = False Then
                If stairsParam IsNot Nothing AndAlso stairsParam.Count > 0 Then
                    Dim collStairsPich As Collection = Nothing '梯柱
                    ' Collection is 1-based, so this takes the fifth parameter, which is read as
                    ' alternating items.
                    collStairsPich = stairsParam.Item(5)
                    If collStairsPich IsNot Nothing AndAlso collStairsPich.Count > 0 Then
                        If collStairsPich IsNot Nothing AndAlso collStairsPich.Count > 0 Then
                            ' Each pair is a GraphicsBlock whose CalcLen is a length in
                            ' millimetres, followed by a numeric height in millimetres.
                            For i As Integer = 1 To collStairsPich.Count Step 2
                                calcResult.formula += "S展开=Sqrt(" + CTDbl(CType(collStairsPich.Item(i), CadLib.GraphicsBlock).CalcLen / 1000) + "*" + CTDbl(CType(collStairsPich.Item(i), CadLib.GraphicsBlock).CalcLen / 1000) + "+" + Me.CalcHalfRootOfL12PlusL22(collStairsPich.Item(i + 1) / 1000) + "*" + Me.CalcHalfRootOfL12PlusL22(collStairsPich.Item(i + 1) / 1000) + ")*" + CTDbl(tjxheight / 1000) + "+"
                                ' Slant length times tjxheight, all in metres: CalcLen 3000,
                                ' height 1800, tjxheight 1200 give Sqrt(9 + 3.24) * 1.2 ≈ 4.198.
                                calcResult.result += Math.Sqrt(CType(collStairsPich.Item(i), CadLib.GraphicsBlock).CalcLen / 1000 * CType(collStairsPich.Item(i), CadLib.GraphicsBlock).CalcLen / 1000 + collStairsPich.Item(i + 1) / 1000 * collStairsPich.Item(i + 1) / 1000) * tjxheight / 1000
                            Next
                        End If
                        ' Removes the "+" left by the last pair so the formula ends with a term.
                        If calcResult.formula.EndsWith("+") = True Then
                            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                        End If
                    End If
                End If
                GetStairDedectionsCheckContent(curEle, arrGCId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                ' Returns early, so the deduction call at the end of the method runs only once on
                ' this path.
                Return
            Else
                ' With no run records there is nothing to add, so only deductions are applied.
                If collStairsRunParam Is Nothing OrElse collStairsRunParam.Count = 0 Then
                    GetStairDedectionsCheckContent(curEle, arrGCId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                    Return
                End If

                ' The three locals are still Nothing here, so this block runs whenever control
                ' reaches it.
                If colYfloor Is Nothing AndAlso colJCZ Is Nothing AndAlso colTFloor Is Nothing Then
                    ' Each run is a block of 13 consecutive items, and i points at the first item
                    ' of the block.
                    For i As Integer = 1 To collStairsRunParam.Count Step 13
                        If isSamePro Then
                            ' Runs whose item (i+10) is zero add nothing.
                            If Not collStairsRunParam.Item(i + 10) = 0 Then
                                calcResult.formula += "V休息平台=(" + Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 2) / 1000) & "*" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 3) / 1000) & "/2+" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 8)) & "*" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i) / 1000) & "*" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i) / 1000) & "+" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 9) / 1000) & "*" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 9) / 1000) & ")*" + Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 7) / 1000) + ")*" & Me.CalcHalfRootOfL12PlusL22(2 - collStairsRunParam.Item(i + 11)) & "+"
                                ' Triangle part plus slant part in square metres, times (2 -
                                ' item(i+11)): items 300, 150, 10 give 0.225; Sqrt(3000² + 1800²)
                                ' * 1200 / 1e6 ≈ 4.198; with item(i+11) = 1 the total is ≈ 4.423.
                                calcResult.result += (collStairsRunParam.Item(i + 2) * collStairsRunParam.Item(i + 3) / 2 * collStairsRunParam.Item(i + 8) / 1000 / 1000 + Math.Sqrt(collStairsRunParam.Item(i) * collStairsRunParam.Item(i) + collStairsRunParam.Item(i + 9) * collStairsRunParam.Item(i + 9)) * collStairsRunParam.Item(i + 7) / 1000 / 1000) * (2 - collStairsRunParam.Item(i + 11))
                            End If
                        Else
                            If Not collStairsRunParam.Item(i + 10) = 0 Then
                                calcResult.formula += "V休息平台=(" + Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 2) / 1000) & "*" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 3) / 1000) & "/2+" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 8)) & "*" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i) / 1000) & "*" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i) / 1000) & "+" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 9) / 1000) & "*" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 9) / 1000) & ")*" + Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 7) / 1000) + ")*" & Me.CalcHalfRootOfL12PlusL22(collStairsRunParam.Item(i + 10)) & "+"
                                ' Same sum as above, but multiplied by item (i+10) itself instead
                                ' of (2 - item(i+11)).
                                calcResult.result += (collStairsRunParam.Item(i + 2) * collStairsRunParam.Item(i + 3) / 2 * collStairsRunParam.Item(i + 8) / 1000 / 1000 + Math.Sqrt(collStairsRunParam.Item(i) * collStairsRunParam.Item(i) + collStairsRunParam.Item(i + 9) * collStairsRunParam.Item(i + 9)) * collStairsRunParam.Item(i + 7) / 1000 / 1000) * collStairsRunParam.Item(i + 10)
                            End If
                        End If
                    Next
                End If


                ' Checks that the formula is non-empty before calling Substring, which needs at
                ' least one character.
                If calcResult.formula IsNot Nothing AndAlso calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(calcResult.formula.Length - 1, 1) = "+" Then
                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                End If
            End If
        End If
        ' Reached when IsUserDefineRule is False or after a Revit stair's runs, so the deductions
        ' are applied once on every path.
        GetStairDedectionsCheckContent(curEle, arrGCId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


    ''' <summary>
    ''' 计算
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calc()
        ' Each collection is replaced with a new empty one, so nothing from an earlier Calc
        ' remains before the elements are gathered.
        Me.InitIntersectComponent() '初始化搭接智能识别内容

        Me.GetAllStairsInterElems(curEle.Document, curEle)

        SetPosValue(True)

        ' Any other class runs no calculation here, although the collections are still reset and
        ' the position values still set.
        Select Case curValue.cptClass
            Case "楼梯", "旋转楼梯"
                CalcStair1()
        End Select

    End Sub


    ''' <summary>
    ''' Overrides the base method; each field gets a new empty Collection instead of being cleared
    ''' in place.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colWall = New Collection
        colTWall = New Collection
        colZM = New Collection   '圈梁
        colPole = New Collection '柱
        colKPole = New Collection '框架柱
        colQPole = New Collection '圆形柱
        colMCD = New Collection '门窗洞口3D
        colGirder = New Collection '独立梁 GirderClass
        colKJL = New Collection  '框架梁
        colDLL = New Collection  '连系梁
        colCL = New Collection '次梁 
        colLL = New Collection '类型为“墙梁”的梁
        colFloor = New Collection '板
        colStair = New Collection '楼梯
    End Sub

End Class
