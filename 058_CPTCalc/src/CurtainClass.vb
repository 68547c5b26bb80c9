' Works out quantity results for a curtain-style element, the current element curEle, on top of
' BaseGraphy. Calc first runs the position setup and then CalcCurtain. CalcCurtain takes a width
' and height in millimetres from the element's host component, reads three offsets and a
' multiplier from the element's type, and builds one characteristic text. For each recognised item
' name it makes a formula and a result, runs the deduction check and stores the result under that
' name. The collection then passes through the shared result steps. GetElemParameter looks a
' parameter up on the instance first and then on its type.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports RevitLib
Imports CptLib
Imports CommonLib
Imports CadLib
Imports CPTCalc.btFy13pd5uf4WC4h18

Public Class CurtainClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Position setup runs before the calculation, the same order FurnitureClass uses.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)

        CalcCurtain()
    End Sub
    ''' <summary>
    ''' Size, offsets and characteristic are gathered once, before the loop, and every item built in
    ''' the loop shares them.
    ''' </summary>
    Private Sub CalcCurtain()
        Dim Rply As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim RetB As Collection = New Collection
        Dim Result As CalcResult

        Dim ResultTest As Collection


        ' This stays Nothing when curEle is not a FamilyInstance or has no host component, and
        ' then w and h remain 0.
        Dim SuperComponentFamilyInstance As Element = Nothing
        If TypeOf curEle Is FamilyInstance Then
            SuperComponentFamilyInstance = (CType(curEle, FamilyInstance)).SuperComponent
        End If

        ' Width and height are in millimetres and are rounded to whole numbers by CInt.
        Dim w As Double = 0
        Dim h As Double = 0
        If Not SuperComponentFamilyInstance Is Nothing Then
            Dim Symbol As FamilySymbol

            Symbol = PubModule.m_doc.GetElement(SuperComponentFamilyInstance.GetTypeId())

            ' Hosts whose family name contains the marker are sized from one of their
            ' subcomponents; all other hosts are sized by GetMCDWH.
            If Symbol.FamilyName.Contains(ol99ukmDA(6876)) Then


                If TypeOf SuperComponentFamilyInstance Is FamilyInstance Then
                    ' Only the first matching subcomponent is used, because Exit For ends the
                    ' search after it.
                    For Each eId As ElementId In CType(SuperComponentFamilyInstance, FamilyInstance).GetSubComponentIds


                        Dim subElement As Element = PubModule.m_doc.GetElement(eId)

                        If MemoryProperDataClass.GetComponentClassName(subElement, PubModule.m_doc, ol99ukmDA(4326)) = ol99ukmDA(6876) Then

                            'web窗

                            Symbol = PubModule.m_doc.GetElement(subElement.GetTypeId())

                            ' These three family-name markers select a width made from two
                            ' parameters added together; any other family uses a single width
                            ' parameter.
                            If Symbol.FamilyName.Contains(ol99ukmDA(6990)) Or Symbol.FamilyName.Contains(ol99ukmDA(7008)) Or Symbol.FamilyName.Contains(ol99ukmDA(7026)) Then

                                Dim parameter3 As Parameter = GetElemParameter(subElement, ol99ukmDA(20626))
                                Dim parameter1 As Parameter = GetElemParameter(subElement, ol99ukmDA(7350))
                                Dim parameter4 As Parameter = GetElemParameter(subElement, ol99ukmDA(21416))


                                If Not parameter3 Is Nothing Then
                                    ' AsDouble gives Revit's internal feet and 304.8 turns that
                                    ' into millimetres, e.g. 4.0 ft → 1219.2 → 1219.
                                    h = CInt(parameter3.AsDouble() * 304.8)  '高
                                End If

                                If Not parameter1 Is Nothing Then
                                    w = CInt(parameter1.AsDouble() * 304.8)  '宽
                                End If

                                If Not parameter4 Is Nothing Then
                                    ' Width is the sum of both parameters, e.g. 1200 + 100 = 1300
                                    ' mm.
                                    w = w + CInt(parameter4.AsDouble() * 304.8)
                                End If


                            Else
                                'msgic窗
                                Dim parameter1 As Parameter = GetElemParameter(subElement, ol99ukmDA(20626))
                                Dim parameter2 As Parameter = GetElemParameter(subElement, ol99ukmDA(20636))

                                If Not parameter1 Is Nothing Then
                                    h = CInt(parameter1.AsDouble() * 304.8)
                                End If


                                If Not parameter2 Is Nothing Then
                                    w = CInt(parameter2.AsDouble() * 304.8)
                                End If

                            End If

                            Exit For
                        End If
                    Next
                End If
            Else
                ' Hosts without the marker are handed to GetMCDWH together with w and h.
                MemoryProperDataClass.GetMCDWH(PubModule.m_doc, SuperComponentFamilyInstance, w, h)
            End If

        End If


        ' F1, F2 and F3 come from the element's type as text; a missing or non-numeric value
        ' leaves 0. F1 and F3 are added to the width in metres and F2 to the height.
        Dim F1 As Double = 0#
        Dim FSty0023 As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), ol99ukmDA(22358), PubModule.m_doc)
        If IsNumeric(FSty0023) Then
            F1 = CDbl(FSty0023)
        End If

        Dim F2 As Double = 0#
        Dim FSty0027 As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), ol99ukmDA(22378), PubModule.m_doc)
        If IsNumeric(FSty0027) Then
            F2 = CDbl(FSty0027)
        End If

        Dim F3 As Double = 0#
        Dim FSty0030 As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), ol99ukmDA(22390), PubModule.m_doc)
        If IsNumeric(FSty0030) Then
            F3 = CDbl(FSty0030)
        End If
        '特征描述0025
        Dim Characteristic As String = ""
        ' The same Characteristic string goes to each AddCharacteristic call in turn, starting
        ' from the element itself; every result later receives this finished text.
        AddCharacteristic(curEle, Characteristic)
        Dim DSty0025 As String = GetElemParameterString(curEle, ol99ukmDA(22406))
        AddCharacteristic(ol99ukmDA(22406), DSty0025, Characteristic)

        Dim DSty0003 As String = GetElemParameterString(curEle, ol99ukmDA(22264))
        AddCharacteristic(ol99ukmDA(22264), DSty0003, Characteristic)

        Dim FSty0038 As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), ol99ukmDA(22414), PubModule.m_doc)
        ' The multiplier defaults to 2 when the type value is missing or non-numeric; a value of
        ' exactly 1 selects the formulas without a multiplier term.
        Dim FSty0038Value As Double = 2
        If Not FSty0038 Is Nothing Then
            If IsNumeric(FSty0038) Then
                FSty0038Value = CDbl(FSty0038)
            End If
        End If
        AddCharacteristic(ol99ukmDA(22414), FSty0038Value, Characteristic)

        ' Width and height are written in metres, e.g. 1300 mm → 1.3.
        AddCharacteristic(ol99ukmDA(22426), CTDbl(w / 1000), Characteristic)
        AddCharacteristic(ol99ukmDA(22436), CTDbl(h / 1000), Characteristic)

        Dim lha01free As String
        ' Several candidate parameter names are passed for this one entry.
        lha01free = GetElemParameterString(curEle, New String() {ol99ukmDA(22446), ol99ukmDA(22454), ol99ukmDA(22462), ol99ukmDA(22472), ol99ukmDA(22480)})
        AddCharacteristic(ol99ukmDA(22490), lha01free, Characteristic)


        Dim lha13free As String
        lha13free = GetElemParameterString(curEle, New String() {ol99ukmDA(22526), ol99ukmDA(22534), ol99ukmDA(22546), ol99ukmDA(22554)})
        AddCharacteristic(ol99ukmDA(22564), lha13free, Characteristic)

        Dim DSty0006 As String = GetElemParameterString(curEle, ol99ukmDA(22598))
        AddCharacteristic(ol99ukmDA(22598), DSty0006, Characteristic)
        Dim mark0001 As String = GetElemParameterString(curEle, ol99ukmDA(4556))
        AddCharacteristic(ol99ukmDA(4556), mark0001, Characteristic)
        ' These entries are added with empty values.
        Dim DSty0026 As String = ""
        AddCharacteristic(ol99ukmDA(22606), DSty0026, Characteristic)

        Dim Tlha16free As String = ""
        AddCharacteristic(ol99ukmDA(22658), Tlha16free, Characteristic)

        Dim Tlha17free As String = ""
        AddCharacteristic(ol99ukmDA(22686), Tlha17free, Characteristic)

        Dim Tlha18free As String = ""
        AddCharacteristic(ol99ukmDA(22714), Tlha18free, Characteristic)

        ''添加批注信息
        AddCharacteristic(ol99ukmDA(22342), "", Characteristic)
        ''批注
        AddAnnotation(curEle, Characteristic)
        ' Only names that match one of the branches below produce a result; any other name from
        ' GetClassnameCount is skipped.
        For Each Wd As String In Rply
            Result = New CalcResult
            Result.characteristic = Characteristic
            Result.remark = GetRemark(curEle, curValue.cptClass, Wd)

            ResultTest = New Collection


            ' Area example: w 1300, h 2100, F1 0.1, F2 0.05 and multiplier 2 give
            ' (1.3+0.1)*2*(2.1+0.05) = 6.02; with multiplier 1 the result is 1.4*2.15 = 3.01.
            If Wd = ol99ukmDA(22734) Or Wd = ol99ukmDA(22746) Then

                If FSty0038Value = 1 Then
                    Result.formula = ol99ukmDA(22802) & CTDbl(w / 1000) & ol99ukmDA(4908) & CTDbl(F1) & ol99ukmDA(22818) & CTDbl(h / 1000) & ol99ukmDA(4908) & CTDbl(F2) & ol99ukmDA(5344)
                    Result.result = (w / 1000 + F1) * (h / 1000 + F2)
                Else
                    Result.formula = ol99ukmDA(22802) & CTDbl(w / 1000) & ol99ukmDA(4908) & CTDbl(F1) & ol99ukmDA(22838) & CTDbl(FSty0038Value) & ol99ukmDA(22858) & CTDbl(h / 1000) & ol99ukmDA(4908) & CTDbl(F2) & ol99ukmDA(5344)
                    Result.result = (w / 1000 + F1) * FSty0038Value * (h / 1000 + F2)
                End If

                Call GetDedectionsCheckContent(curEle, ResultTest, MemoryProperDataClass.CurType, Wd, Result)


                ' Results are keyed by item name, so a name that appears twice in Rply makes
                ' Collection.Add throw.
                RetB.Add(Result, Wd)
            ElseIf Wd = ol99ukmDA(22758) Or Wd = ol99ukmDA(22770) Then
                If FSty0038Value = 1 Then
                    Result.formula = ol99ukmDA(22876) & CTDbl(w / 1000) & ol99ukmDA(4908) & CTDbl(F1)
                    Result.result = (w / 1000 + F1)
                Else
                    Result.formula = ol99ukmDA(22802) & CTDbl(w / 1000) & ol99ukmDA(4908) & CTDbl(F1) & ol99ukmDA(22838) & CTDbl(FSty0038Value)
                    Result.result = (w / 1000 + F1) * FSty0038Value
                End If


                Call GetDedectionsCheckContent(curEle, ResultTest, MemoryProperDataClass.CurType, Wd, Result)


                RetB.Add(Result, Wd)
            ElseIf Wd = ol99ukmDA(22782) Then

                Result.formula = ol99ukmDA(22876) & CTDbl(w / 1000) & ol99ukmDA(4908) & CTDbl(F3)
                Result.result = (w / 1000 + F3)


                Call GetDedectionsCheckContent(curEle, ResultTest, MemoryProperDataClass.CurType, Wd, Result)


                RetB.Add(Result, Wd)
            ElseIf Wd = ol99ukmDA(22794) Then

                ' This item counts the element once.
                Result.formula = 1
                Result.result = 1


                Call GetDedectionsCheckContent(curEle, ResultTest, MemoryProperDataClass.CurType, Wd, Result)

                RetB.Add(Result, Wd)
            End If
        Next

        ' The results go through GetItemResult for ZDYDE and then ZDYQD, then GetQDResult with
        ' RetB as both arguments, then GetEnterpriseResult.
        GetItemResult(RetB, Mode.ZDYDE)
        GetItemResult(RetB, Mode.ZDYQD)

        GetQDResult(RetB, RetB)
        GetEnterpriseResult(RetB)
    End Sub


    ''' <summary>
    ''' Instance parameters take precedence over type parameters; if neither holds PName the
    ''' function returns Nothing.
    ''' </summary>
    Public Shared Function GetElemParameter(elem As Element, PName As String) As Parameter
        Dim result As Parameter

        result = RevitVersionClass.GetElemParameter(elem, PName)

        If result Is Nothing Then
            Dim elemType As Element = PubModule.m_doc.GetElement(elem.GetTypeId)
            result = RevitVersionClass.GetElemParameter(elemType, PName)
        End If
        Return result
    End Function

End Class
