' Computes volume and area quantities for the current pole element and stores them as CalcResult
' entries in two keyed collections, one for the main rule set and one for the QD rule set. CalcZM
' first unions the element's fine-detail solids and reads the hd, kl and zm method settings in
' main and QD form. It then builds one shared characteristic string from the element, its TQD
' data, its type's model and its height. Each class name from GetClassnameCount is sent through a
' Select Case to CalcZMVol, CalcZMArea or CalcZMCGArea. When isQDDERule is set, the two
' collections are then passed on through GetItemResult, GetQDResult and GetEnterpriseResult, in
' that order.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib
Imports Func
Imports LockClass
Imports RevitLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    Private Sub CalcZM()
        ' Every calculation below works on this one unioned solid, so overlapping pieces of the
        ' element are measured once rather than per solid.
        Dim solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        Dim hdMeth = GetMethodValue(LangSelector.GetString("hdMeth"))
        Dim klMeth = GetMethodValue(LangSelector.GetString("klMeth"))
        Dim hdMethQD = GetMethodQDValue(LangSelector.GetString("hdMeth"))
        Dim klMethQD = GetMethodQDValue(LangSelector.GetString("klMeth"))
        ' isKG and isKGQD are true only when the main or QD kl method mode is exactly the literal
        ' "空格". They are passed to CalcZMCGArea, and the zmCGLMArea case compares them to decide
        ' whether one calculation can serve both rule sets.
        Dim isKG As Boolean = False
        If klMeth.mode = "空格" Then
            isKG = True
        End If
        Dim isKGQD As Boolean = False
        If klMethQD.mode = "空格" Then
            isKGQD = True
        End If
        Dim zmMeth = GetMethodValue(LangSelector.GetString("zmMeth"))
        Dim zmMethQD = GetMethodQDValue(LangSelector.GetString("zmMeth"))
        ' These start at -1 and empty before GetTQD runs. The values it yields feed isMS,
        ' AddTQDCharacteristic here, and AddTQDRemark in the zmVol case.
        Dim bzj As Integer = -1
        Dim bh As Integer = -1
        Dim gg As String = String.Empty
        Dim dj As String = ""
        GetTQD(curEle, LangSelector.GetString("tqd"), bzj, bh, gg, dj)
        Dim isMS = Me.IsMs(gg)

        Dim cptClasses = GetClassnameCount(MemoryProperDataClass.CurType)
        ' rstCol holds the main results and rstCol1 the QD results, both keyed by the item name.
        ' Collection.Add raises an error on a repeated key, so the names returned by
        ' GetClassnameCount must be distinct.
        Dim rstCol As New Collection
        Dim rstCol1 As New Collection
        Dim proTypeName = MemoryProperDataClass.CurType

        ' comnstr is built once, before the loop, and every CalcResult copies it as its
        ' characteristic, so all items of this element share the same text.
        Dim comnstr = ""

        AddCharacteristic(curEle, comnstr)
        AddTQDCharacteristic(bzj, bh, isMS, dj, comnstr)
        Dim modelCo = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), LangSelector.GetString("model"), m_doc)
        AddCharacteristic(LangSelector.GetString("model"), modelCo, comnstr)
        ' The height goes into the characteristic divided by 1000; for example a zcHeight of 3600
        ' is written as 3.6.
        AddCharacteristic(LangSelector.GetString("hd"), CTDbl(zcHeight / 1000), comnstr)
        AddAnnotation(curEle, comnstr)

        ' An item that matches none of the cases adds nothing to either collection, so it is
        ' missing from both result sets.
        For Each item As String In cptClasses
            Dim rst1 As New CalcResult With {.characteristic = comnstr, .remark = GetRemark(curEle, curValue.cptClass, item)}
            ' rst1_QD starts with the same characteristic and remark as rst1. It is filled and
            ' stored only when the QD side needs its own calculation.
            Dim rst1_QD As New CalcResult With {.characteristic = comnstr, .remark = GetRemark(curEle, curValue.cptClass, item)}

            Select Case item
                Case LangSelector.GetString("zmVol")
                    ' Only the zmVol item gets the TQD remark. The other items keep just the
                    ' remark from GetRemark.
                    AddTQDRemark(bzj, bh, isMS, dj, rst1, rst1_QD)
                    If isQDDERule Then
                        Dim hdRule As ArrayList = Nothing
                        Dim hdRuleQD As ArrayList = Nothing
                        ' If GetUserDefineRule returns True and the main and QD heights are equal,
                        ' one result is computed. That same rst1 object then goes into both
                        ' collections, and Continue For skips the separate QD calculation.
                        ' Otherwise CalcZMVol runs twice, with zcHeight and zcHeightQD, each with
                        ' its own rule list.
                        If GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD) Then
                            If zcHeight = zcHeightQD Then
                                CalcZMVol(solid, False, zcHeight, hdRule, item, rst1)
                                rstCol.Add(rst1, item)
                                rstCol1.Add(rst1, item)
                                Continue For
                            End If
                        End If
                        CalcZMVol(solid, False, zcHeight, hdRule, item, rst1)
                        CalcZMVol(solid, False, zcHeightQD, hdRuleQD, item, rst1_QD)
                        rstCol.Add(rst1, item)
                        rstCol1.Add(rst1_QD, item)
                    Else
                        Dim hdRule As ArrayList = Nothing
                        Dim hdRuleQD As ArrayList = Nothing
                        ' Without isQDDERule only the main rule list is used, but rst1 is still
                        ' added to rstCol1 so both collections stay keyed the same way.
                        GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD)

                        CalcZMVol(solid, False, zcHeight, hdRule, item, rst1)
                        rstCol.Add(rst1, item)
                        rstCol1.Add(rst1, item)
                    End If

                ' Same flow as zmVol: CalcZMVol is called with False, and no TQD remark is added.
                Case LangSelector.GetString("zmDKVol")
                    If isQDDERule Then
                        Dim hdRule As ArrayList = Nothing
                        Dim hdRuleQD As ArrayList = Nothing
                        If GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD) Then
                            If zcHeight = zcHeightQD Then
                                CalcZMVol(solid, False, zcHeight, hdRule, item, rst1)
                                rstCol.Add(rst1, item)
                                rstCol1.Add(rst1, item)
                                Continue For
                            End If
                        End If
                        CalcZMVol(solid, False, zcHeight, hdRule, item, rst1)
                        CalcZMVol(solid, False, zcHeightQD, hdRuleQD, item, rst1_QD)
                        rstCol.Add(rst1, item)
                        rstCol1.Add(rst1_QD, item)
                    Else
                        Dim hdRule As ArrayList = Nothing
                        Dim hdRuleQD As ArrayList = Nothing
                        GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD)

                        CalcZMVol(solid, False, zcHeight, hdRule, item, rst1)
                        rstCol.Add(rst1, item)
                        rstCol1.Add(rst1, item)
                    End If

                Case LangSelector.GetString("zmZMVol")
                    ' This item is produced only when zcHeight is above CGCondition, and the flag
                    ' passed to CalcZMVol is True. At or below that height no entry is added to
                    ' either collection.
                    If zcHeight > CGCondition Then
                        If isQDDERule Then
                            Dim hdRule As ArrayList = Nothing
                            Dim hdRuleQD As ArrayList = Nothing
                            If GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD) Then
                                If zcHeight = zcHeightQD Then
                                    CalcZMVol(solid, True, zcHeight, hdRule, item, rst1)
                                    rstCol.Add(rst1, item)
                                    rstCol1.Add(rst1, item)
                                    Continue For
                                End If
                            End If
                            CalcZMVol(solid, True, zcHeight, hdRule, item, rst1)
                            CalcZMVol(solid, True, zcHeightQD, hdRuleQD, item, rst1_QD)
                            rstCol.Add(rst1, item)
                            rstCol1.Add(rst1_QD, item)
                        Else
                            Dim hdRule As ArrayList = Nothing
                            Dim hdRuleQD As ArrayList = Nothing
                            GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD)

                            CalcZMVol(solid, True, zcHeight, hdRule, item, rst1)
                            rstCol.Add(rst1, item)
                            rstCol1.Add(rst1, item)

                        End If
                    End If
                ' Same flow as zmVol, but the quantity is an area from CalcZMArea, which takes no
                ' Boolean flag.
                Case LangSelector.GetString("zmZMVol1")
                    If isQDDERule Then
                        Dim hdRule As ArrayList = Nothing
                        Dim hdRuleQD As ArrayList = Nothing
                        If GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD) Then
                            If zcHeight = zcHeightQD Then
                                CalcZMArea(solid, zcHeight, hdRule, item, rst1)
                                rstCol.Add(rst1, item)
                                rstCol1.Add(rst1, item)
                                Continue For
                            End If
                        End If
                        CalcZMArea(solid, zcHeight, hdRule, item, rst1)
                        CalcZMArea(solid, zcHeightQD, hdRuleQD, item, rst1_QD)
                        rstCol.Add(rst1, item)
                        rstCol1.Add(rst1_QD, item)
                    Else
                        Dim hdRule As ArrayList = Nothing
                        Dim hdRuleQD As ArrayList = Nothing
                        GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD)

                        CalcZMArea(solid, zcHeight, hdRule, item, rst1)
                        rstCol.Add(rst1, item)
                        rstCol1.Add(rst1, item)

                    End If
                Case LangSelector.GetString("zmCGLMArea")
                    ' Like zmZMVol, this item exists only when zcHeight exceeds CGCondition. It
                    ' uses CalcZMCGArea, which also takes the kl, zm and hd settings and comnstr.
                    If zcHeight > CGCondition Then
                        If isQDDERule Then
                            Dim hdRule As ArrayList = Nothing
                            Dim hdRuleQD As ArrayList = Nothing
                            If GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD) Then
                                ' One calculation can serve both rule sets only if the height, the
                                ' kl mode, the hd mode and the isKG flag all match between the
                                ' main and QD settings. For example, equal heights with different
                                ' hd modes still lead to two separate calculations.
                                If zcHeight = zcHeightQD AndAlso
                                   klMeth.mode = klMethQD.mode AndAlso
                                   hdMeth.mode = hdMethQD.mode AndAlso
                                   isKG = isKGQD Then
                                    ' When the kl mode equals the localized "diff" string,
                                    ' CalcZMCGArea is skipped. rst1 is still added, carrying only
                                    ' its characteristic and remark.
                                    If klMeth.mode <> LangSelector.GetString("diff") Then
                                        CalcZMCGArea(solid, zcHeight, hdRule, isKG, zmMeth.mode, hdMeth.mode, item, rst1,
                             comnstr)
                                    End If
                                    rstCol.Add(rst1, item)
                                    rstCol1.Add(rst1, item)
                                    Continue For
                                End If
                            End If
                            If klMeth.mode <> LangSelector.GetString("diff") Then
                                CalcZMCGArea(solid, zcHeight, hdRule, isKG, zmMeth.mode, hdMeth.mode, item, rst1,
                             comnstr)
                            End If
                            ' The QD result is checked against the QD kl mode on its own, so one
                            ' side may be calculated while the other stays empty.
                            If klMethQD.mode <> LangSelector.GetString("diff") Then
                                CalcZMCGArea(solid, zcHeightQD, hdRuleQD, isKGQD, zmMethQD.mode, hdMethQD.mode,
                                             item, rst1_QD, comnstr)
                            End If
                            rstCol.Add(rst1, item)
                            rstCol1.Add(rst1_QD, item)
                        Else
                            Dim hdRule As ArrayList = Nothing
                            Dim hdRuleQD As ArrayList = Nothing
                            GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD)
                            If klMeth.mode <> LangSelector.GetString("diff") AndAlso zcHeight > CGCondition Then
                                CalcZMCGArea(
                                    solid, zcHeight, hdRule, isKG, zmMeth.mode, hdMeth.mode, item, rst1, comnstr)
                            End If
                            rstCol.Add(rst1, item)
                            rstCol1.Add(rst1, item)
                        End If

                    End If
                Case LangSelector.GetString("zmLMArea")
                    If isQDDERule Then
                        Dim hdRule As ArrayList = Nothing
                        Dim hdRuleQD As ArrayList = Nothing
                        ' This case folds the rule check and the height check into one condition
                        ' with AndAlso, so no Continue For is needed. When both hold, the same
                        ' rst1 goes into both collections. Otherwise main and QD areas are
                        ' computed separately.
                        If GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD) AndAlso zcHeight = zcHeightQD Then
                            CalcZMArea(solid, zcHeight, hdRule, item, rst1)
                            rstCol.Add(rst1, item)
                            rstCol1.Add(rst1, item)
                        Else
                            CalcZMArea(solid, zcHeight, hdRule, item, rst1)
                            CalcZMArea(solid, zcHeightQD, hdRuleQD, item, rst1_QD)
                            rstCol.Add(rst1, item)
                            rstCol1.Add(rst1_QD, item)
                        End If
                    Else
                        Dim hdRule As ArrayList = Nothing
                        Dim hdRuleQD As ArrayList = Nothing
                        GetUserDefineRule(proTypeName, item, hdRule, hdRuleQD)
                        CalcZMArea(solid, zcHeight, hdRule, item, rst1)
                        rstCol.Add(rst1, item)
                        rstCol1.Add(rst1, item)
                    End If

            End Select
        Next


        ' The follow-up steps run only with the QD rule set. rstCol is resolved in ZDYDE mode and
        ' rstCol1 in ZDYQD mode before GetQDResult takes both collections, and GetEnterpriseResult
        ' finally works on rstCol1 alone. Without isQDDERule the collections are filled but not
        ' passed on here.
        If isQDDERule Then
            GetItemResult(rstCol, BaseGraphy.Mode.ZDYDE)
            GetItemResult(rstCol1, BaseGraphy.Mode.ZDYQD)

            GetQDResult(rstCol, rstCol1)
            GetEnterpriseResult(rstCol1)
        End If
    End Sub


End Class
