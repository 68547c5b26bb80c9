' Works out which storey a Revit element belongs to, and reads related project settings and
' installation heights. The Init routines collect every Level and build two structures. One is
' mAllLevelSortDic, which groups raw levels by their unscaled elevation. The other is
' mLevelDBModelList, built by LevelSort: one LevelDBModel per distinct rounded elevation, numbered
' outward from a chosen first level. GetLevelId uses the first structure to find a level from an
' element's location. GetLevelDBModel then maps that level, or an instance origin, onto the
' second. Both structures must be built before any per-element query, because the lookups assume
' they are filled and non-empty.
Imports Autodesk.Revit.DB.Mechanical
Imports AZExtendProperty
Imports RaldaZa.Az3D.Base
Partial Public Class BaseProperty
	''' <summary>
	''' 获得所有的标高
	''' </summary>
	''' <param name="doc"></param>
	Private Sub InitAllLevelSortDic(ByVal doc As Autodesk.Revit.DB.Document)
		' The guard makes this a one-time build; AnewInitAllLevelSortDic sets the field to Nothing
		' to force a rebuild.
		If (mAllLevelSortDic Is Nothing) Then
			mAllLevelSortDic = New SortedDictionary(Of Double, IList(Of Autodesk.Revit.DB.Level))
			Dim levelCollect As New Autodesk.Revit.DB.FilteredElementCollector(doc)
			levelCollect.OfClass(GetType(Autodesk.Revit.DB.Level))
			' Levels are ordered by elevation, and levels at the same elevation by descending Id.
			' LevelSort keeps this order, so it decides which level names each merged storey.
			mLevelList = levelCollect.ToElements().Select(Function(ele) TryCast(ele, Autodesk.Revit.DB.Level)).OrderBy(Function(ele) ele.Elevation).ThenByDescending(Function(ele) ele.Id.IntegerValue).ToList()
			Dim levParaId As Autodesk.Revit.DB.Level = Nothing
			' The first-level elevation comes from GetTJLevelById. If that leaves levParaId as
			' Nothing, the first level passing IsEngineeringFirstLevel is used instead.
			Dim firstLevelElevation As Double = GetTJLevelById(doc, levParaId)
			If levParaId Is Nothing Then
				levParaId = mLevelList.FirstOrDefault(AddressOf IsEngineeringFirstLevel)
				If levParaId IsNot Nothing Then
					firstLevelElevation = Math.Round(levParaId.Elevation * _millimeterFactor, 3)
				End If
			End If
			LevelSort(firstLevelElevation, GetEngineeringPropertiesSelectLevelIdList(doc))
			' Keys here are raw Level.Elevation values, not the scaled and rounded values used by
			' LevelSort. Only levels at exactly equal elevations share a key.
			For Each lev As Autodesk.Revit.DB.Level In levelCollect.ToElements()
				If mAllLevelSortDic.ContainsKey(lev.Elevation) Then
					mAllLevelSortDic(lev.Elevation).Add(lev)
				Else
					Dim levelList As New List(Of Autodesk.Revit.DB.Level)
					levelList.Add(lev)
					mAllLevelSortDic.Add(lev.Elevation, levelList)
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' 重新获得所有的标高
	''' </summary>
	''' <param name="firstLevelId">第一标高Id</param>
	Public Sub AnewInitAllLevelSortDic(ByVal firstLevelId As Autodesk.Revit.DB.ElementId)
		' Does nothing until mDoc is set. The dictionary is emptied and released so the guard in
		' InitAllLevelSortDic rebuilds it using the supplied first level.
		If mDoc IsNot Nothing Then
			If mAllLevelSortDic IsNot Nothing Then
				mAllLevelSortDic.Clear()
			End If
			mAllLevelSortDic = Nothing
			InitAllLevelSortDic(mDoc, firstLevelId)
		End If
	End Sub
	''' <summary>
	''' 获得所有的标高
	''' </summary>
	''' <param name="doc"></param>
	Private Sub InitAllLevelSortDic(ByVal doc As Autodesk.Revit.DB.Document, ByVal firstLevelId As Autodesk.Revit.DB.ElementId)
		If (mAllLevelSortDic Is Nothing) Then
			mAllLevelSortDic = New SortedDictionary(Of Double, IList(Of Autodesk.Revit.DB.Level))
			Dim levelCollect As New Autodesk.Revit.DB.FilteredElementCollector(doc)
			levelCollect.OfClass(GetType(Autodesk.Revit.DB.Level))
			mLevelList = levelCollect.ToElements().Select(Function(ele) TryCast(ele, Autodesk.Revit.DB.Level)).OrderBy(Function(ele) ele.Elevation).ThenByDescending(Function(ele) ele.Id.IntegerValue).ToList()
			Dim firstLevelElevation As Double = 0.0
			' The first-level elevation is chosen in order of precedence: an explicit firstLevelId
			' overrides the level matched by IsEngineeringFirstLevelMatch. If neither applies it
			' stays 0.0, so levels at or above elevation zero get positive numbers.
			Dim levParaId As Autodesk.Revit.DB.Level = mLevelList.FirstOrDefault(AddressOf IsEngineeringFirstLevelMatch)
			If levParaId IsNot Nothing Then
				firstLevelElevation = Math.Round(levParaId.Elevation * _millimeterFactor, 3)
			End If
			If firstLevelId IsNot Nothing Then
				Dim levEle As Autodesk.Revit.DB.Element = doc.GetElement(firstLevelId)
				If levEle IsNot Nothing Then
					Dim levx As Autodesk.Revit.DB.Level = levEle
					firstLevelElevation = Math.Round(levx.Elevation * _millimeterFactor, 3)
				End If

			End If


			LevelSort(firstLevelElevation, GetEngineeringPropertiesSelectLevelIdList(doc))
			For Each lev As Autodesk.Revit.DB.Level In levelCollect.ToElements()
				If mAllLevelSortDic.ContainsKey(lev.Elevation) Then
					mAllLevelSortDic(lev.Elevation).Add(lev)
				Else
					Dim levelList As New List(Of Autodesk.Revit.DB.Level)
					levelList.Add(lev)
					mAllLevelSortDic.Add(lev.Elevation, levelList)
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' 获得楼层信息
	''' </summary>
	''' <returns></returns>
	Public Function GetLevelListInfo() As List(Of LevelDBModel)
		Return mLevelDBModelList
	End Function

	''' <summary>
	''' Builds one LevelDBModel per distinct rounded elevation (scaled by _millimeterFactor, 3
	''' decimals) and sets its top and story height. It then renumbers the models relative to
	''' mFirstElevation, and the result replaces mLevelDBModelList. If levelIdList is Nothing or
	''' empty, every level is used.
	''' </summary>
	Private Sub LevelSort(Optional mFirstElevation As Double = 0.0, Optional levelIdList As List(Of Integer) = Nothing)
		Dim levelDBList As New List(Of LevelDBModel)
		Dim mLevelDBModel As LevelDBModel = Nothing
		Dim mLevelElevation = 0.0
		Dim levList2 = mLevelList
		If levelIdList IsNot Nothing AndAlso levelIdList.Count > 0 Then
			' The ordering is stable, so levels at the same elevation keep the descending-Id order
			' from mLevelList.
			levList2 = mLevelList.Where(Function(lev) levelIdList.Contains(lev.Id.IntegerValue)).OrderBy(Function(lev) lev.Elevation).ToList()
		End If
		Dim fisrtNumber = 0
		Dim dNumber As Integer = levList2.Count - 1
		For fisrtNumber = 0 To dNumber
			Dim mLevel = levList2(fisrtNumber)
			mLevelElevation = Math.Round(mLevel.Elevation * _millimeterFactor, 3)
			' A level whose rounded elevation is already present joins that model's LevelIdList.
			' The model keeps the name and BottomElevationLevelId of the first level that created
			' it.
			mLevelDBModel = levelDBList.FirstOrDefault(Function(mmLevel) mmLevel.BottomElevation = mLevelElevation)
			If mLevelDBModel IsNot Nothing Then
				mLevelDBModel.LevelIdList.Add(mLevel.Id)
			Else
				mLevelDBModel = New LevelDBModel()
				mLevelDBModel.Number = fisrtNumber
				mLevelDBModel.SortId = mLevelDBModel.Number
				mLevelDBModel.LevelName = mLevel.Name
				mLevelDBModel.LevelIdList.Add(mLevel.Id)
				mLevelDBModel.BottomElevation = Math.Round(mLevel.Elevation * _millimeterFactor, 3)
				mLevelDBModel.BottomElevationLevelId = mLevel.Id.IntegerValue
				Dim mBottom As Double = mLevelDBModel.BottomElevation
				' The top is the next level that is strictly higher. The highest storey finds none
				' and keeps its default TopElevation and StoryHeight.
				Dim mNextLevel = levList2.Skip(fisrtNumber + 1).FirstOrDefault(Function(nl) Math.Round(nl.Elevation * _millimeterFactor, 3) > mBottom)
				If mNextLevel IsNot Nothing Then
					mLevelDBModel.TopElevation = Math.Round(mNextLevel.Elevation * _millimeterFactor, 3)
					mLevelDBModel.StoryHeight = Math.Abs(mLevelDBModel.BottomElevation - mLevelDBModel.TopElevation)
				End If
				levelDBList.Add(mLevelDBModel)
			End If
		Next
		fisrtNumber = 0
		' Storeys at or above the first elevation are numbered 1, 2, 3 upward, and storeys below
		' it -1, -2 downward, so no storey gets 0. Example: bottoms -3000, 0, 3000, 6000 with a
		' first elevation of 0 become -1, 1, 2, 3.
		For Each lev As LevelDBModel In levelDBList.Where(Function(ml) ml.BottomElevation >= mFirstElevation).OrderBy(Function(ml) ml.BottomElevation)
			fisrtNumber += 1
			lev.Number = fisrtNumber
		Next
		fisrtNumber = 0
		For Each lev As LevelDBModel In levelDBList.Where(Function(ml) ml.BottomElevation < mFirstElevation).OrderByDescending(Function(ml) ml.BottomElevation)
			fisrtNumber -= 1
			lev.Number = fisrtNumber
		Next
		mLevelDBModelList = levelDBList
	End Sub
	''' <summary>
	''' 根据族实例构件 获取 其底部标高id
	''' </summary>
	''' <param name="elem">族实例</param>
	''' <returns>标高id</returns>
	Private Function GetLevelId(ByVal elem As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.ElementId
		' Both locals start as Nothing, so the OrElse short-circuits and the location search below
		' always runs.
		Dim mLevelIdParameter As Autodesk.Revit.DB.Parameter = Nothing
		Dim mLevelId As Autodesk.Revit.DB.ElementId = Nothing
		If mLevelIdParameter Is Nothing OrElse mLevelId.IntegerValue = -1 Then
			Dim mIns As Autodesk.Revit.DB.XYZ = Nothing
			If TypeOf (elem.Location) Is Autodesk.Revit.DB.LocationCurve Then
				Dim mCurve = (TryCast(elem.Location, Autodesk.Revit.DB.LocationCurve)).Curve
				' Evaluate with normalized=True at 0.5 gives the midpoint of a curve-based
				' element.
				mIns = mCurve.Evaluate(0.5, True)
			ElseIf TypeOf (elem.Location) Is Autodesk.Revit.DB.LocationPoint Then
				mIns = (TryCast(elem.Location, Autodesk.Revit.DB.LocationPoint)).Point
			End If
			If mIns IsNot Nothing Then
				' Needs mAllLevelSortDic built and non-empty, because Min and Max throw on an
				' empty key set. Below the lowest level the lowest is used, and above the highest
				' the highest is used. Otherwise the result is an exact match or the nearest level
				' strictly below the point. The first level stored for the chosen elevation is
				' returned. Elements with neither a point nor a curve location return Nothing.
				Dim mAllLevelElevationList As Double = mAllLevelSortDic.Keys.Min()
				Dim mAllLevelElevationList2 As Double = mAllLevelSortDic.Keys.Max()
				If mAllLevelElevationList > mIns.Z Then
					mLevelId = mAllLevelSortDic(mAllLevelElevationList)(0).Id
				ElseIf mAllLevelElevationList2 < mIns.Z Then
					mLevelId = mAllLevelSortDic(mAllLevelElevationList2)(0).Id

				Else
					If mAllLevelSortDic.ContainsKey(mIns.Z) Then
						mLevelId = mAllLevelSortDic(mIns.Z)(0).Id
					Else
						Dim mHasLen = mAllLevelSortDic.Keys.Any(Function(mLevKeyElevation) mLevKeyElevation < mIns.Z)
						If mHasLen Then
							Dim mBottomElevation As Double = mAllLevelSortDic.Keys.Where(Function(mLevKeyElevation) mLevKeyElevation < mIns.Z).Max()
							mLevelId = mAllLevelSortDic(mBottomElevation)(0).Id
						Else
							mLevelId = mAllLevelSortDic(mAllLevelElevationList)(0).Id
						End If
					End If
				End If
			End If

		End If
		Return mLevelId
	End Function


	''' <summary>
	''' 获取族实例构件连接件的管径
	''' </summary>
	''' <param name="ele">族实例</param>
	''' <returns>管径</returns>
	Private Function GetConnectorDN(ByVal ele As Autodesk.Revit.DB.Element) As Integer
		' Each connector overwrites the result, so the diameter of the last connector iterated is
		' returned. Any exception, such as a non-family-instance or a missing MEP model, returns
		' whatever value was reached, or 0 if none.
		Dim result As Integer = 0
		Dim pipeFitting As Autodesk.Revit.DB.FamilyInstance = TryCast(ele, Autodesk.Revit.DB.FamilyInstance)
		Try
			Dim mConnectorIt As Autodesk.Revit.DB.ConnectorSetIterator = pipeFitting.MEPModel.ConnectorManager.Connectors.ForwardIterator()
			While mConnectorIt.MoveNext()

				Dim pipeConnection As Autodesk.Revit.DB.Connector = TryCast(mConnectorIt.Current, Autodesk.Revit.DB.Connector)

				result = CInt(pipeConnection.Radius * _millimeterFactor * 2)
			End While
		Catch ex As Exception

		End Try
		Return result
	End Function
	''' <summary>
	''' 获取族实例构件的第一个连接件
	''' </summary>
	''' <param name="ele">族实例</param>
	''' <returns>连接件</returns>
	Private Function GetConnector(ByVal ele As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.Connector
		Dim result As Autodesk.Revit.DB.Connector = Nothing
		Dim pipeFitting As Autodesk.Revit.DB.FamilyInstance = TryCast(ele, Autodesk.Revit.DB.FamilyInstance)
		' Unlike GetConnectorDN there is no exception handling, so the element must be a family
		' instance with an MEP model and connector manager.
		Dim mConnectorIt As Autodesk.Revit.DB.ConnectorSetIterator = pipeFitting.MEPModel.ConnectorManager.Connectors.ForwardIterator()
		While mConnectorIt.MoveNext()
			result = TryCast(mConnectorIt.Current, Autodesk.Revit.DB.Connector)
			If result IsNot Nothing Then
				Exit While
			End If
		End While
		Return result
	End Function
	Private Function GetElementLevel(ByVal elem As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.Level
		Dim mLevelId As Autodesk.Revit.DB.ElementId = GetLevelId(elem)
		Return TryCast(mDoc.GetElement(mLevelId), Autodesk.Revit.DB.Level)
	End Function

	Private Function GetLevelDBModel(ByVal elem As Autodesk.Revit.DB.Element) As LevelDBModel
		Dim mLevelId As Autodesk.Revit.DB.ElementId = GetLevelId(elem)
		Dim mElevation As Double = 0.0
		Dim maxTaolLevelDB As LevelDBModel = Nothing
		Dim minTaolLevelDB As LevelDBModel = Nothing
		Dim mResultElementLevelDB As LevelDBModel = Nothing
		' The highest and lowest storey numbers are used to clamp elements that lie beyond the
		' outermost storeys. Expects mLevelDBModelList to be non-empty, because Max and Min throw
		' otherwise.
		Dim mMaxNumber = mLevelDBModelList.Max(Function(mlev) mlev.Number)
		Dim mMinNumber = mLevelDBModelList.Min(Function(mlev) mlev.Number)
		If mLevelId Is Nothing Then
			If TypeOf elem Is Autodesk.Revit.DB.FabricationPart Then
				Dim mFabrPart As Autodesk.Revit.DB.FabricationPart = CType(elem, Autodesk.Revit.DB.FabricationPart)
				If mFabrPart.Origin IsNot Nothing Then
					' This rounds to whole units, while BottomElevation keeps 3 decimals, so
					' comparisons can differ by up to half a unit.
					mElevation = Math.Round(mFabrPart.Origin.Z * _millimeterFactor)
					' maxTaolLevelDB is the top storey, and only when the element is at or above
					' its bottom. minTaolLevelDB is the bottom storey, and only when the element
					' is below it. Example: storeys -1 at -3000 through 3 at 6000, with an element
					' at 7000, give storey 3.
					maxTaolLevelDB = mLevelDBModelList.FirstOrDefault(Function(mlev) mlev.Number = mMaxNumber AndAlso mlev.BottomElevation <= mElevation)
					minTaolLevelDB = mLevelDBModelList.FirstOrDefault(Function(mlev) mlev.Number = mMinNumber AndAlso mlev.BottomElevation > mElevation)
				End If
			ElseIf TypeOf elem Is Autodesk.Revit.DB.Instance Then

				Dim mFabrPart As Autodesk.Revit.DB.Instance = CType(elem, Autodesk.Revit.DB.Instance)
				mElevation = Math.Round(mFabrPart.GetTransform().Origin.Z * _millimeterFactor)
				maxTaolLevelDB = mLevelDBModelList.FirstOrDefault(Function(mlev) mlev.Number = mMaxNumber AndAlso mlev.BottomElevation <= mElevation)
				minTaolLevelDB = mLevelDBModelList.FirstOrDefault(Function(mlev) mlev.Number = mMinNumber AndAlso mlev.BottomElevation > mElevation)
			Else
				' Elements that are neither fabrication parts nor instances, and have no located
				' level, fall back to the lowest-numbered storey.
				Return mLevelDBModelList.First(Function(mlevelDBMModel) mlevelDBMModel.Number = mMinNumber)
			End If
		Else
			Dim mLevel As Autodesk.Revit.DB.Level = TryCast(mDoc.GetElement(mLevelId), Autodesk.Revit.DB.Level)
			If mLevel Is Nothing OrElse mLevel.Id.IntegerValue = -1 Then

				Return mLevelDBModelList.First(Function(mlevelDBMModel) mlevelDBMModel.Number = mMinNumber)
			End If
			mElevation = Math.Round(mLevel.Elevation * _millimeterFactor)
			maxTaolLevelDB = mLevelDBModelList.FirstOrDefault(Function(mlev) mlev.Number = mMaxNumber AndAlso mlev.BottomElevation <= mElevation)
			minTaolLevelDB = mLevelDBModelList.FirstOrDefault(Function(mlev) mlev.Number = mMinNumber AndAlso mlev.BottomElevation > mElevation)
		End If
		If maxTaolLevelDB IsNot Nothing Then
			mResultElementLevelDB = maxTaolLevelDB
		ElseIf minTaolLevelDB IsNot Nothing Then
			mResultElementLevelDB = minTaolLevelDB
		Else
			' In the normal case the storey whose bottom/top span contains the elevation is
			' chosen. If no span matches, for example because rounding lands on a gap, the storey
			' listing the level id is used.
			mResultElementLevelDB = mLevelDBModelList.FirstOrDefault(Function(mlev) mlev.BottomElevation <= mElevation AndAlso mlev.TopElevation > mElevation)
			If mResultElementLevelDB Is Nothing Then
				mResultElementLevelDB = mLevelDBModelList.FirstOrDefault(Function(mlev) mlev.LevelIdList.Contains(mLevelId))
			End If
		End If
		Return mResultElementLevelDB
	End Function
	''' <summary>
	''' 根据族实例构件 获取 其底部标高编号
	''' </summary>
	''' <param name="elem">族实例</param>
	''' <returns>标高编号</returns>
	Public Function GetElementLevelNumber(ByVal elem As Autodesk.Revit.DB.Element) As Integer
		' -99 is returned when no storey model is found.
		Dim mNumber As Integer = -99
		Dim mElementLevelDB = GetLevelDBModel(elem)
		If mElementLevelDB IsNot Nothing Then
			mNumber = mElementLevelDB.Number
		End If

		Return mNumber
	End Function

	''' <summary>
	''' 获取构件的底部标高
	''' </summary>
	''' <param name="elem"></param>
	''' <returns></returns>
	Public Function GetElementBottomElevationLevel(ByVal elem As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.Level

		Dim mElementLevelDB = GetLevelDBModel(elem)
		If mElementLevelDB Is Nothing Then Return Nothing
		' The storey's BottomElevationLevelId is resolved, which is the first level merged into
		' that storey, not necessarily the level the element was located on.
		Dim mBottomElevationLevelId = New Autodesk.Revit.DB.ElementId(mElementLevelDB.BottomElevationLevelId)
		Return TryCast(mDoc.GetElement(mBottomElevationLevelId), Autodesk.Revit.DB.Level)

	End Function


	''' <summary>
	''' 根据族实例构件 获取 其 楼层号/标高编号/底部标高
	''' </summary>
	''' <param name="elem">族实例</param>
	''' <returns>CptLevelInfo 数据模型</returns>
	Public Function GetCptLevelInfoModel(ByVal elem As Autodesk.Revit.DB.Element) As CptLevelInfo

		' The level name and storey number are stored property values read from the element. Only
		' the level object is computed from geometry.
		Dim mLevelName As String = mPropertyOperate.GetPropertyValue(elem, ConstLevelName)
		Dim mStoreyNumber As String = mPropertyOperate.GetPropertyValue(elem, ConstStoreyNumberName)
		Dim mLevelObj As Autodesk.Revit.DB.Level = GetElementBottomElevationLevel(elem)

		Return New CptLevelInfo(mLevelName, mStoreyNumber, mLevelObj)

	End Function


	Private Function GetEngineeringPropertiesSelectLevelIdList(ByVal doc As Autodesk.Revit.DB.Document) As List(Of Integer)
		Dim result As List(Of Integer) = Nothing
		' The value is a comma-separated list of integer element ids. CInt throws on a non-numeric
		' entry, and ids that no longer resolve in the document are dropped. An empty property
		' returns Nothing, which makes LevelSort use all levels.
		Dim eleLevelId = GetEngineeringPropertiesValue(EmbedBodyAttrName)
		If Not String.IsNullOrEmpty(eleLevelId) Then
			result = New List(Of Integer)()
			Dim mNames() As String = eleLevelId.Split(","c)
			Dim mName As String
			For Each mName In mNames
				If Not String.IsNullOrEmpty(mName) Then
					Dim levEle As Autodesk.Revit.DB.Element = doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(mName)))
					If levEle IsNot Nothing Then
						result.Add(CInt(mName))
					End If
				End If
			Next
		End If
		Return result
	End Function

	Private Function GetEngineeringPropertiesFirstLevelId() As Integer
		Dim result As Integer = 0
		Dim eleLevelId = GetEngineeringPropertiesValue(EngYmdkActorName)
		' Returns 0 when the property is absent or empty. A non-numeric value throws in CInt.
		If Not String.IsNullOrEmpty(eleLevelId) Then
			result = CInt(eleLevelId)
		End If
		Return result
	End Function
	Private Function GetEngineeringPropertiesValue(ByVal attrName As String) As String
		Dim result As String = ""
		' The dictionary is rebuilt from the model on every call; nothing is cached.
		Dim mParamNameAndValueDic = GetEngineeringPropertiesKeyValue()
		If mParamNameAndValueDic.ContainsKey(attrName) Then
			result = mParamNameAndValueDic.Item(attrName)
		End If
		Return result
	End Function

	Private Function GetEngineeringPropertiesKeyValue() As Dictionary(Of String, String)
		Dim paramNameAndValueDic As New Dictionary(Of String, String)

		Dim mEngPropEleList As List(Of Autodesk.Revit.DB.Element) = mPropertyOperate.GetElementType(EnginerProjectsName)

		Dim mEleEngProp As Autodesk.Revit.DB.Element = Nothing
		' Only the first element of the project-settings type is read. The parameter names come
		' from the matching XML type entry, and a duplicate name there would make Dictionary.Add
		' throw. With no such element the dictionary is empty, and every lookup yields "".
		If mEngPropEleList.Count <> 0 Then
			mEleEngProp = mEngPropEleList(0)
			Dim mParamType = mXmlCptyTypeModel.ParamTypeList.FirstOrDefault(Function(ptype) ptype.Name = EnginerProjectsName)
			For Each mParamPro As ParamProperty In mParamType.ParamPropertyList
				paramNameAndValueDic.Add(mParamPro.Name, mPropertyOperate.GetPropertyValue(mEleEngProp, mParamPro.Name))
			Next
		End If

		Return paramNameAndValueDic
	End Function
	''' <summary>
	''' 获取安装参数
	''' </summary>
	''' <param name="elem">构件的ELement</param>
	''' <param name="insParType">安装参数类型</param>
	''' <returns>安装参数值</returns>
	Public Function GetInstallationParameter(ByVal elem As Autodesk.Revit.DB.Element, ByVal insParType As InstallationParameterType) As Double
		Dim mIns As Autodesk.Revit.DB.XYZ = Nothing
		Dim mInsParValue As Double = 0.0
		Dim mCurve As Autodesk.Revit.DB.Curve = Nothing
		If TypeOf (elem.Location) Is Autodesk.Revit.DB.LocationCurve Then
			mCurve = (TryCast(elem.Location, Autodesk.Revit.DB.LocationCurve)).Curve
			mIns = mCurve.Evaluate(0.5, True)
		ElseIf TypeOf (elem.Location) Is Autodesk.Revit.DB.LocationPoint Then
			mIns = (TryCast(elem.Location, Autodesk.Revit.DB.LocationPoint)).Point
		End If
		Dim mBottomElevation = 0.0
		' Heights are measured from the elevation of the storey's bottom level. Elements with no
		' storey measure from 0.
		Dim mLevel As Autodesk.Revit.DB.Level = GetElementBottomElevationLevel(elem)
		If mLevel IsNot Nothing Then
			mBottomElevation = mLevel.Elevation
		End If
		If mIns IsNot Nothing Then
			Select Case insParType
				' Height cases give a scaled difference from the bottom level. Example: a midpoint
				' Z of 1.5 over a level at 0.5 gives 1.0 × _millimeterFactor. Elevation cases give
				' the absolute scaled Z divided by 1000. Start and end cases need a curve
				' location, so point-based elements get 0. Elements with no location return 0 for
				' every type.
				Case InstallationParameterType.安装高度
					mInsParValue = (mIns.Z - mBottomElevation) * _millimeterFactor
				Case InstallationParameterType.起点高度
					If mCurve IsNot Nothing Then
						mInsParValue = (mCurve.GetEndPoint(0).Z - mBottomElevation) * _millimeterFactor
					End If
				Case InstallationParameterType.终点高度
					If mCurve IsNot Nothing Then
						mInsParValue = (mCurve.GetEndPoint(1).Z - mBottomElevation) * _millimeterFactor
					End If
				Case InstallationParameterType.安装标高
					mInsParValue = (mIns.Z * _millimeterFactor) / 1000
				Case InstallationParameterType.起点标高
					If mCurve IsNot Nothing Then
						mInsParValue = mCurve.GetEndPoint(0).Z * _millimeterFactor / 1000
					End If
				Case InstallationParameterType.终点标高
					If mCurve IsNot Nothing Then
						mInsParValue = (mCurve.GetEndPoint(1).Z * _millimeterFactor) / 1000
					End If
			End Select
		End If
		' The value is rounded to m_ToFixed decimal places.
		Return Math.Round(mInsParValue, m_ToFixed)
	End Function
End Class
