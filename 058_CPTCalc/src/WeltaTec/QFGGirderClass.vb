' Sorts the elements around the current element (curEle, with m_doc, m_app and CurGraphy inherited
' from BaseGraphy) into categories for later calculation. GetAllQFGInterElems takes the elements
' that intersect an expanded box around a given element and files each into one or more of the
' class's collections by its component class name. Rooms get a collection of their own. The two
' ClassifyGirder overloads split a caller's set of elements relative to curEle. One splits by
' whether their end points touch curEle's end points. The other splits by class name, a
' rectangular-section check and element id order.
Imports CPTCalc
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports Autodesk.Revit.UI
Imports CADLib
Imports GraphicsMathLib
Imports CommonUtilities
Imports ElevationLib
Imports RevitLib
Imports RevitGeometryLib
Imports RevitMathLib
Imports Autodesk.Revit.DB.Mechanical
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.ApplicationServices
Imports ValbetorLib
Imports ProjectXmlAndImge
Imports RevitCXConversionLib
Imports GraphicsMathLib.CadOperator

Namespace Global.WeltaTec
	Partial Public Class QFGGirderClass
		Inherits BaseGraphy
#Region "内部变量"
		''' <summary>
		''' None of these collections is created in the code shown, so each must be assigned before
		''' GetAllQFGInterElems runs, because it calls Add on them with no Nothing check.
		''' </summary>
		Private colPole As Collection
		Private colGPole As Collection
		Private colKPole As Collection
		Private colQPole As Collection
		Private colWall As Collection
		Private colLB As Collection
		Private colTwall As Collection

		''' <summary>
		''' Gathers everything added to colGirder plus the elements of several other class-name
		''' cases, so it is a superset of colGirder.
		''' </summary>
		Private colAllGirder As Collection
		Private colGirder As Collection

		Private colQWall As Collection
		Private colGL As Collection
		Private colQL As Collection

		Private colFL As Collection
		Private colMCD As Collection
		Private colCT As Collection
		Private colBoard As Collection
		Private colYD As Collection
		Private colYD1 As Collection
		Private colYD2 As Collection

		Private colRoom As Collection

#End Region
#Region "私有函数"
		''' <summary>
		''' 获取当前过滤图元的所有相邻图元
		''' </summary>
		''' <param name="qfg">当前识别的过滤图元</param>
		Private Sub GetAllQFGInterElems(ByVal doc As Document, ByVal qfg As Element)
			' The intersect helper may return Nothing, in which case nothing is collected.
			Dim tempElems As List(Of Element) = Intersect.GetAllIntersectElemInBoxByExpend(doc, qfg)
			If tempElems IsNot Nothing Then
				For Each elem As Element In tempElems
					' Compares integer ids so the element the search was built around is never
					' collected as its own neighbour.
					If elem.Id.IntegerValue <> qfg.Id.IntegerValue Then
						' The class name read here is the only key used to choose the target
						' collections below.
						Dim familyName As String = MemoryProperDataClass.GetComponentClassName(elem, elem.Document, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H10E6))
						'暂时通过名字来判断此图元是柱子等
						If TypeOf elem Is Room Then
							' Rooms are taken out before the class-name dispatch, so a room never
							' reaches the Select Case.
							colRoom.Add(elem)
							Continue For
						End If
						' An element whose class name matches no case is silently dropped; several
						' cases add the element to both a specific collection and a combined one.
						Select Case familyName
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1AC2), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1AD4)
								colPole.Add(elem)
								colKPole.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&HD06)
								colPole.Add(elem)
								colGPole.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1ACC)
								colPole.Add(elem)
								colQPole.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1188), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1194), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H11A8)
								colWall.Add(elem)
								colQWall.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1174), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H117E)
								colWall.Add(elem)
								colTwall.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&HC86), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1A7C), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1A84), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1A8E)
								' Category can be Nothing, so it is checked first; only elements
								' whose category id is exactly -2000123 are skipped, and all
								' others in this case are added to both girder collections.
								If elem.Category IsNot Nothing Then
									If elem.Category.Id.IntegerValue = -2000123 Then Continue For
								End If
								colGirder.Add(elem)
								colAllGirder.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&HED4)
								colBoard.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H3634)
								colGL.Add(elem)
								colAllGirder.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&HC6A)
								colQL.Add(elem)
								colAllGirder.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H362C)
								colFL.Add(elem)
								colAllGirder.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1A3E), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1A44), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1AAC), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1AB8), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1ADC), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1AE4)
								colMCD.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1AF0)
								colAllGirder.Add(elem)
								colCT.Add(elem)
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H49E8)
								colYD.Add(elem)
								' The split compares against curEle, not the qfg argument; for
								' example, with curEle id 300, an element with id 500 goes to
								' colYD1 and one with id 300 or 120 goes to colYD2.
								If elem.Id.IntegerValue > curEle.Id.IntegerValue Then
									colYD1.Add(elem)
								Else
									colYD2.Add(elem)
								End If
							Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H11BC)
								colLB.Add(elem)

						End Select
					End If
				Next
			End If


		End Sub
		''' <summary>
		''' 根据位置关系将跨梁分为不同的类别
		''' </summary>
		Public Sub ClassifyGirder(ByVal colQFG As Collection, ByRef colEndGirder0 As Collection, ByRef colEndGirder1 As Collection, ByRef colSideGirder As Collection)
			' Nothing or empty input returns at once and leaves the ByRef outputs untouched, so
			' they may still be Nothing.
			If colQFG Is Nothing Then Exit Sub
			If colQFG.Count = 0 Then Exit Sub
			' Outputs are created only when Nothing, so a caller can pass existing collections and
			' have results appended to them.
			If colEndGirder0 Is Nothing Then
				colEndGirder0 = New Collection
			End If
			If colEndGirder1 Is Nothing Then
				colEndGirder1 = New Collection
			End If
			If colSideGirder Is Nothing Then
				colSideGirder = New Collection
			End If
			Dim graphy As GraphicsBlock = CurGraphy
			' The area object is built from curEle and then filled by the helper; both it and
			' CurGraphy must be non-Nothing or no element is classified.
			Dim areaGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(curEle)
			Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curEle, areaGraphy)
			If graphy IsNot Nothing AndAlso areaGraphy IsNot Nothing Then
				Dim pt1 As New PointDouble, pt2 As New PointDouble
				' pt1 and pt2 are the two ends of curEle's graphic and are the reference points
				' for every end test below.
				graphy.GetBegEndPoint(pt1, pt2)
				For Each qfgGirder As Element In colQFG
					Dim graphy1 As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, qfgGirder)
					' This local list holds every other element of colQFG plus curEle, and serves
					' as context when the helper constructs this element's location graphic.
					Dim colGirder As New Collection
					For Each tempGirder As Element In colQFG
						If tempGirder.Id.IntegerValue <> qfgGirder.Id.IntegerValue Then
							colGirder.Add(tempGirder)
						End If
					Next
					colGirder.Add(curEle)
					graphy1 = GirderBase.ConstructQFGGirderLocationGraphy(qfgGirder, graphy1, colGirder)
					Dim _H As Double = 0.0
					Dim _W As Double = 0.0
					Call MemoryProperDataClass.GetGriderHeight(m_doc, qfgGirder, _H, _W)
					' The second value from the height helper is halved and used as the offset for
					' this element's area.
					Dim area As GraphicsBlock = BaseGraphy.GetAreaObj(graphy1, _W / 2)
					If graphy1 IsNot Nothing AndAlso area IsNot Nothing Then
						Dim ptg1 As New PointDouble, ptg2 As New PointDouble
						graphy1.GetBegEndPoint(ptg1, ptg2)
						Dim isG1End As Boolean = False, isG2End As Boolean = False
						' isG1End means curEle's pt1 touches either end of this element, and
						' isG2End means pt2 does.
						If ComponentMath.IsSamePoint(ptg1, pt1) OrElse ComponentMath.IsSamePoint(ptg2, pt1) OrElse ComponentMath.IsSamePoint(ptg1, pt2) OrElse ComponentMath.IsSamePoint(ptg2, pt2) Then
							If ComponentMath.IsSamePoint(pt1, ptg1) OrElse ComponentMath.IsSamePoint(pt1, ptg2) Then
								isG1End = True
							End If
							If ComponentMath.IsSamePoint(pt2, ptg1) OrElse ComponentMath.IsSamePoint(pt2, ptg2) Then
								isG2End = True
							End If
						Else
							If (OverlayClass.IsPointInGraphy(area, pt1) And OverlayClass.IsPointInGraphy(area, pt1)) OrElse (OverlayClass.IsPointInGraphy(areaGraphy, ptg1) And OverlayClass.IsPointInGraphy(areaGraphy, ptg1)) Then
								colSideGirder.Add(qfgGirder)
							Else
								colSideGirder.Add(qfgGirder)
							End If
						End If
						' Touching at both ends sends the element to colSideGirder, touching only
						' at pt1 sends it to colEndGirder0, and touching only at pt2 sends it to
						' colEndGirder1; an element starting at curEle's pt2 and running away from
						' it lands in colEndGirder1.
						If isG1End AndAlso isG2End Then
							colSideGirder.Add(qfgGirder)
						ElseIf isG1End Then
							colEndGirder0.Add(qfgGirder)
						ElseIf isG2End Then
							colEndGirder1.Add(qfgGirder)
						End If
					End If
				Next
			End If

		End Sub
		''' <summary>
		''' 将共线的过滤跨梁与自己识别的跨梁分为要计算的2个类别
		''' </summary>
		Public Sub ClassifyGirder(ByVal colQFG As Collection, ByRef colGirder0 As Collection, ByRef colGirder1 As Collection)
			If colQFG Is Nothing Then Exit Sub
			If colQFG.Count = 0 Then Exit Sub
			If colGirder0 Is Nothing Then
				colGirder0 = New Collection
			End If
			If colGirder1 Is Nothing Then
				colGirder1 = New Collection
			End If
			For Each qfgelem As Element In colQFG
				Dim IsMoreRect As Boolean = False
				Dim familyName As String = "" '定义过滤图元的类别
				' The element is re-fetched through m_doc by its integer id, so its class name is
				' read from m_doc.
				Dim elem As Element = m_doc.GetElement(New ElementId(qfgelem.Id.IntegerValue))
				familyName = MemoryProperDataClass.GetComponentClassName(elem, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H10E6))
				Dim eleFamilyName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(curEle.Id.IntegerValue)), m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H10E6))
				' When the class names match, an element whose id is less than or equal to
				' curEle's is skipped; with curEle id 200, same-class ids 150 and 250 give only
				' 250 going on.
				If eleFamilyName = familyName Then
					If qfgelem.Id = curEle.Id OrElse qfgelem.Id < curEle.Id Then
						Continue For
					End If
				End If
				If TypeOf (qfgelem) Is FamilyInstance Then
					'再判断是不是异形梁
					Dim oneFace As PlanarFace = Nothing, twoFace As PlanarFace = Nothing
					' An element for which IsRectGirder returns True but IsMoreRect stays False
					' goes straight to colGirder0 and bypasses the id comparison.
					If UnregularGirder.IsRectGirder(m_doc, qfgelem, False, IsMoreRect, oneFace, twoFace) Then
						If IsMoreRect = False Then '是异形梁
							colGirder0.Add(qfgelem)
							Continue For
						End If
					End If
				End If
				' Ids above curEle's go to colGirder0 and others to colGirder1; because of the
				' earlier skip, same-class elements reaching here always land in colGirder0.
				If curEle.Id.IntegerValue < qfgelem.Id.IntegerValue Then
					colGirder0.Add(qfgelem)
				Else
					colGirder1.Add(qfgelem)
				End If
			Next

		End Sub

#End Region
	End Class
End Namespace
