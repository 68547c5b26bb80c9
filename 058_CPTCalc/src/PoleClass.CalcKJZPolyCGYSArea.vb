' Computes an area quantity for the current element's solid and adds it, along with a readable
' formula, remarks and a characteristic note, to the CalcResult passed by reference. The rule list
' decides which neighbouring element collections go into a PoleAreaInterElem. Some of them are
' narrowed by FilterIntersectElement against curEle, and the rest are passed whole. Nothing is
' computed unless zcHeight exceeds cgHeight and the area method is not one particular mode.
' Otherwise either the tilted faces are summed and the deductions from GetPoleSubArea are
' subtracted, or len is recorded in metres and the work is handed to CalcPoleCGModule.
Imports Autodesk.Revit.DB
Imports CptLib
Imports RevitLib.RevitVersionClass
Imports ElevationLib.MemoryProperDataClass
Imports CPTCalc.PubModule
Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' NoInlining keeps this method as its own stack frame, so it is never merged into its callers.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Sub CalcKJZPolyCGYSArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal len As Double, ByVal zcHeight As Double, _
                                    ByVal arrRule As ArrayList, ByVal cgHeight As Double, ByVal CGAreaMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, _
                                    ByVal mbGirderCondition As Double, ByVal colLJYParam As Collection, ByRef calcResult As CalcResult, ByVal countItem As String, _
                                    ByVal characteristic As String)

        ' modulecal carries the chosen neighbour collections by category, and GetPoleSubArea or
        ' CalcPoleCGModule later reads them as the sources of deduction areas.
        Dim modulecal As New PoleAreaInterElem
        Dim colInterPole As Collection, colInterGPole As Collection, colInterQPole As Collection
        ' isHaveFilter becomes True only when a filtered collection, or one of the YZYTB, YZKTB or
        ' YZLT collections, turns out non-empty. It is read only in the branch that calls
        ' CalcPoleCGModule.
        Dim isHaveFilter As Boolean = False
        ' colGCPiller stays Nothing unless its rule key is present, and it is passed on to
        ' CalcPoleCGModule in that state.
        Dim colGCPiller As Collection = Nothing

        ' With a Nothing or empty rule list, modulecal keeps its default collections and
        ' isHaveFilter stays False. ArrayList.Contains matches each key string exactly, including
        ' case.
        If arrRule Is Nothing = False AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("ĩĨŋÕŋĮïŋ") = True Then
                ' The filtered categories keep only the elements that FilterIntersectElement
                ' returns for curEle. An empty result leaves isHaveFilter unchanged.
                modulecal.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If modulecal.colInterZM Is Nothing = False AndAlso modulecal.colInterZM.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
            If arrRule.Contains("ÇøŋÕ˟Ø×Ļïŋ") = True Then
                modulecal.listInterRFQPole = colRFQPole

                colInterPole = colKPole

            End If
            If arrRule.Contains("core") = True Then

                colInterGPole = colGPole
            End If
            If arrRule.Contains("ĮÐŋÕ˟Ø×Ļïŋ") = True Then
                colInterQPole = colQPole
            End If
            ' The K and G pole collections are merged into modulecal.colInterPole first, then the
            ' Q collection is added. Either source may still be Nothing here if its rule key was
            ' absent.
            AddTwoCollection(colInterPole, colInterGPole, modulecal.colInterPole)
            AddTwoCollection(colInterQPole, Nothing, modulecal.colInterPole)
            ' This key replaces the merged colInterPole with the full colPole, so it must stay
            ' after the merge or the merge would overwrite it.
            If arrRule.Contains("ßøŋÕ˟Ø×Ļïŋ") = True Then
                modulecal.colInterPole = colPole
                modulecal.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains("ÇýŋÕŋĮïŋ") = True Then
                modulecal.colInterTWall = colTwall
            End If
            If arrRule.Contains("¡´ÁșŋÕŋĮïŋ") = True Then
                modulecal.colInterGirder = colGirder
                modulecal.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains("ÂĖŋÕŋĮïŋ") = True Then
                modulecal.colInterBoard = colFloor
            End If
            If arrRule.Contains("æäïŋĮïŋ") = True Then
                modulecal.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("mtjĘû") = True Then
                modulecal.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If modulecal.colInterMTJ Is Nothing = False AndAlso modulecal.colInterMTJ.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
            ' Either of two keys enables the DLJC category.
            If arrRule.Contains("dljcʧ") = True OrElse arrRule.Contains("ŌŦljcʧ") = True Then
                modulecal.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If modulecal.colInterDLJC Is Nothing = False AndAlso modulecal.colInterDLJC.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
            If arrRule.Contains("jsjʧ") = True Then
                modulecal.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If modulecal.colInterJSJ Is Nothing = False AndAlso modulecal.colInterJSJ.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
            If arrRule.Contains("jclʧ") = True Then
                modulecal.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If modulecal.colInterJCL Is Nothing = False AndAlso modulecal.colInterJCL.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
            If arrRule.Contains("txjcʧ") = True OrElse arrRule.Contains("įýŋtŋĮïŋ") = True Then
                modulecal.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If modulecal.colInterTXJC Is Nothing = False AndAlso modulecal.colInterTXJC.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
            If arrRule.Contains("sbjcĘû") = True Then
                modulecal.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If modulecal.colInterSBJC Is Nothing = False AndAlso modulecal.colInterSBJC.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
            If arrRule.Contains("mcdʧ") = True Then
                modulecal.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If modulecal.colInterZD Is Nothing = False AndAlso modulecal.colInterZD.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
            If arrRule.Contains("ÁîŋÕŋĮïŋ") = True Then
                colGCPiller = colLJYParam
                modulecal.colInterLJY = colLJY
            End If
            If arrRule.Contains("ÓŌÖøŋÕŋĮïŋ") = True Then
                modulecal.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("ÓŌÁŋŋÕŋĮïŋ") = True Then
                modulecal.colInterYZL = colYZL
            End If
            If arrRule.Contains("ÓŌÈȚŋÕŋĮïŋ") = True Then
                ' Both this key and the next one feed the same colInterYZQ target through
                ' CopyCollection.
                CopyCollection(colYZQ, modulecal.colInterYZQ)
            End If
            If arrRule.Contains("Ó???????ïŋ") = True Then
                CopyCollection(colYZNEQ, modulecal.colInterYZQ)
            End If
            If arrRule.Contains("ÓŌ????????bŋĘïŋ") = True Then
                modulecal.colInterYZB = colYZB
            End If
            If arrRule.Contains("ÓŌÔŲÉÔtŋĘïŋ") = True Then
                modulecal.colInterYZYTB = colYZYTB
                If modulecal.colInterYZYTB Is Nothing = False AndAlso modulecal.colInterYZYTB.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
            If arrRule.Contains("ÓŌ???????????tŋĘïŋ") = True Then
                modulecal.colInterYZKTB = colYZKTB
                If modulecal.colInterYZKTB Is Nothing = False AndAlso modulecal.colInterYZKTB.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
            If arrRule.Contains("ÓŌÁţÍŧŋÕŋĮïŋ") = True Then
                modulecal.colInterYZLT = colYZLT
                If modulecal.colInterYZLT Is Nothing = False AndAlso modulecal.colInterYZLT.Count > 0 Then
                    isHaveFilter = True
                End If
            End If
        End If
        Dim colAddFloorModule As New Collection
        ' When zcHeight is not above cgHeight, or the area mode is the excluded key, the method
        ' returns without touching calcResult.
        If zcHeight > cgHeight AndAlso CGAreaMethod.mode <> "varǒĘŊijĖŋėɨŦÃæ˛ãĘý" Then
            If IsUD(m_doc, curEle, CurGraphy) = False Then
                If isPoleAmountByHeight = True Then
                    calcResult.remark &= "ðōïŋôŋŋ" & CTDbl(zcHeight)
                End If
                Dim addfloor As Integer
                ' CGCondition and ZJCCondition are read right after this call, both in the cut
                ' height and in the ZJCCondition > 0 test.
                GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
                ' addfloor starts at 0, is handed to GetAddfloor, and is then used in the
                ' characteristic text and as the final multiplier.
                addfloor = 0
                Dim CalCgCursolid As Solid = cursolid
                Dim calCurFaceArr As FaceArray = curFaceArr
                ' For this mode the solid is cut at (zcDownHeight + CGCondition) millimetres,
                ' converted to feet by dividing by 304.8. For example, 3000 + 3600 = 6600 mm gives
                ' about 21.65 ft. CutWithHalfSpace keeps the part on the side the +Z normal points
                ' to, and the face array is rebuilt from the cut solid.
                If CGAreaMethod.mode = "varÖŧČĄãîķŦÖ äŊŋĖí°ŋĘŋì_ĘÁЊÓèÓÚÐУîÐÞïŋÆŦ˛ąŋÉ" Then
                    Dim planeNew As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    CalCgCursolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, planeNew)
                    calCurFaceArr = GetPoleMoudle(CalCgCursolid)
                End If
                Dim tmpFaceArr As New FaceArray
                Dim totalArea As Double = 0
                ' Faces are classified by a single normal sampled at UV (0.5, 0.5) in each face's
                ' parameter space.
                For Each tmpFace As Face In CalCgCursolid.Faces
                    Dim normal1 As Autodesk.Revit.DB.XYZ = tmpFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))

                    ' Only tilted faces are kept, meaning those whose normal Z lies strictly
                    ' between 0 and ±0.99. For example, Z = 0.5 is kept, while a flat top (Z = 1)
                    ' or a vertical side (Z = 0) is skipped.
                    If normal1.Z < 0.99 And normal1.Z > 0 Then

                        tmpFaceArr.Append(tmpFace)
                    ElseIf normal1.Z > -0.99 And normal1.Z < 0 Then

                        tmpFaceArr.Append(tmpFace)
                    End If
                Next
                If tmpFaceArr Is Nothing = False Then
                    For Each fa As Face In tmpFaceArr
                        ' Revit areas are in square feet, so multiplying by 304.8² gives mm². For
                        ' example, 10 ft² becomes 929030.4 mm², and dividing by 1000 twice then
                        ' gives 0.929 m².
                        totalArea += fa.Area * 304.8 * 304.8
                    Next
                End If
                calcResult.formula &= "Ó?Ķķïŋŋ(" & CTDbl(totalArea / 1000 / 1000) & ")"
                calcResult.result += totalArea / 1000 / 1000

                If ZJCCondition > 0 Then
                    calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, addfloor)
                    calcResult.characteristic &= "¶Ũïŋ" & addfloor & "Ų"
                End If
                ' The deduction areas come from the possibly cut solid and face array together
                ' with modulecal, and colAddFloorModule is handed over for later use by
                ' GetDedectionsCheckContent.
                Dim poleModule As PoleModuleInfo = GetPoleSubArea(CalCgCursolid, calCurFaceArr, True, modulecal, colAddFloorModule, countItem)

                ' The formula text lists the 24 deduction terms in the same order as the
                ' subtraction on the next line. Keep the two lists in step when adding a category.
                calcResult.formula &= "?Ó×ŧƎ?[(" & CTDbl(poleModule.InterYZZModule) & "+" & CTDbl(poleModule.InterYZLModule) & "+" & CTDbl(poleModule.InterYZQModule) & "+" & CTDbl(poleModule.InterYZNEQModule) & "+" & CTDbl(poleModule.InterYZBModule) & "+" & CTDbl(poleModule.InterYZYTBModule) & "+" & CTDbl(poleModule.InterYZKTBModule) & "+" & CTDbl(poleModule.InterYZLTModule) & "+" & CTDbl(poleModule.InterMTJModule) & "+" & CTDbl(poleModule.InterDLJCModule) & "+" & CTDbl(poleModule.InterZDModule) & "+" & CTDbl(poleModule.InterJSJModule) & "+" & CTDbl(poleModule.InterJCLModule) & "+" & CTDbl(poleModule.InterTXJCModule) & "+" & CTDbl(poleModule.InterSBJCModule) & "+" & CTDbl(poleModule.InterZMModule) & "+" & CTDbl(poleModule.InterPoleModule) & "+" & CTDbl(poleModule.InterTWallModule) & "+" & CTDbl(poleModule.InterGirderModule) & "+" & CTDbl(poleModule.InterRFQGirderModule) & "+" & CTDbl(poleModule.InterBoardModule) & "+" & CTDbl(poleModule.InterStairsLandingModule) & "+" & CTDbl(poleModule.InterMCDModule) & "+" & CTDbl(poleModule.InterLJYModule) & ")]"
                calcResult.result -= (poleModule.InterYZZModule + poleModule.InterYZLModule + poleModule.InterYZQModule + poleModule.InterYZNEQModule + poleModule.InterYZBModule + poleModule.InterYZYTBModule + poleModule.InterYZKTBModule + poleModule.InterYZLTModule + poleModule.InterMTJModule + poleModule.InterDLJCModule + poleModule.InterZDModule + poleModule.InterJSJModule + poleModule.InterJCLModule + poleModule.InterTXJCModule + poleModule.InterSBJCModule + poleModule.InterZMModule + poleModule.InterPoleModule + poleModule.InterTWallModule + poleModule.InterGirderModule + poleModule.InterRFQGirderModule + poleModule.InterBoardModule + poleModule.InterStairsLandingModule + poleModule.InterMCDModule + poleModule.InterLJYModule)

                ' The split mode is compared with the same key that selects the height cut above.
                ' When it matches, the whole accumulated result, including any value already in
                ' calcResult, is multiplied by addfloor.
                If CGSplitMethod.mode = "varÖŧČĄãîķŦÖ äŊŋĖí°ŋĘŋì_ĘÁЊÓèÓÚÐУîÐÞïŋÆŦ˛ąŋÉ" Then
                    calcResult.formula = "" & calcResult.formula & "īOžŦŋể˜?Ôëŋíð˜ŋÕ--" & addfloor
                    calcResult.result *= addfloor
                End If
                ' The original curFaceArr is passed here, not the cut face array.
                GetDedectionsCheckContent(curFaceArr, colAddFloorModule, CurType, countItem, calcResult)
            Else
                ' In this branch the formula and result are overwritten rather than appended. For
                ' example, len = 2500 gives 2.5.
                calcResult.formula = "[" & CTDbl(len / 1000) & "]"
                calcResult.result = len / 1000
                ' CalcPoleCGModule receives the uncut solid, isHaveFilter, colGCPiller and all
                ' three method modes. From this point on it fills calcResult.
                Call CalcPoleCGModule(curEle, cursolid, curFaceArr, True, isHaveFilter, cgHeight, mbGirderCondition, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, modulecal, colGCPiller, countItem, calcResult, colAddFloorModule, characteristic)
            End If
        End If

    End Sub

End Class
