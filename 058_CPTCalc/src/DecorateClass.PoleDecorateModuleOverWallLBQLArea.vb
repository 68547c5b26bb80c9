' Measures how much of a decorating pole or wall module's face is covered by the beams, walls,
' slabs and other members it meets, and splits that area by member kind.
' GetPoleDecorateModuleOverWallLBQLArea merges the crossing element lists and fixes the module's
' top and bottom elevation. It then asks GetLevelLineGraphyWithWallLBFL for the overlap lines of
' every crossing element whose elevation range meets the module's. Those lines come back as
' LevelLineGraphy records and are also appended to the ByRef wallGirderBoardLineParam as flat
' groups of four values: line, top elevation, bottom elevation, element id. The area method groups
' the lines by elevation, drops repeats, and adds line length times crossing height to the bucket
' for each element's class.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports CadLib
Imports ComponentLib
Imports CptLib.DrawData
Imports CPTCalc.DrawDataClass
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib.AttachCAD
Imports ElevationLib.DrawDataClass
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.PubModule
Imports ProjectXmlAndImge
Imports ProjectXmlAndImge.CommonData
Imports ProjectXmlAndImge.Weather
Imports RevitAPI
Imports RevitAPIUI
Imports RevitLib.CalcGeometry2D
Imports RevitLib.ConvertGraphyToRevit

Partial Public Class DecorateClass
	Inherits BaoWenDecorateBase
#Region "根据标高求穿过注梁板柱与梁关系的梁面面积、及对应的3d轴线"
	''' <summary>
	''' The five area arguments are only ever added to, never reset, so the caller must zero them or
	''' knowingly sum across calls. col3DCheckId must already exist, because Contains and Add are
	''' called on it directly.
	''' </summary>
	Private Sub GetPoleDecorateModuleOverWallLBQLArea(ByVal poleDecorate As Element, ByVal poleOrWall As Element, ByVal lineGraphy As GraphicsBlock, ByVal mbGirderCondition As Double, ByVal colCrossGirder As Collection, ByVal colCrossTwall As Collection, ByVal colCrossFL As Collection, ByVal colCrossLB As Collection, ByVal colCrossQwall As Collection, ByVal isCalcEdgeOverlay As Boolean, ByVal isAttach As Boolean, ByVal attachCondition As Double, ByVal wallLineParam As Collection, ByRef wallGirderBoardLineParam As Collection, ByRef girderArea As Double, ByRef twallArea As Double, ByRef flArea As Double, ByRef lbArea As Double, ByRef qwallArea As Double, ByRef col3DCheckId As Collection)
		Dim allCrossGPT As New Collection
		Dim slabSum As New Collection
		Dim twallQwallSum As New Collection
		Dim twallSum As New Collection
		' The four merges put all five crossing lists into allCrossGPT. If every list is empty the
		' sub exits at once, leaving the totals and the ByRef collections untouched.
		Call AddTwoCollection(colCrossTwall, colCrossFL, slabSum)
		Call AddTwoCollection(colCrossGirder, slabSum, twallSum)
		Call AddTwoCollection(colCrossLB, colCrossQwall, twallQwallSum)
		Call AddTwoCollection(twallSum, twallQwallSum, allCrossGPT)
		If allCrossGPT.Count = 0 Then
			Exit Sub
		End If
		Dim poleDecorateUpheight As Integer = 0 '标高值上
		Dim poleDecorateDownheight As Integer = 0 '标高值下
		Call GetWallAbsoluteUDHeight(m_doc, poleDecorate, poleDecorateUpheight, poleDecorateDownheight) '针对弧形墙和起伏墙，取墙上下两个标高相对标高
		' In attached mode the top is rebuilt from the bottom. For example, a bottom of 3000 with
		' attachCondition 600 gives a top of 3600. A zero condition leaves no height to measure,
		' so the sub exits.
		If isAttach = True Then
			If attachCondition <> 0 Then
				poleDecorateUpheight = poleDecorateDownheight + attachCondition
			Else
				Exit Sub
			End If
		End If
		If wallGirderBoardLineParam Is Nothing Then
			wallGirderBoardLineParam = New Collection
		End If
		' A supplied line takes priority. Otherwise the line is derived from the module itself,
		' and without any line there is nothing to overlap, so the sub exits.
		Dim cadline As GraphicsBlock = Nothing '3d柱线
		If lineGraphy IsNot Nothing Then
			cadline = lineGraphy
		Else
			cadline = GetComponentLineGraphy(m_doc, m_app, poleDecorate)
		End If
		If cadline Is Nothing Then
			Exit Sub
		End If
		' Each name list is keyed by its own value so it can be looked up by name. These lists
		' only steer the deduplication call below; the area buckets further down test class names
		' directly.
		Dim twallName As New Collection '墙名称
		twallName.Add(TWallClassName, TWallClassName)
		twallName.Add(DLZMClassName, DLZMClassName)
		Dim girderName As New Collection '梁名称
		girderName.Add(PTLClassName, PTLClassName)
		girderName.Add(BoxGirderClassName, BoxGirderClassName)
		girderName.Add(ConcealedBeamClassName, ConcealedBeamClassName)
		girderName.Add(GeneralBeamClassName, GeneralBeamClassName)
		girderName.Add(GeneralColumnClassName, GeneralColumnClassName)
		girderName.Add(InjectionGirderClassName, InjectionGirderClassName)
		Dim slabName As New Collection '板名称
		slabName.Add(FloorClassName, FloorClassName)
		Dim lbName As New Collection '栏板
		lbName.Add(TopDecorateClassName, TopDecorateClassName)
		' Besides returning the records, this call appends the same lines to
		' wallGirderBoardLineParam, so that collection keeps growing across repeated calls with
		' the same instance.
		Dim ReturnlevelLineGraphyGirder As Collection = Me.GetLevelLineGraphyWithWallLBFL(poleDecorate, poleDecorateUpheight, poleDecorateDownheight, poleOrWall, 1, mbGirderCondition, cadline, wallLineParam, allCrossGPT, isCalcEdgeOverlay, wallGirderBoardLineParam, Nothing)
		' Records are grouped by elevation and each group is handled on its own, so repeated lines
		' are removed only within a group, not between groups.
		Dim orderLineGraphyGirder As Collection = OrderLineGraphysByElevation(ReturnlevelLineGraphyGirder)
		If orderLineGraphyGirder IsNot Nothing Then
			For Each levelLineGraphysArr As Collection In orderLineGraphyGirder
				If levelLineGraphysArr.Count = 0 Then
					Continue For
				End If
				' The flat layout of four entries per line matches what
				' GetOrderObjParamWithoutRepeat reads and returns.
				Dim levelLineGraphysBaseArr As New Collection
				For Each levelLineGraphy As LevelLineGraphy In levelLineGraphysArr '将levelLineGraphy分解成GraphicsBlock、上高程、下高程、构件id
					levelLineGraphysBaseArr.Add(levelLineGraphy.lineGraphy)
					levelLineGraphysBaseArr.Add(levelLineGraphy.upheight)
					levelLineGraphysBaseArr.Add(levelLineGraphy.downheight)
					levelLineGraphysBaseArr.Add(levelLineGraphy.elem.Id.IntegerValue) '构件id
				Next levelLineGraphy
				Dim objParamNotRepeat As Collection = Nothing
				Call GetOrderObjParamWithoutRepeat(cadline, twallName, girderName, slabName, lbName, levelLineGraphysBaseArr, objParamNotRepeat) 'objParamNotRepeat是没有重复线的
				If objParamNotRepeat Is Nothing OrElse objParamNotRepeat.Count <= 0 Then
					Continue For
				End If
				Dim neededCalcElemAreaCount As Integer = objParamNotRepeat.Count
				' objParamNotRepeat keeps the four-value layout: line, top, bottom, id. Its count
				' must be a multiple of 4, or exci + 3 indexes past the end.
				For exci As Integer = 1 To neededCalcElemAreaCount Step 4
					If IsDBNull(objParamNotRepeat(exci + 3)) OrElse objParamNotRepeat(exci + 3) = 0 Then '支持构造圆柱圆弧墙柱,构件id为0
						Continue For
					End If
					' The element id is resolved back to an element, and that element's class name
					' picks which area bucket receives the product.
					Dim classNameRev As String = GetComponentClassName(m_doc.GetElement(New ElementId(objParamNotRepeat(exci + 3))), m_doc)
					Dim crossUpHeight As Integer = poleDecorateUpheight '柱的上标高
					Dim crossDownHeight As Integer = poleDecorateDownheight
					Dim cupHeight As Integer = objParamNotRepeat(exci + 1) '被穿梁上标高
					Dim cdownHeight As Integer = objParamNotRepeat(exci + 2) '被穿梁下标高
					Dim crossHeight As Integer = 0
					If IsCross(crossUpHeight, crossDownHeight, cupHeight, cdownHeight, crossHeight) Then
						If classNameRev = TWallClassName OrElse classNameRev = DLZMClassName Then
							twallArea += (CType(objParamNotRepeat(exci), GraphicsBlock)).CalcLen() * crossHeight '单位：毫米^2
						ElseIf classNameRev = PTLClassName OrElse classNameRev = BoxGirderClassName OrElse classNameRev = ConcealedBeamClassName OrElse classNameRev = GeneralBeamClassName OrElse classNameRev = GeneralColumnClassName Then '梁构件
							girderArea += (CType(objParamNotRepeat(exci), GraphicsBlock)).CalcLen() * crossHeight '单位：毫米^2
						ElseIf classNameRev = FLClassName Then
							flArea += (CType(objParamNotRepeat(exci), GraphicsBlock)).CalcLen() * crossHeight '单位：毫米^2
						ElseIf classNameRev = TopDecorateClassName Then
							lbArea += (CType(objParamNotRepeat(exci), GraphicsBlock)).CalcLen() * crossHeight '单位：毫米^2
						ElseIf classNameRev = WQMClassName OrElse classNameRev = QKQClassName Then
							qwallArea += (CType(objParamNotRepeat(exci), GraphicsBlock)).CalcLen() * crossHeight '单位：毫米^2
						End If
						' Ids are keyed by their string form, so an element met in several groups
						' is stored once. The id is recorded even when its class matched none of
						' the buckets above.
						If col3DCheckId.Contains(objParamNotRepeat(exci + 3).ToString) = False Then
							col3DCheckId.Add(objParamNotRepeat(exci + 3), objParamNotRepeat(exci + 3).ToString)
						End If
					End If
				Next exci
			Next levelLineGraphysArr
		End If
	End Sub
#End Region '根据标高求穿过注梁板柱与梁关系的梁面面积、及对应的3d轴线
#Region "通过projectObj和标高获取所有的关系(设置过墙或柱标高的取墙或柱高,没设置的构件取attachObj的标高,过梁要求连隐藏的一起求)"
	''' <summary>
	''' Collects the overlap lines between lineGraphy and every element in colAllCrossElem whose
	''' elevation range crosses the host's. It then appends the lines already held in
	''' poleWallGirderLineParam. Every accepted line goes both into the returned LevelLineGraphy
	''' collection and into wallGirderBoardLineParam as four values.
	''' </summary>
	Public Function GetLevelLineGraphyWithWallLBFL(ByVal host As Element, ByVal poleDecorateUpheight As Double, ByVal poleDecorateDownheight As Double, ByVal poleOrWall As Element, ByVal xs As Double, ByVal mbGirderCondition As Double, ByVal lineGraphy As GraphicsBlock, ByVal poleWallGirderLineParam As Collection, ByVal colAllCrossElem As Collection, ByVal isCalcEdgeOverlay As Boolean, ByRef wallGirderBoardLineParam As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection
		Dim crossCompoentLevels As New Collection '穿越的所有构件的3D轴线line与第一个高程
		If wallGirderBoardLineParam Is Nothing Then
			wallGirderBoardLineParam = New Collection
		End If
		' colFloorHoleLevelGraphy is replaced by an empty collection on every call and is not
		' filled here.
		colFloorHoleLevelGraphy = New Collection
		' With no crossing elements or no host area, an empty collection is returned before the
		' carried-over lines are appended.
		If colAllCrossElem.Count = 0 Then
			Return crossCompoentLevels
		End If
		Dim poleArea As GraphicsBlock = Nothing
		Call GetComponentAreaGraphy(m_doc, m_app, host, poleArea) '3d柱体积
		If poleArea Is Nothing Then
			Return crossCompoentLevels
		End If
		' The host's class name is used later to decide whether lines lying on a crossing
		' element's outline are dropped.
		Dim poleClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(host, m_doc)
		Dim hostUpHeight As Double = 0.0 '上标高
		Dim hostDownHeight As Double = 0.0 '下标高
		Dim judge As New Judgement
		hostUpHeight = poleDecorateUpheight '直接赋值,最顶上的构件要单独处理
		hostDownHeight = poleDecorateDownheight
		Dim wallArea As GraphicsBlock = Nothing
		' When a supporting pole or wall is given, its area is used for the overlap test instead
		' of the host's. A Revit Wall builds its area from wall data, and any other element uses
		' its component area.
		If poleOrWall IsNot Nothing Then
			If judge.IsPole(m_doc, poleOrWall) = True Then
				Call GetComponentAreaGraphy(m_doc, m_app, poleOrWall, wallArea)
			ElseIf judge.IsWall(m_doc, poleOrWall) = True Then
				If TypeOf poleOrWall Is Wall = True Then
					wallArea = BaseGraphy.ConstructWallAreaObj(poleOrWall)
				Else
					Call GetComponentAreaGraphy(m_doc, m_app, poleOrWall, wallArea)
				End If
			End If
		End If
		Dim crossComponentClassName As String = String.Empty
		If colAllCrossElem IsNot Nothing AndAlso 0 < colAllCrossElem.Count Then
			For Each crossComponent As Element In colAllCrossElem
				crossComponentClassName = MemoryProperDataClass.GetComponentClassName(crossComponent, m_doc)
				If crossComponentClassName = "" Then
					Continue For
				End If
				Dim cUpHeight As Integer = 0 '上标高
				Dim cDownHeight As Integer = 0
				Dim geoArea As GraphicsBlock = Nothing
				' Geometry is chosen by class. Beam-like and FL classes that are Revit Wall
				' objects skip the element entirely. Any class not listed leaves geoArea as
				' Nothing, so the element gets an elevation lookup but contributes no lines.
				Select Case crossComponentClassName
					Case QKQClassName, WQMClassName, TWallClassName, DLZMClassName
						geoArea = GetWallGraphy(crossComponent)
					Case PTLClassName, BoxGirderClassName, ConcealedBeamClassName, GeneralBeamClassName, GeneralColumnClassName
						If TypeOf crossComponent Is Wall Then
							Continue For
						Else
							geoArea = ConstructGirderAreaObj(crossComponent)
						End If
					Case FLClassName
						If TypeOf crossComponent Is Wall Then
							Continue For
						Else
							geoArea = ConstructGirderAreaObj(crossComponent)
						End If
					Case TopDecorateClassName
						geoArea = CalcGeometry2D.GetMaxAreaGraphy(m_doc, m_app, crossComponent)
				End Select
				' The crossing element's own elevations are stored on each record and later limit
				' how much of the line's height counts as area.
				Call GetComponentElevation(m_doc, crossComponent, cUpHeight, cDownHeight)
				Dim cPoleUpHeight As Integer = poleDecorateUpheight '柱的上标高
				Dim cPoleDownHeight As Integer = poleDecorateDownheight
				Dim crossHeight As Integer = 0
				If IsCross(cPoleUpHeight, cPoleDownHeight, cUpHeight, cDownHeight, crossHeight) Then '标高穿过被穿构件,cDownHeight为被穿构件的下标高
					If geoArea Is Nothing = False Then
						Dim getReturnOverObj As GraphicsBlock() = Nothing
						' The module line is cut against the element's area, giving the pieces
						' that lie over it. A Nothing result means no overlap and nothing is
						' recorded.
						Call GetOverObj1Graphy(CadObj, lineGraphy, geoArea, getReturnOverObj)
						If getReturnOverObj IsNot Nothing Then
							' Once wallArea exists it replaces poleArea here; since wallArea does
							' not change, later elements see the same area.
							If wallArea IsNot Nothing Then
								poleArea = wallArea
							End If
							' When the host or support area overlaps the element's area, lines are
							' kept only if isCalcEdgeOverlay is False. If it is True, nothing from
							' this element is recorded in this branch.
							If IsOverGraphy1(poleArea, geoArea) = True Then
								For Each cLineGraphy As GraphicsBlock In getReturnOverObj
									If isCalcEdgeOverlay = False Then '不算连在一起的梁的重合线
										' For a host of class WQM or DLZM, pieces lying on the
										' element's outline are left out. Every other piece is
										' recorded.
										If IsOnObjPath(geoArea, cLineGraphy) AndAlso (judge.IsWQM(poleClassName) OrElse judge.IsDLZM(poleClassName)) Then
										Else
											Dim levelLineGraphy As New LevelLineGraphy
											levelLineGraphy.lineGraphy = cLineGraphy
											levelLineGraphy.upheight = cUpHeight
											levelLineGraphy.downheight = cDownHeight
											levelLineGraphy.elem = crossComponent
											crossCompoentLevels.Add(levelLineGraphy)
											wallGirderBoardLineParam.Add(cLineGraphy)
											wallGirderBoardLineParam.Add(cUpHeight)
											wallGirderBoardLineParam.Add(cDownHeight)
											wallGirderBoardLineParam.Add(crossComponent.Id.IntegerValue)
										End If
									End If
								Next cLineGraphy
							Else
								' Without an area overlap, every cut piece is recorded, whatever
								' isCalcEdgeOverlay says.
								For Each cLineGraphy As GraphicsBlock In getReturnOverObj
									Dim levelLineGraphy As New LevelLineGraphy
									levelLineGraphy.lineGraphy = cLineGraphy
									levelLineGraphy.upheight = cUpHeight
									levelLineGraphy.downheight = cDownHeight
									levelLineGraphy.elem = crossComponent
									crossCompoentLevels.Add(levelLineGraphy)
									wallGirderBoardLineParam.Add(cLineGraphy)
									wallGirderBoardLineParam.Add(cUpHeight)
									wallGirderBoardLineParam.Add(cDownHeight)
									wallGirderBoardLineParam.Add(crossComponent.Id.IntegerValue)
								Next cLineGraphy
							End If

						End If
					End If
				End If
			Next crossComponent
		End If
		' Previously computed lines are carried over in the same four-value layout, so the count
		' must be a multiple of 4. Groups with no line, or with a null or zero id, are skipped.
		If poleWallGirderLineParam IsNot Nothing AndAlso 0 < poleWallGirderLineParam.Count Then
			For i As Integer = 1 To poleWallGirderLineParam.Count Step 4
				If poleWallGirderLineParam(i) Is Nothing = False AndAlso IsDBNull(poleWallGirderLineParam(i + 3)) = False AndAlso poleWallGirderLineParam(i + 3) <> 0 Then
					Dim levelLineGraphy As New LevelLineGraphy
					levelLineGraphy.lineGraphy = poleWallGirderLineParam(i)
					levelLineGraphy.upheight = poleWallGirderLineParam(i + 1)
					levelLineGraphy.downheight = poleWallGirderLineParam(i + 2)
					' The element is looked up again by id so the record has the same shape as
					' those built from crossing elements.
					levelLineGraphy.elem = m_doc.GetElement(New ElementId(poleWallGirderLineParam(i + 3)))
					crossCompoentLevels.Add(levelLineGraphy)
					wallGirderBoardLineParam.Add(poleWallGirderLineParam(i))
					wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 1))
					wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 2))
					wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 3))
				End If
			Next i
		End If
		' Records from crossing elements come first, followed by the carried-over ones, which are
		' later regrouped by elevation.
		Return crossCompoentLevels
	End Function
#End Region '通过projectObj和标高获取所有的关系
End Class
