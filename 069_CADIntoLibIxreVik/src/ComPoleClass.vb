' Collects CAD texts and polyline or arc outlines fed in by the base class, builds pole records
' from them through PoleChangeClass, then drops the poles whose size breaks the configured limits.
' AnalyseZF files texts into bzTextList and polylines or arcs into bzLineList, while AnalyseZL
' files polylines or arcs into GraphyObjList. ComPole runs for the whole drawing through Changle,
' with no point, or for one spot through PickPointChange. It clears earlier results, runs the
' builder, and in whole-drawing mode reports leftover texts as name errors. DeletePoleByArea then
' removes out-of-range poles into the failure list, so InitData and SetCol must be called before
' ComPole to take effect.
Imports System.Collections.Generic
Imports Autodesk.Revit.DB
Imports CadLib
Imports CADIntoLibIxreVik.CADChangeBase
Imports RebarChange
Imports GraphicsMathLib
Imports RevitCXConversionLib

''' <summary>
'''     重力墩归集
''' </summary>
Public Class ComPoleClass
	Inherits CADChangeBase
	Private bzTextList As New List(Of TextObjectBlock)
	Private bzLineList As New List(Of GraphicsBlock)
	Private GraphyObjList As New List(Of GraphicsBlock)
	Private keys As New List(Of String)
	''' <summary>
	''' Failure records shared with the caller; SetCol swaps in the caller's own list object, so
	''' records added here show up there.
	''' </summary>
	Private mReFailList As New List(Of InspectClass)
	''' <summary>
	''' 存放重力墩数据
	''' </summary>
	''' <remarks></remarks>
	Private polesDataList As New List(Of pole)

	''' <summary>
	''' Area limits are scaled by 1,000,000 before comparison and perimeter limits are not;
	''' periOrArea must be "area" or "peri", and any other value turns filtering off.
	''' </summary>
	Private maxArea As Double
	Private minArea As Double
	Private minPeri As Double
	Private maxPeri As Double
	Private periOrArea As String
	Public IsChange As Boolean = False
	Public defName As String = ""
	''' <summary>
	'''     设置检查失败的列表
	''' </summary>
	''' <param name="mReFailList"></param>
	''' <param name="keys"></param>
	''' <remarks></remarks>
	Public Sub SetCol(ByRef mReFailList As List(Of InspectClass), ByVal keys As List(Of String))
		' Keeps the caller's list object itself, not a copy, and ComPole clears it at the start of
		' every run.
		Me.mReFailList = mReFailList
		Me.keys = keys
	End Sub

	''' <summary>
	'''     初始化数据
	''' </summary>
	''' <param name="maxArea"></param>
	''' <param name="minArea"></param>
	''' <remarks></remarks>
	Public Sub InitData(ByVal maxArea As Double, ByVal minArea As Double, ByVal minPeri As Double, ByVal maxPeri As Double, ByVal periOrArea As String,
						Optional ByVal pischange As Boolean = False, Optional ByVal pDfNma As String = "")
		Me.maxArea = maxArea
		Me.minArea = minArea
		Me.minPeri = minPeri
		Me.maxPeri = maxPeri
		Me.periOrArea = periOrArea
		IsChange = pischange
		defName = pDfNma
	End Sub

	''' <summary>
	'''     判定符合条件的柱子
	''' </summary>
	''' <param name="pickPoint"></param>
	''' <remarks></remarks>
	Public Sub ComPole(ByVal pickPoint As XYZ)
		' Each run starts from empty results, so the lists returned by GetPoleData and passed to
		' SetCol are emptied here too.
		polesDataList.Clear()
		mReFailList?.Clear()
		Dim ptDbl As PointDouble
		' With no pick point, ptDbl keeps its default value and the builder receives that.
		If pickPoint IsNot Nothing Then ptDbl = TransformGraphy.XYToPointDouble(pickPoint)
		Dim polesChange As New PoleChangeClass
		polesChange.Init(bzTextList, bzLineList, GraphyObjList, keys, IsChange, defName)
		polesChange.ComPole(ptDbl, polesDataList)
		' The builder's text list replaces ours; in whole-drawing mode every text it still holds
		' is reported below as a name error.
		bzTextList = polesChange.bzTextList

		' Name errors are recorded only when no point was picked and a failure list is present.
		If pickPoint Is Nothing AndAlso bzTextList.Count > 0 AndAlso mReFailList IsNot Nothing Then
			For Each item As TextObjectBlock In bzTextList
				Dim reFailObj As New InspectClass
				reFailObj.ErrList.Add(IssueEnum.NameErr)
				reFailObj.TextObj = item
				mReFailList.Add(reFailObj)
			Next
		End If
		If polesDataList.Count = 0 Then Return
		'面积规则
		DeletePoleByArea(polesDataList, mReFailList)

	End Sub

	''' <summary>
	''' Walks the list from the end so that RemoveAt does not shift entries that are still to be
	''' visited. Size comes from height and widh when both are nonzero: 400 by 600 gives area 240000
	''' and perimeter 2000. Otherwise it comes from the outline geometry.
	''' </summary>
	Private Sub DeletePoleByArea(ByRef polesDataList As List(Of pole), ByRef mReFailList As List(Of InspectClass))
		If polesDataList Is Nothing AndAlso polesDataList.Count = 0 OrElse mReFailList Is Nothing Then Return
		Dim gra As GraphicsBlock = Nothing
		For i As Integer = polesDataList.Count - 1 To 0 Step -1
			Dim ployArea As Double = 0.0
			Dim ployPeri As Double = 0.0
			If TypeOf polesDataList(i) Is pole Then
				Dim po As pole = polesDataList(i)
				If Not po.height = 0 AndAlso Not po.widh = 0 Then
					ployArea = po.height * po.widh
					ployPeri = (po.height + po.widh) * 2
				End If
				gra = po.graphyObj
			End If

			If gra Is Nothing Then Continue For
			' Fallback for poles without dimensions: a union block uses its own area and the sum
			' of its parts' lengths, and an ellipse is treated as a circle of the radius derived
			' from its bounding rectangle.
			If ployArea = 0 Then
				If TypeOf gra Is UnionBlock Then
					Dim unionObj As UnionBlock = Nothing
					unionObj = gra
					''求出面积
					''确定占图块面积占最大百分比的点距集合, 去除杂音
					ployArea = unionObj.CalcArea
					'求周长
					If unionObj.data.Count > 0 Then
						For Each item As GraphicsBlock In unionObj.data
							ployPeri += item.CalcLen
						Next
					End If

				ElseIf TypeOf gra Is EllipseBlock Then
					Dim obj As EllipseBlock = Nothing
					obj = gra
					ployArea = obj.CalcArea

					Dim Rads As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
					' A radius of 300 gives a perimeter of about 1884.96.
					ployPeri = 2 * Math.PI * Rads
				End If
			End If
			''''''''''''暂时不判定形状
			''面积
			If periOrArea = "area" Then
				' Example: 400 by 600 gives 240000; with minArea 0.3 the lower limit is 300000, so
				' the pole gets LessAreaErr and is removed.
				If ployArea > maxArea * 1000000 OrElse ployArea < minArea * 1000000 Then
					Dim ins As New InspectClass
					If TypeOf polesDataList(i) Is pole Then
						Dim po As pole = polesDataList(i)
						ins.NoUseObj = po.graphyObj
					End If

					If ployArea > maxArea * 1000000 Then
						ins.ErrList.Add(IssueEnum.GreaterAreaErr)
					ElseIf ployArea < minArea * 1000000 Then
						ins.ErrList.Add(IssueEnum.LessAreaErr)
					End If
					mReFailList.Add(ins)
					polesDataList.RemoveAt(i)
				End If
				''''周长
			ElseIf periOrArea = "peri" Then
				' Perimeter is compared against minPeri and maxPeri unscaled.
				If ployPeri < minPeri OrElse ployPeri > maxPeri Then
					Dim ins As New InspectClass
					If TypeOf polesDataList(i) Is pole Then
						Dim po As pole = polesDataList(i)
						ins.NoUseObj = po.graphyObj
					End If

					If ployPeri < minPeri Then
						ins.ErrList.Add(IssueEnum.LessPeriErr)
					ElseIf ployPeri > minPeri Then
						ins.ErrList.Add(IssueEnum.GreaterPeriErr)
					End If
					mReFailList.Add(ins)
					polesDataList.RemoveAt(i)
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Splits off the fraction with Mod 1 and counts its decimals as the string length minus two.
	''' It then rounds the fraction step by step from that many places down to zero and adds it back
	''' to the integer part. For 2.45 the fraction 0.45 gives 2 decimals and rounds 0.45 to 0.5 to
	''' 1, so the result is 3. A whole value gives the string "0", so num is -1 and the value is
	''' returned rounded directly.
	''' </summary>
	Public Function GetRoundValue(ByVal value As Double) As Double
		Dim tV As Double = value Mod 1
		Dim p As Integer = 0
		Dim num As Integer = 0
		num = tV.ToString.Length - 2
		If num < 0 Then
			value = Math.Round(value, 0, MidpointRounding.AwayFromZero)
			Return value
		End If

		For i As Integer = num To 0 Step -1
			tV = Math.Round(tV, i, MidpointRounding.AwayFromZero)
		Next
		Return value - value Mod 1 + tV
	End Function

	''' <summary>
	'''     刷新要显示的信息
	''' </summary>
	''' <remarks></remarks>
	Protected Overrides Sub Changle()
		' A refresh is a whole-drawing run, so leftover texts are reported as name errors.
		ComPole(Nothing)
	End Sub

	''' <summary>
	''' 解析转化的文字或者是线,归集到相应的List
	''' </summary>
	''' <param name="obj"></param>
	Protected Overrides Sub AnalyseZF(ByVal obj As Object)
		IsAddInZbzcol(obj)
	End Sub

	''' <summary>
	''' Texts go to bzTextList, and polylines and arcs go to bzLineList; any other object is
	''' ignored.
	''' </summary>
	Private Sub IsAddInZbzcol(ByVal obj As Object)
		If TypeOf obj Is TextObjectBlock = False Then
			If TypeOf obj Is PolyLineBlock OrElse TypeOf obj Is ArcBlock Then
				bzLineList.Add(obj)
			End If
		Else
			If TypeOf obj Is TextObjectBlock Then
				Dim bzstr As TextObjectBlock = obj
				bzTextList.Add(bzstr)
			End If
		End If
	End Sub

	Protected Overrides Sub AnalyseZL(ByVal obj As Object)
		If TypeOf obj Is PolyLineBlock OrElse TypeOf obj Is ArcBlock Then
			' Pole outlines are kept apart from the label lines collected by AnalyseZF.
			GraphyObjList.Add(obj)
		End If
	End Sub

	Protected Overrides Sub AnalyseGJ(ByVal obj As Object)
	End Sub

	''' <summary>
	'''     转换目标图块
	'''     得到符合条件的柱子
	''' </summary>
	''' <remarks></remarks>
	Protected Overrides Function PickPointChange(ByVal pickPoint As XYZ) As Integer
		' A point-driven run records no name errors for leftover texts.
		ComPole(pickPoint)
	End Function

	Public Function GetPoleData() As List(Of pole)
		' Returns the live list, so the next ComPole call empties what the caller holds.
		Return polesDataList
	End Function
End Class
