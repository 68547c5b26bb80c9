' Builds count results for one Revit element from calculation rules, as a subclass of
' LineBaseFamily. RulesParameterIncorporeity always counts the element as 1. RulesParameter1 lets
' the project's TuyereCalculation setting decide the count. Under the 设置阻力 setting the count
' depends on whether some IndependentTag in m_doc points at the element, and on a built-in
' parameter value. Each result is a SingleRealityModel whose Formula comes from
' ReturnsSingleFormula with CtpName and the count.
Imports Autodesk.Revit.DB

Imports RaldaZa.Az3D.Base
Imports RevitLib
Imports RevitLib.RevitVersionClass
Imports AZCommInit

''' <summary>
''' 风口
''' </summary>
''' <remarks></remarks>
Friend Class FKComponent
	Inherits LineBaseFamily

#Region "构造函数"

	Public Sub New(elem As Element, prop As BaseProperty)
		MyBase.New(elem, prop)
	End Sub

	Public Sub New(elem As Element, prop As BaseProperty, propertyDic As Dictionary(Of String, String))
		MyBase.New(elem, prop, propertyDic)
	End Sub

	''' <summary>
	''' 没有类型名称
	''' </summary>
	''' <remarks></remarks>
	Friend Sub New(elemId As String, prop As BaseProperty, propertyDic As Dictionary(Of String, String), resultValue As Double)
		MyBase.New(elemId, prop, propertyDic, resultValue)
	End Sub

#End Region

	'设置公式
	Friend Overrides Function RulesParameterIncorporeity(rList As List(Of CalcuRulesModel), pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)

		' Only rules whose specialty name equals ProfessionalTypes and whose component name equals
		' CtpType are used.
		Dim tmpRList = (From x In rList Where x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList

		Dim tmpPList = (From x In pList Where x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList

		Dim TechnologyTypeStr As String = String.Empty

		Dim UnitResult As SingleRealityModel

		Dim CorporeityModelList = New List(Of SingleRealityModel)

		For Each tmpRuModel As CalcuRulesModel In tmpRList

			Select Case tmpRuModel.CalcuItem
				Case CalcuItemEnum.个数

					' The Any check keeps at most one 个数 result in the list, even when several
					' matching count rules exist.
					If Not (From x In CorporeityModelList Where x.ComputeItemName = CalcuItemEnum.个数).Any Then

						UnitResult = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.个数, PropertyDic, IsIncorporeity, 0)

						UnitResult.Formula = ReturnsSingleFormula(CtpName, 1, False)

						CorporeityModelList.Add(UnitResult)

					End If

			End Select

		Next

		Return CorporeityModelList

	End Function

	'有公式

	Friend Overrides Function RulesParameter1(rList As List(Of CalcuRulesModel), pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)

		' Unlike RulesParameterIncorporeity, the rules are not filtered here and results are not
		' deduplicated, so every 个数 rule adds its own result.
		Dim tmpRList = rList

		Dim tmpPList = pList

		Dim TechnologyTypeStr As String = String.Empty

		Dim UnitResult As SingleRealityModel

		Dim CorporeityModelList = New List(Of SingleRealityModel)

		For Each tmpRuModel As CalcuRulesModel In tmpRList

			Select Case tmpRuModel.CalcuItem

				Case CalcuItemEnum.个数
					'按形状计算，设置项目信息--风管计算这个地方设置的不一致，分弯头、三通、四通、变径、风口设置  按设备、箱体设置  按风管接头方式
					'风管使用的公式将内置参数存入，在这里需要计算是否内置参数的值，然后设置
					Dim tmpsq As RaldaZa.Az3D.Base.AzData.ProjectDocument3D = AZCommInit.CommInit.ProjectDocment3DManager

					'6.1.项目信息---风管计算---风管份中 包括 ：  分弯头、三通、四通、变径、风口
					Select Case tmpsq.ProjectInfo.TuyereCalculation
						' Only under this setting does the count depend on tags; every other
						' setting falls to Case Else and counts 1.
						Case PubString.设置阻力
							'检查 标记列表
							Dim itt As List(Of Element) = (New FilteredElementCollector(m_doc).OfClass(GetType(IndependentTag))).ToElements.ToList
							Dim isFind As Boolean = False
							For Each it As IndependentTag In itt
								' Matches on the integer value of the tagged local element id and
								' stops at the first tag that refers to the current element.
								If RevitVersionClass.TaggedLoaclElementid(it).IntegerValue = CurrElement.Id.IntegerValue Then
									'被标记
									isFind = True
									Exit For
								End If
							Next
							If isFind Then
								' Of all parameters named packageCountName, the first one in the
								' PG_IFC group supplies the count; if none is found the count
								' stays 0. For example, a value of 3 gives
								' ReturnsSingleFormula(CtpName, 3, False).
								Dim allCou As List(Of Parameter) = (CurrElement.GetParameters(packageCountName)).ToList
								'检查 内置参数 的数值
								Dim cou As Integer = 0
								For Each pa As Parameter In allCou
									If pa.Definition.ParameterGroup = BuiltInParameterGroup.PG_IFC Then
										'这是内置参数
										cou = pa.AsInteger
										Exit For
									End If
								Next
								UnitResult = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.个数, PropertyDic, IsIncorporeity, 0)
								'查找定义公式
								UnitResult.Formula = ReturnsSingleFormula(CtpName, cou, False)
								CorporeityModelList.Add(UnitResult)
							Else
								'无 标记  返回 0 
								UnitResult = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.个数, PropertyDic, IsIncorporeity, 0)
								'查找定义公式
								UnitResult.Formula = ReturnsSingleFormula(CtpName, 0, False)
								CorporeityModelList.Add(UnitResult)
							End If
						Case Else
							UnitResult = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.个数, PropertyDic, IsIncorporeity, 0)
							'查找定义公式
							UnitResult.Formula = ReturnsSingleFormula(CtpName, 1, False)
							CorporeityModelList.Add(UnitResult)
					End Select

			End Select

		Next

		' The list is empty when no rule has the 个数 calculation item.
		Return CorporeityModelList

	End Function

End Class
