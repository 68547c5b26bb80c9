' Runs quantity-rule calculations over Revit elements and shows, saves or returns the resulting
' BillQuotaRules records. Both constructors bind a property model, a project document manager and
' a RevitLinkDocument, and point the shared property operator at that document, so later element
' lookups read it. CalcSingleCPT calculates one element and shows the result in a form.
' CalcAllCPT_4_6 clears the stored rules of the chosen component types on the chosen floors,
' calculates every element of those types on those floors, and saves the results to the database
' in batches. CalcAreaCPT_4_6 calculates a given element list and returns the rules without saving
' them; both batch methods stop early when the progress window is closed and log failing elements
' instead of aborting.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.Az3D.Base.AzDataEnum
Imports RaldaZa.Az3D.Base.Enums
Imports RaldaZa.Az3D.Base.EnumExtend
Imports RaldaZa.Az3D.Base.ElteNexEnumExtend

Public Class CommonCalculate
    Public calcResult As New Collection
    Public DirLevelFloorNumber As New Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Property model handed to every ComputingComponent and used to read each element's level
    ''' number; ChangeBaseProperty can replace it after construction.
    ''' </summary>
    Dim mPropertyModel As AZPropertyOperation.BaseProperty = Nothing
    Dim mProjectManager3D As ProjectDocument3D
    ''' <summary>
    ''' Document being calculated. CalcAllCPT_4_6 passes the whole object to ComputingComponent and
    ''' uses its IndividualName and IsLinkType when clearing stored rules, while CalcAreaCPT_4_6
    ''' passes only its Doc.
    ''' </summary>
    Dim mRevitLinkDocument As RevitLinkDocument

    Public Sub New(ByVal doc As Document)
        mPropertyModel = AZCommInit.CommInit.BaseProperty
        mProjectManager3D = AZCommInit.CommInit.ProjectDocment3DManager
        ' Wraps a plain host document as a non-link entry, so the batch methods handle host and
        ' linked documents through the same type.
        mRevitLinkDocument = New RevitLinkDocument With {.Doc = doc, .PathName = doc.PathName, .IsLinkType = False}
        ' Element lookups in CalcAllCPT_4_6 go through this shared operator, so it must point at
        ' the same document the calculations use.
        AZCommInit.CommInit.PropertyOperate.ChangeDocument(doc)
    End Sub
    Public Sub New(ByVal bPro As AZPropertyOperation.BaseProperty, ByVal proManage As ProjectDocument3D, ByVal relinDoc As RevitLinkDocument)
        mPropertyModel = bPro
        mProjectManager3D = proManage
        mRevitLinkDocument = relinDoc
        ' Same switch as the other constructor, using the document inside the link entry.
        AZCommInit.CommInit.PropertyOperate.ChangeDocument(relinDoc.Doc)
    End Sub


    ''' <summary>
    ''' 切换属性模型（后期每计算一个新项目时应调用此方法）
    ''' </summary>
    Public Sub ChangeBaseProperty(ByVal proModel As AZPropertyOperation.BaseProperty)
        ' Only the property model changes; the project manager, the document and the operator's
        ' current document stay as the constructor set them.
        mPropertyModel = proModel
    End Sub

#Region "土建部分定额规则计算4.0"
    '显示土建部分单个构件计算结果
    Public Sub CalcSingleCPT(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elemList As List(Of Element))
        ' An empty selection shows a message and returns before any calculation starts.
        If elemList.Count = 0 Then
            TaskDialog.Show(GetText(1040), GetText(4512))
            Exit Sub
        End If

        ' Built on the document argument, not on the document given to the constructor.
        Dim addCP As New ComputingComponent(mPropertyModel, mProjectManager3D, doc)

        ' Only the first element is calculated, and any further selected elements are ignored;
        ' accessories are always included here.
        Dim listCP As List(Of BillQuotaRules) = addCP.CalcElem4_6(elemList(0), Nothing, True)
        Dim shaowForm As New AZSingleElemCalcFrm
        shaowForm.Init(elemList(0), listCP)
        shaowForm.Show(New PeltaTia.WindowsHandler)
    End Sub

    ''' <summary>
    ''' 所有构件所有规则计算
    ''' </summary>
    ''' <param name="numberList">所选层编号集合</param>
    ''' <param name="cptTypeList">所选专业构件集合</param>
    ''' <param name="isOfficial">是否正式计算</param>
    ''' <param name="isCalecAccessories">是否计算配件</param>
    Public Sub CalcAllCPT_4_6(ByVal numberList As List(Of Integer), ByVal cptTypeList As List(Of CPTSpecialityTypeList),
                         Optional isOfficial As Boolean = True, Optional isCalecAccessories As Boolean = True)
        ' Without at least one floor and one component group the method returns before the
        ' progress window opens and before any stored rules are removed.
        If numberList.Count = 0 OrElse cptTypeList.Count = 0 Then Exit Sub
        '添加清除已经计算过的定额规则
        '------------------------------
        Dim cRules As New List(Of BillQuotaRules)
        Dim dicNeedUpdate As New Dictionary(Of Integer, Dictionary(Of String, String))
        Dim elemList As IList(Of Element) = New List(Of Element)
        Dim number As Integer = 0


        Dim cpt As New ComputingComponent(mPropertyModel, mProjectManager3D, mRevitLinkDocument)


        ' Progress step per component type, with one extra slot kept for the final save. Example:
        ' groups with 3 and 1 types give 100 / (4 + 1) = 20 per type, so the bar reaches 80 after
        ' the last type and 100 after the save.
        Dim nextFlag As Double = 100 / (cptTypeList.Sum(Function(x) x.TypeNameList.Count) + 1)

        Dim currPos As Double = 0
        Dim currCptPos As Double = 0
        Dim currComputePos As Double = 0
        Dim isEndCal As Boolean = False
        Dim saveMaxPtID As Integer = 1
        Dim dogress As New FormProgress()
        dogress.StartProgress(GetText(8866))
        Dim numberSumList As New List(Of Integer)
        Dim cptIdList As New List(Of Integer)
        Dim specialitySumList As New List(Of String)

        ' Stored rules for every selected type on the chosen floors are removed before any type is
        ' calculated. A run cancelled part-way therefore leaves the types it never reached with no
        ' rules.
        For Each cptTypeItem As CPTSpecialityTypeList In cptTypeList
            For Each cpTypeItem As String In cptTypeItem.TypeNameList
                mProjectManager3D.RemoveBillQuotaRulesSingle(cptTypeItem.Speciality, cpTypeItem, numberList, mRevitLinkDocument.IndividualName, mRevitLinkDocument.IsLinkType, False, AZCommInit.CommInit.AzXmlConfig3D.ProjectType)
            Next
        Next


        Dim cptNameList As New List(Of String)
        Dim specialityList As New List(Of String)
        Dim tmpCRules As List(Of BillQuotaRules) = New List(Of BillQuotaRules)
        Dim tmpPDist As Dictionary(Of Integer, IDictionary(Of String, String)) = New Dictionary(Of Integer, IDictionary(Of String, String))
        Dim revitCalc As New SortedDictionary(Of String, String)
        ' Collects each property key that contains a given text, with no duplicates and in sorted
        ' order. It is cleared for each type and, when the property model captures Revit data,
        ' saved for that type once its elements are done.
        Dim revitDel As Action(Of String) = Sub(key As String)
                                                If key.Contains(GetText(43798)) AndAlso Not revitCalc.ContainsKey(key) Then revitCalc.Add(key, key)
                                            End Sub
        For Each cText As CPTSpecialityTypeList In cptTypeList
            ' Holds only the current group's speciality, which is passed to each element
            ' calculation.
            specialitySumList.Clear()
            specialitySumList.Add(cText.Speciality)
            If dogress.IsClos Then
                Exit For
            End If

            For Each cpTypeText As String In cText.TypeNameList
                If dogress.IsClos Then Exit For

                revitCalc.Clear()

                ' Moves the overall bar forward before work on the type begins.
                currPos += nextFlag
                dogress.SetProgress(String.Format(GetText(8892), cText.Speciality, cpTypeText), currPos)
                specialityList.Clear()
                cptNameList.Clear()
                tmpCRules.Clear()


                ' For types where IsAddPXCptTypeArry is true, the rule filter also takes two extra
                ' specialities and one extra component name, so rules stored under those also
                ' apply to this type.
                If cpt.IsAddPXCptTypeArry(cpTypeText) Then
                    specialityList.Add(GetText(7052))
                    specialityList.Add(GetText(7060))
                    cptNameList.Add(GetText(7068))

                    If Not specialityList.Any(Function(x) x = cText.Speciality) Then
                        specialityList.Add(cText.Speciality)
                    End If
                Else
                    specialityList.Add(cText.Speciality)
                End If

                cptNameList.Add(cpTypeText)

                ' Each of the six lists below keeps only the entries whose speciality and
                ' component name both appear in the lists just built. They are filtered once per
                ' type and reused for every element of that type.
                Dim billRulesData = mProjectManager3D.CalcuRulesParametersData
                Dim billCalcuRulesModelList As List(Of CalcuRulesModel) = billRulesData.BillRulesData.Where(Function(x) specialityList.Contains(x.SpecialtyData.Name) AndAlso cptNameList.Contains(x.CptName)).ToList
                Dim billCalculationParametersList As List(Of CalculationParametersModel) = billRulesData.BillCalculationParametersData.Where(Function(x) specialityList.Contains(x.SpecialtyData.Name) AndAlso cptNameList.Contains(x.CptName)).ToList
                Dim billCalculationProjectOutputList As List(Of CalculationProjectOutputModel) = billRulesData.BillCalculationProjectOutputData.Where(Function(x) specialityList.Contains(x.SpecialtyData.Name) AndAlso cptNameList.Contains(x.CptName)).ToList
                Dim quotaCalcuRulesModelList As List(Of CalcuRulesModel) = billRulesData.QuotaRulesData.Where(Function(x) specialityList.Contains(x.SpecialtyData.Name) AndAlso cptNameList.Contains(x.CptName)).ToList
                Dim quotaCalculationParametersList As List(Of CalculationParametersModel) = billRulesData.QuotaCalculationParametersData.Where(Function(x) specialityList.Contains(x.SpecialtyData.Name) AndAlso cptNameList.Contains(x.CptName)).ToList
                Dim quotaCalculationProjectOutputList As List(Of CalculationProjectOutputModel) = billRulesData.QuotaCalculationProjectOutputData.Where(Function(x) specialityList.Contains(x.SpecialtyData.Name) AndAlso cptNameList.Contains(x.CptName)).ToList


                ' Chooses the family calculation delegate. Some type names map to a shared family
                ' name, most map to their own name, and a long list falls back to one common
                ' family; a type matching no case leaves it Nothing.
                Dim calcAction As ComputingComponent.FuncDelegate = Nothing
                Select Case cpTypeText
                    Case GetText(7212), GetText(7224), GetText(7234), GetText(7244), GetText(7256)
                        calcAction = cpt.GetFamilyFuncDelegate(GetText(7102))
                    Case GetText(7132)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7068), GetText(7266), GetText(7278)
                        calcAction = cpt.GetFamilyFuncDelegate(GetText(7068))
                    Case GetText(7026), GetText(7034)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7144), GetText(7290)
                        calcAction = cpt.GetFamilyFuncDelegate(GetText(7144))
                    Case GetText(7152)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7166)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7174)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7182)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7190)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7102)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7112)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7122)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7092)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7084)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7042)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case GetText(7204)
                        calcAction = cpt.GetFamilyFuncDelegate(cpTypeText)
                    Case Else
                        If {GetText(7302), GetText(7310), GetText(7320), GetText(7332), GetText(7340), GetText(7348), GetText(7356), GetText(7366), GetText(6478), GetText(7378), GetText(7388), GetText(7400), GetText(7410), GetText(7420), GetText(7432), GetText(7446), GetText(7460), GetText(7480), GetText(7488), GetText(7498), GetText(7508), GetText(7518), GetText(7528), GetText(7536), GetText(7544), GetText(7554), GetText(7564), GetText(7574), GetText(7582), GetText(7590), GetText(7600), GetText(7610), GetText(6982), GetText(7620), GetText(7632), GetText(7644), GetText(7656), GetText(7670), GetText(7678), GetText(7686), GetText(7694), GetText(7704), GetText(7714), GetText(7726), GetText(7738), GetText(7750), GetText(7762), GetText(7776), GetText(7786), GetText(7798), GetText(7808), GetText(7820), GetText(7828), GetText(7838), GetText(7850)}.Contains(cpTypeText) Then
                            calcAction = cpt.GetFamilyFuncDelegate(GetText(7076))
                        End If
                End Select

                ' A type with no delegate is skipped before its elements are fetched, but its
                ' stored rules were already removed above.
                If calcAction Is Nothing Then Continue For
                elemList = AZCommInit.CommInit.PropertyOperate.GetElementListWhereByTypeName(cText.Speciality, cpTypeText)
                ' Per-element step of the inner bar. For example, 4 elements give 25 each, and the
                ' bar reaches 100 at the last element.
                Dim nextCPtPos As Double = 100 / elemList.Count
                ' Counts elements since the last batch save; it restarts for each type.
                Dim layerBagnum As Integer = 1
                currCptPos = 0
                For Each elem As Element In elemList
                    If dogress.IsClos Then Exit For
                    currCptPos += nextCPtPos
                    dogress.SetProgressCPT(String.Format(GetText(8928), cpTypeText, elem.Name, elem.Id.IntegerValue.ToString), CInt(currCptPos))
                    ' Records every visited element id, including elements on floors outside the
                    ' selection.
                    numberSumList.Add(elem.Id.IntegerValue)
                    Try
                        number = mPropertyModel.GetElementLevelNumber(elem)
                        '只计算当前楼层
                        If Not numberList.Contains(number) Then Continue For
                        For Each c As BillQuotaRules In cpt.CalcElemRuleParamte(calcAction, elem, specialitySumList, billCalcuRulesModelList, billCalculationParametersList, billCalculationProjectOutputList, quotaCalcuRulesModelList, quotaCalculationParametersList, quotaCalculationProjectOutputList, isCalecAccessories)
                            ' Skips empty results and results whose marker property holds the
                            ' excluded value.
                            If c Is Nothing OrElse c.PropertyDic.Count = 0 Then Continue For

                            If c IsNot Nothing AndAlso c.PropertyDic.ContainsKey(GetText(5726)) AndAlso c.PropertyDic.Item(GetText(5726)) = GetText(8986) Then Continue For

                            For Each dic As KeyValuePair(Of String, String) In c.PropertyDic
                                revitDel(dic.Key)

                            Next

                            '***修改为两条记录关联到一个属性******'
                            If Not mProjectManager3D.CptPropertyDic.ContainsKey(c.PropertyId) Then
                                mProjectManager3D.AddCptProperty(c.PropertyId, c.PropertyDic)
                                If Not tmpPDist.ContainsKey(c.PropertyId) Then tmpPDist.Add(c.PropertyId, c.PropertyDic)
                            End If

                            ' Every kept rule is added or updated in memory and queued for the
                            ' next database batch.
                            mProjectManager3D.AddOrUpdateBillQuotaRules(c)
                            tmpCRules.Add(c)

                        Next
                        cptIdList.Add(elem.Id.IntegerValue)
                        ' A trial run ends once sucCount passes 1999. The element that triggers
                        ' the limit is calculated but does not advance the batch counter or
                        ' sucCount, and its pending batch is still saved below.
                        If Not isOfficial Then
                            If sucCount > 1999 Then
                                isEndCal = True
                                Exit For
                            End If
                        End If

                        ' Flushes queued rules and properties to the database. Because the counter
                        ' starts at 1, drops to 0 on a flush and is then incremented, a flush
                        ' follows every 1000th element of a type; for example, elements 1000 and
                        ' 2000 each trigger one.
                        If layerBagnum >= 1000 Then
                            mProjectManager3D.SaveCptBillQuotaRuesAndPropertyByDataBase(tmpCRules, tmpPDist)
                            tmpCRules.Clear()
                            tmpPDist.Clear()
                            layerBagnum = 0
                        End If
                        layerBagnum += 1
                        sucCount += 1
                    Catch ex As Exception
                        ' A failing element's id is appended to errInfoLog, followed by a
                        ' separator text, and the element is kept in errElemList before the loop
                        ' moves on. Rules added to the project manager for that element before the
                        ' failure stay there.
                        Dim elementId As Integer = elem.Id.IntegerValue
                        If String.IsNullOrEmpty(errInfoLog) Then
                            errInfoLog = elementId & GetText(3168)
                        Else
                            errInfoLog = errInfoLog & elementId & GetText(3168)
                        End If
                        errElemList.Add(elem)
                        Continue For
                    End Try
                Next
                If mPropertyModel.IsCaptureRevit Then
                    ' Saves the sorted key set collected for this type under its speciality and
                    ' type name.
                    mProjectManager3D.SaveRevit_report_character(cText.Speciality, cpTypeText, revitCalc.ToDictionary(Function(x) x.Key, Function(x) x.Value))
                End If

                ' Saves the last partial batch of this type, so nothing stays queued when the loop
                ' moves to the next type.
                If tmpCRules.Count > 0 Then
                    mProjectManager3D.SaveCptBillQuotaRuesAndPropertyByDataBase(tmpCRules, tmpPDist)
                    tmpCRules.Clear()
                    tmpPDist.Clear()
                End If

                ' Leaves the loop over the current group's types once the trial limit has been
                ' hit.
                If isEndCal Then
                    Exit For
                End If
                '---------------------------------
            Next
        Next
        ' Runs once after all groups, or after cancellation, to save the in-memory XML data and
        ' every component property to the database.
        dogress.SetProgress(String.Format(GetText(8992)), currPos)
        mProjectManager3D.SaveXmlDataToDb()
        mProjectManager3D.SaveAllCptPropertyByDataBase(False)

        ' Uses the slot reserved by nextFlag; when no type was skipped by cancellation, the bar
        ' ends at 100.
        currPos += nextFlag
        dogress.SetProgress(String.Format(GetText(9018)), currPos)
        dogress.EndProgress()
        dogress.GetEndTime()
    End Sub

#End Region


    ''' <summary>
    ''' Calculates each given element with CalcElem4_6 and returns the kept rules keyed by PKKey.
    ''' Unlike CalcAllCPT_4_6, it applies no floor filter and clears or saves nothing.
    ''' </summary>
    Public Function CalcAreaCPT_4_6(ByVal elemList As List(Of Element), Optional isOfficial As Boolean = True, Optional isCalecAccessories As Boolean = True) As Dictionary(Of String, BillQuotaRules)
        Dim retn As New Dictionary(Of String, BillQuotaRules)
        ' An empty list returns an empty dictionary before the progress window opens.
        If elemList.Count = 0 Then Return retn
        Dim dicNeedUpdate As New Dictionary(Of Integer, Dictionary(Of String, String))
        Dim cpt As New ComputingComponent(mPropertyModel, mProjectManager3D, mRevitLinkDocument.Doc)

        ' The overall bar is set to full at once, and only the per-element bar moves.
        Dim currAllPos As Double = 100
        Dim currPropPos As Double = 0
        Dim currCptPos As Double = 0
        Dim isEndCal As Boolean = False
        Dim numberIdList As New List(Of Integer)
        Dim cptIdList As New List(Of Integer)
        Dim sumNumber As Integer = 0
        Dim cptResultList As New List(Of Proj_AllCalc_Result)
        Dim dogress As New FormProgress()
        Try
            dogress.StartProgress(GetText(8866))
            dogress.SetProgress(String.Format(GetText(9038)), currAllPos)
            ' Per-element step of the inner bar; for example, 5 elements move it by 20 each.
            Dim nextCptFlag As Double = 100 / elemList.Count
            For Each elem As Element In elemList
                If dogress.IsClos Then Exit For
                currCptPos += nextCptFlag
                dogress.SetProgressCPT(GetText(9072) & elem.Name & GetText(9098) & elem.Id.IntegerValue.ToString & GetText(9104), CInt(currCptPos))
                numberIdList.Add(elem.Id.IntegerValue)
                Try
                    ' Counts attempted elements, including those that later fail.
                    sumNumber += 1

                    For Each c As BillQuotaRules In cpt.CalcElem4_6(elem, Nothing, isCalecAccessories)
                        If c Is Nothing OrElse c.PropertyDic.Count = 0 Then Continue For

                        If c IsNot Nothing AndAlso c.PropertyDic.ContainsKey(GetText(5726)) AndAlso c.PropertyDic.Item(GetText(5726)) = GetText(8986) Then Continue For

                        ' When two rules share a PKKey, the first one is kept and later ones are
                        ' dropped.
                        If Not retn.ContainsKey(c.PKKey) Then retn.Add(c.PKKey, c)

                    Next
                    cptIdList.Add(elem.Id.IntegerValue)
                    ' Same trial limit as CalcAllCPT_4_6; here it only leaves the element loop,
                    ' and the rules already collected are still returned.
                    If Not isOfficial Then
                        If sucCount > 1999 Then
                            isEndCal = True
                            Exit For
                        End If
                    End If

                    sucCount += 1
                Catch ex As Exception
                    ' Failures are logged the same way as in CalcAllCPT_4_6, and the loop
                    ' continues, so the returned dictionary holds the rules of the elements that
                    ' succeeded.
                    Dim elementId As Integer = elem.Id.IntegerValue
                    If String.IsNullOrEmpty(errInfoLog) Then
                        errInfoLog = elementId & GetText(3168)
                    Else
                        errInfoLog = errInfoLog & elementId & GetText(3168)
                    End If
                    errElemList.Add(elem)
                    Continue For
                End Try
            Next

            dogress.SetProgress(String.Format(GetText(9018)), currAllPos)
        Finally
            dogress.EndProgress()
        End Try
        Return retn
    End Function
End Class
