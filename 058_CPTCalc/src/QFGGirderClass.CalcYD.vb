' Computes per-class quantity results for the current girder element and stores them in two keyed
' collections, colCpt from the lfr rules and colCptQd from the gfr rules. CalcYD first rebuilds
' CurGraphy and reads the section width and height. It then takes a face-based path for straight
' rectangular family instances, or hands the whole job to CalcPolygonYD. On the face-based path,
' each class name for MemoryProperDataClass.CurType yields a pair of CalcResult objects that share
' one characteristic string, and the two collections are post-processed only when
' PubModule.isQDDERule is set.
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports RevitLib
Imports CptLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Integer (the % suffix) holding CurGraphy's length as measured before ConstructGirderAreaObj
    ''' runs; the calculations below use a local length taken afterwards instead.
    ''' </summary>
    Dim lenght%
    Private Sub CalcYD()
        ' CurGraphy must be rebuilt first, because both CalcLen calls below measure the graphy
        ' returned here.
        CurGraphy = GirderBase.ConstructQFGGirderLocationGraphy(curEle, CurGraphy, colFL)
        lenght = CurGraphy.CalcLen
        ConstructGirderAreaObj(curEle, CurGraphy)
        ' Length is read again after ConstructGirderAreaObj, and this second value, not the field,
        ' feeds every volume and area calculation below.
        Dim lenght2 As Integer = CurGraphy.CalcLen
        Dim Height As Integer = 0
        Dim Width As Integer = 0
        ' Width and Height start at 0 and are handed to GetGriderHeight; whatever they hold
        ' afterwards drives every size-based result below, and a 0 in either makes the first
        ' case's product 0.
        Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, curEle, Width, Height, PubModule.m_app)

        Dim IsRectOneSlope As Boolean = False
        ' The face-based path below needs isRect True and IsRectOneSlope False, both decided by
        ' this one call.
        Me.isRect = UnregularGirder.IsRectGirder(PubModule.m_doc, curEle, False, IsRectOneSlope)

        Dim isCalPolygon As Boolean = isCalcPolygon(curEle, colGirder)
        ' All five conditions must hold for the face-based path; any failure, including an element
        ' that is not a FamilyInstance, sends the element to CalcPolygonYD instead.
        If TypeOf curEle Is FamilyInstance AndAlso Me.isRect AndAlso Not IsRectOneSlope AndAlso Not isCalPolygon AndAlso Me.IsNotLineCpt = False Then

            Dim leftBrushAngleFace As Face = Nothing
            Dim leftBrushNormalFace As Microsoft.VisualBasic.Collection = Nothing
            Dim rightBrushNormalFace As Microsoft.VisualBasic.Collection = Nothing
            Dim leftCurNormalFace As Microsoft.VisualBasic.Collection = Nothing
            Dim rightCurNormalFace As Microsoft.VisualBasic.Collection = Nothing
            Dim topBigFace As Microsoft.VisualBasic.Collection = Nothing
            Dim corList As New List(Of Curve)

            ' The union of all the element's solids is tried first; only when that gives Nothing
            ' is a single solid read at medium detail level.
            Dim solid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle))
            If solid Is Nothing Then
                solid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
            End If

            ' The face variables start as Nothing and are handed here with the solid; later cases
            ' pass leftBrushNormalFace, rightBrushNormalFace, leftCurNormalFace and topBigFace on,
            ' while rightCurNormalFace and leftBrushAngleFace are not read again in this method.
            Call GetTempleteBrushLengthAndFace(curEle, solid, leftBrushNormalFace, rightBrushNormalFace, leftCurNormalFace, rightCurNormalFace, topBigFace, leftBrushAngleFace)

            ' corList holds only the element's location curve; CType throws InvalidCastException
            ' if Location is not a LocationCurve.
            corList.Add(CType(curEle.Location, LocationCurve).Curve)
            ' Both values start at -1 and go to GetTQD with its second argument left at the
            ' optional default; the same four values later feed AddTQDCharacteristic and, in two
            ' cases, AddTQDRemark.
            Dim disrectTQD = -1
            Dim LTQDValue = -1
            Dim structMaterial As String = String.Empty
            Dim isLianjie As String = ""
            GetTQD(curEle, , disrectTQD, LTQDValue, structMaterial, isLianjie)
            Dim isMsMaterial As Boolean = IsMs(structMaterial)
            ' Each class name returned for the current type drives one loop pass and becomes the
            ' key of its entries in colCpt and colCptQd.
            Dim clsDt As Microsoft.VisualBasic.Collection = GetClassnameCount(MemoryProperDataClass.CurType)
            Dim colCpt As New Microsoft.VisualBasic.Collection
            Dim colCptQd As New Microsoft.VisualBasic.Collection
            Dim curType = MemoryProperDataClass.CurType
            ' characteristic is built up by the next calls in order and must be complete before
            ' the loop, where each CalcResult copies it at creation.
            Dim characteristic As String = ""
            AddCharacteristic(curEle, characteristic)
            AddTQDCharacteristic(disrectTQD, LTQDValue, isMsMaterial, isLianjie, characteristic)
            ' The value is read from the element's type, not the instance, and is added under the
            ' same property name as its label.
            Dim GCICstr As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), "³Ðµ²»ù´¡×éºÏÀàÐÍ", PubModule.m_doc)
            AddCharacteristic("³Ðµ²»ù´¡×éºÏÀàÐÍ", GCICstr, characteristic)

            AddAnnotation(curEle, characteristic)

            ' Collection.Add with a key throws ArgumentException when the key already exists, so a
            ' class name repeated in clsDt would stop the loop.
            For Each clsname As String In clsDt

                Dim tempDic As New Microsoft.VisualBasic.Collection
                ' calcResult goes to colCpt and calcResultQD to colCptQd; both get the same
                ' characteristic and remark, and calcResultQD is stored only when the rule lookup
                ' returns False.
                Dim calcResult As New CalcResult
                calcResult.characteristic = characteristic
                calcResult.remark = GetRemark(curEle, curValue.cptClass, clsname)

                Dim calcResultQD As New CalcResult
                calcResultQD.characteristic = characteristic
                calcResultQD.remark = GetRemark(curEle, curValue.cptClass, clsname)

                Select Case clsname

                    Case "ÌùÉþÑü"
                        ' Worked example: Width 300 and Height 600 put the factors 0.3 and 0.6 in
                        ' the formula and give a result of 0.18; the one object is added to both
                        ' collections.
                        calcResult.formula = "+£Û+" + CStr(CTDbl(Width / 1000)) + " * " + CStr(CTDbl(Height / 1000))
                        calcResult.result = Width * Height / 1000 / 1000
                        Call GetDedectionsCheckContent(curEle, tempDic, MemoryProperDataClass.CurType, clsname, calcResult)
                        colCpt.Add(calcResult, clsname)
                        colCptQd.Add(calcResult, clsname)
                    Case "Ä£°å"
                        Dim lfr As System.Collections.ArrayList = Nothing
                        Dim gfr As System.Collections.ArrayList = Nothing
                        ' When GetUserDefineRule returns True, one calculation with lfr is shared
                        ' by both collections; otherwise lfr fills calcResult and gfr fills
                        ' calcResultQD separately. The other rule-driven cases follow the same
                        ' pattern.
                        If GetUserDefineRule(curType, clsname, lfr, gfr) Then
                            Call CalcYdLen(corList, lfr, calcResult, clsname)

                            colCpt.Add(calcResult, clsname)
                            colCptQd.Add(calcResult, clsname)
                        Else
                            Call CalcYdLen(corList, lfr, calcResult, clsname)

                            Call CalcYdLen(corList, gfr, calcResultQD, clsname)

                            colCpt.Add(calcResult, clsname)
                            colCptQd.Add(calcResultQD, clsname)
                        End If
                    Case "ÌùÄ£È¨"

                        ' AddTQDRemark runs on both results before the rule lookup, so its remark
                        ' is present whichever branch runs.
                        Call AddTQDRemark(disrectTQD, LTQDValue, isMsMaterial, isLianjie, calcResult, calcResultQD)

                        Dim lfr As System.Collections.ArrayList = Nothing
                        Dim gfr As System.Collections.ArrayList = Nothing
                        If GetUserDefineRule(curType, clsname, lfr, gfr) Then
                            ' Volume uses lenght2, the length taken after the area object was
                            ' built, together with Height and Width.
                            Call CalcYdVol(lenght2, Height, Width, lfr, calcResult, clsname)
                            colCpt.Add(calcResult, clsname)
                            colCptQd.Add(calcResult, clsname)
                        Else
                            Call CalcYdVol(lenght2, Height, Width, lfr, calcResult, clsname)
                            Call CalcYdVol(lenght2, Height, Width, gfr, calcResultQD, clsname)
                            colCpt.Add(calcResult, clsname)
                            colCptQd.Add(calcResultQD, clsname)
                        End If
                    Case "°ºÐ±Ä£È¨"

                        Call AddTQDRemark(disrectTQD, LTQDValue, isMsMaterial, isLianjie, calcResult, calcResultQD)
                        Dim lfr As System.Collections.ArrayList = Nothing
                        Dim gfr As System.Collections.ArrayList = Nothing
                        If GetUserDefineRule(curType, clsname, lfr, gfr) Then
                            Call CalcYdVol(lenght2, Height, Width, lfr, calcResult, clsname)
                            colCpt.Add(calcResult, clsname)
                            colCptQd.Add(calcResult, clsname)
                        Else
                            Call CalcYdVol(lenght2, Height, Width, lfr, calcResult, clsname)
                            Call CalcYdVol(lenght2, Height, Width, gfr, calcResultQD, clsname)
                            colCpt.Add(calcResult, clsname)
                            colCptQd.Add(calcResultQD, clsname)
                        End If
                    Case "Ä£°å½ÅÊÖ×é×°"
                        Dim lfr As System.Collections.ArrayList = Nothing
                        Dim gfr As System.Collections.ArrayList = Nothing
                        If GetUserDefineRule(curType, clsname, lfr, gfr) Then
                            Call CalcYdArea(leftBrushNormalFace, topBigFace, leftCurNormalFace, lenght2, Height, Width, lfr, calcResult, clsname)
                            colCpt.Add(calcResult, clsname)
                            colCptQd.Add(calcResult, clsname)
                        Else
                            Call CalcYdArea(leftBrushNormalFace, topBigFace, leftCurNormalFace, lenght2, Height, Width, lfr, calcResult, clsname)
                            Call CalcYdArea(leftBrushNormalFace, topBigFace, leftCurNormalFace, lenght2, Height, Width, gfr, calcResultQD, clsname)
                            colCpt.Add(calcResult, clsname)
                            colCptQd.Add(calcResultQD, clsname)
                        End If
                    Case "Äê×°»úÄ£°å"
                        Dim lfr As System.Collections.ArrayList = Nothing
                        Dim gfr As System.Collections.ArrayList = Nothing
                        If GetUserDefineRule(curType, clsname, lfr, gfr) Then
                            ' Unlike the previous case, the right-side face collection is passed
                            ' here, still paired with leftCurNormalFace.
                            Call CalcYdBrushArea(rightBrushNormalFace, topBigFace, leftCurNormalFace, lenght2, Height, Width, lfr, calcResult, clsname)
                            colCpt.Add(calcResult, clsname)
                            colCptQd.Add(calcResult, clsname)
                        Else
                            Call CalcYdBrushArea(rightBrushNormalFace, topBigFace, leftCurNormalFace, lenght2, Height, Width, lfr, calcResult, clsname)
                            Call CalcYdBrushArea(rightBrushNormalFace, topBigFace, leftCurNormalFace, lenght2, Height, Width, gfr, calcResultQD, clsname)
                            colCpt.Add(calcResult, clsname)
                            colCptQd.Add(calcResultQD, clsname)
                        End If
                    Case Else
                        ' Settings are looked up by the type name joined directly to the class
                        ' name, with no separator.
                        Dim CheckFace As CheckFace = GetCheckFaceValue(curType + clsname)
                        Dim bigAreaHeight As Double = 0
                        Dim colCheckFace As Microsoft.VisualBasic.Collection = Nothing
                        If CheckFace IsNot Nothing Then
                            ' bigAreaHeight stays 0 unless GetCheckFace changes it.
                            colCheckFace = GetCheckFace(PubModule.m_doc, curEle, CheckFace, bigAreaHeight)
                        End If
                        If Not colCheckFace Is Nothing AndAlso colCheckFace.Count <> 0 Then

                            Dim lfr As System.Collections.ArrayList = Nothing
                            Dim gfr As System.Collections.ArrayList = Nothing
                            If GetUserDefineRule(curType, clsname, lfr, gfr) Then
                                Call CalcYdCheckFaceArea(solid, colCheckFace, bigAreaHeight, lfr, calcResult, clsname)
                                colCpt.Add(calcResult, clsname)
                                colCptQd.Add(calcResult, clsname)
                            Else
                                Call CalcYdCheckFaceArea(solid, colCheckFace, bigAreaHeight, lfr, calcResult, clsname)
                                Call CalcYdCheckFaceArea(solid, colCheckFace, bigAreaHeight, gfr, calcResultQD, clsname)
                                colCpt.Add(calcResult, clsname)
                                colCptQd.Add(calcResultQD, clsname)
                            End If
                        Else
                            ' With no check faces found, the result is cleared to an empty formula
                            ' and 0 but is added to neither collection, so this class name has no
                            ' entry in colCpt or colCptQd.
                            calcResult.formula = ""
                            calcResult.result = 0
                        End If
                End Select
            Next

            ' Post-processing runs only under this flag: each collection gets its own item pass,
            ' GetQDResult then takes both, and GetEnterpriseResult runs last on colCptQd; without
            ' the flag the collections are built and then dropped.
            If PubModule.isQDDERule Then

                Call GetItemResult(colCpt, Mode.ZDYDE)
                Call GetItemResult(colCptQd, Mode.ZDYQD)

                Call GetQDResult(colCpt, colCptQd)
                Call GetEnterpriseResult(colCptQd)
            End If

            Exit Sub

        Else
            ' Elements failing the face-based test are handled entirely by CalcPolygonYD, after
            ' CurGraphy, both lengths, the sizes and isRect have already been set above.
            CalcPolygonYD()

        End If
        Exit Sub

    End Sub

End Class
