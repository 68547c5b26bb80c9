' Collects pavement-related CAD objects from the base class's per-category callbacks, then hands
' them to ComPavementIdentify for recognition. AnalyseZF fills the boundary-line and text lists,
' and AnalyseZL fills the graphics list. InitData must run before PavementChangeMain, because
' floorName and ply are otherwise Nothing when passed on.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.[Structure]
Imports RevitGeometryLib
Imports CADIntoCore
Imports RevitLibIxreVik
Imports CadLib
Imports RebarChange
Public Class ComPavementClass
	Inherits CADChangeBase
	''' <summary>
	''' Polylines and arcs received through AnalyseZF; text from the same callback goes to
	''' bzTextList.
	''' </summary>
	Private bzLineList As List(Of GraphicsBlock)
	Private bzTextList As List(Of TextObjectBlock)
	''' <summary>
	''' Polylines and arcs received through AnalyseZL, kept apart from bzLineList so the identifier
	''' can treat the two sets differently.
	''' </summary>
	Private graphyObjList As List(Of GraphicsBlock)
	Private floorName As String
	Private ply As String
	Public Sub New()
		bzLineList = New List(Of GraphicsBlock)()
		bzTextList = New List(Of TextObjectBlock)()
		graphyObjList = New List(Of GraphicsBlock)()
	End Sub
	Public Sub InitData(floorName As String, poly As String)
		Me.floorName = floorName
		Me.ply = poly
	End Sub
	Public Function PavementChangeMain(Optional pickPoint As PointDouble = Nothing) As List(Of PavementDataClass)
		Dim identify = New ComPavementIdentify()
		' The lists are passed by reference, so objects added by later Analyse callbacks would
		' also be seen by this identifier.
		identify.InitData(floorName, ply, pickBoxMbr, bzLineList, bzTextList, graphyObjList)
		Return identify.PavementChangeMain(pickPoint)
	End Function
	Protected Overrides Sub Changle()

	End Sub
	Protected Overrides Sub AnalyseZF(obj As Object)
		If TypeOf obj Is TextObjectBlock Then
		Else
			If TypeOf obj Is PolyLineBlock OrElse TypeOf obj Is ArcBlock Then
				bzLineList.Add(DirectCast(obj, GraphicsBlock))
			End If
		End If
		If TypeOf obj Is TextObjectBlock Then
			' Text passes through Replaced before it is stored, so the identifier receives each
			' text object in the state Replaced leaves it.
			Replaced(DirectCast(obj, TextObjectBlock))
			Dim text = DirectCast(obj, TextObjectBlock)
			bzTextList.Add(text)
		End If
	End Sub
	Protected Overrides Sub AnalyseZL(obj As Object)
		If TypeOf obj Is PolyLineBlock OrElse TypeOf obj Is ArcBlock Then
			graphyObjList.Add(DirectCast(obj, GraphicsBlock))
		End If

	End Sub
	Protected Overrides Sub AnalyseGJ(obj As Object)

	End Sub
	Protected Overrides Function PickPointChange(pickPoint As XYZ) As Integer
		Return 0
	End Function
End Class
