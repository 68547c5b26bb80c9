' Plain data holders for Revit rebar and girder work: curve sets with a plane normal, a fixed
' bar-and-hook type bundle, per-girder records, midline and arc geometry, and a parameter record
' for one element. NewGriderInfo groups three KSGriderData records (left, right and current) with
' a MidLineXYZInfo and an ArcXYZInfo, so a girder's neighbours, side geometry and arc data travel
' as one object. Setters on KSGriderData and NewGriderInfo return the same instance, so values can
' be chained in one expression. No class here computes geometry; callers fill every field.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports RevitCXConversionLib.RevitCXConversion
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.Creation


Imports CadLib
Imports RevitLib
Imports SqlDbOperating
Imports RevitGeometryLib
Imports System.Math
Imports CxGeometryLib
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports RevitSelectionLib
Imports RevitElementLib
Imports UIFrameworkServices
Imports RebarEngine
Imports RegexLib
Imports RevitTranCxSolid
Imports BaseControlLib
Imports ElevationLib

Imports GraphicsMerge
Imports RevitModifyFloor


''' <summary>
''' The constructor always replaces the BasisZ default, so passing Nothing for the normal leaves
''' Normal as Nothing.
''' </summary>
Public Class ModelLineClass
	Public Model_Curves() As Curve
	Public Normal As XYZ = XYZ.BasisZ
	Public Sub New(ByVal Model_Curves() As Curve, ByVal Normal As XYZ)
		Me.Model_Curves = Model_Curves
		Me.Normal = Normal
	End Sub
End Class






''' <summary>
''' The bar type and hooks are set only in the constructor and exposed read-only, so a bundle cannot
''' change after creation; it holds references to the Revit type elements, not copies of them.
''' </summary>
Public Class RvtRebarCreateTypeData

       Private _BarType As RebarBarType
       Private _StartHook As RebarHookType
       Private _EndHook As RebarHookType
	Public ReadOnly Property BarType() As RebarBarType
		Get
			Return _BarType
		End Get
	End Property
	Public ReadOnly Property StartHook() As RebarHookType
		Get
			Return _StartHook
		End Get
	End Property
	Public ReadOnly Property EndHook() As RebarHookType
		Get
			Return _EndHook
		End Get
	End Property
	Public Sub New(ByVal BarType As RebarBarType, ByVal StartHook As RebarHookType, ByVal EndHook As RebarHookType)
           _BarType = BarType
           _StartHook = StartHook
           _EndHook = EndHook
       End Sub

   End Class



''' <summary>
''' Fields are public and can also be set through chainable setters. For example, New
''' KSGriderData().eleIdSet(12).typeIndeSet(2) returns the same record with eleId 12 and typeInde 2.
''' </summary>
Public Class KSGriderData
	Public typeInde As Integer = 1
	Public element As Element = Nothing
	Public eleId As Integer = 0
	Public lineObj As GraphicsBlock = Nothing
	Public areObj As GraphicsBlock = Nothing
	Public LeftRightNormal As Boolean = True
	Public Function typeIndeSet(ByVal temptypeInde As Integer) As KSGriderData
		typeInde = temptypeInde
		Return Me
	End Function
	Public Function eleIdSet(ByVal tempeleId As Integer) As KSGriderData
		eleId = tempeleId
		Return Me
	End Function
	Public Function elementSet(ByVal tempElement As Element) As KSGriderData
		Me.element = tempElement
		Return Me
	End Function
	Public Function lineObjSet(ByVal templineObj As GraphicsBlock) As KSGriderData
		Me.lineObj = templineObj
		Return Me
	End Function
	Public Function areObjSet(ByVal tempareObj As GraphicsBlock) As KSGriderData
		Me.areObj = tempareObj
		Return Me
	End Function
End Class

''' <summary>
''' leftObj, rightObj and Obj each start as a separate empty record, so the Obj* setters work before
''' any ObjSet call.
''' </summary>
Public Class NewGriderInfo
	Public leftObj As New KSGriderData
	Public rightObj As New KSGriderData
	Public Obj As New KSGriderData
	Public ObjCol As New Collection
	Public leftObjUnion As String = ""
	Public rightObjUnion As String = ""
	''' <summary>
	''' Lengths are kept both as numbers and as text, and nothing in this class keeps each pair in
	''' step, so a caller that changes one value must also update the other.
	''' </summary>
	Public ObjLength As Double = 0
	Public ObjLengthStr As String = "0"
	Public ObjOriginalLength As Double = 0
	Public ObjOriginalLengthStr As String = "0"
	''' <summary>
	''' Writes into whichever record Obj holds now. After ObjSet(x), these setters change x itself,
	''' which the caller also sees, so the order of ObjSet and these calls matters.
	''' </summary>
	Public Function ObjeleIdSet(ByVal tempeleId As Integer) As NewGriderInfo
		Me.Obj.eleId = tempeleId
		Return Me
	End Function
	Public Function ObjelementSet(ByVal tempElement As Element) As NewGriderInfo
		Me.Obj.element = tempElement
		Return Me
	End Function
	Public Function ObjlineObjSet(ByVal templineObj As GraphicsBlock) As NewGriderInfo
		Me.Obj.lineObj = templineObj
		Return Me
	End Function
	Public Function ObjareObjSet(ByVal tempareObj As GraphicsBlock) As NewGriderInfo
		Me.Obj.areObj = tempareObj
		Return Me
	End Function
	Public Function ObjSet(ByVal tempObj As KSGriderData) As NewGriderInfo
		Me.Obj = tempObj
		Return Me
	End Function
	Public Function leftObjSet(ByVal templeftObj As KSGriderData) As NewGriderInfo
		Me.leftObj = templeftObj
		Return Me
	End Function
	Public Function rightObjSet(ByVal temprightObj As KSGriderData) As NewGriderInfo
		Me.rightObj = temprightObj
		Return Me
	End Function

	Public GirderMidLineInfo As New MidLineXYZInfo
	Public GirderMidLine As GraphicsBlock = Nothing
	Public GirderMidLineAngle As Double = 0
	Public GirderCurve As Curve = Nothing
	Public LeftRightNormal_MidLine As Boolean = True
	Public GirderMidCurve As Curve = Nothing
	Public GirderHeight, GirderHeight_left, GirderHeight_right As Double
	Public GirderWidth, GirderWidth_left, GirderWidth_right As Double

	''' <summary>
	''' ArcXYZInfo below is created even when ColIsArc is False.
	''' </summary>
	Public ColIsArc As Boolean = False
	Public ArcXYZInfo As New ArcXYZInfo '当梁为弧时的其他信息


End Class

Public Class MidLineXYZInfo
	Public XYZ_UpLeftBeg As XYZ
	Public XYZ_UpLeftEnd As XYZ
	Public XYZ_UpRightBeg As XYZ
	Public XYZ_UpRightEnd As XYZ
	Public XYZ_DownLeftBeg As XYZ
	Public XYZ_DownLeftEnd As XYZ
	Public XYZ_DownRightBeg As XYZ
	Public XYZ_DownRightEnd As XYZ
	Public XYZ_UpMidBeg As XYZ
	Public XYZ_UpMidEnd As XYZ
	Public XYZ_DownMidBeg As XYZ
	Public XYZ_DownMidEnd As XYZ


	Public GraphyLeft As GraphicsBlock
	Public GraphyRight As GraphicsBlock

	Public pf_CurveArrayLeft As CurveArray
	Public pf_CurveArrayRight As CurveArray
	Public pf_CorrespondLeft As PlanarFace
	Public pf_CorrespondRight As PlanarFace
	Public PlanarFaceNormal_Up As XYZ
	Public PlanarFaceNormal_Down As XYZ '左右与梁重合的面的面法向
	Public SideNormal_In As XYZ
	Public SideNormal_Out As XYZ

	Public DownUpRatioValue As Double = 1

End Class


Public Class ArcXYZInfo
	Public GirderLocation As GraphicsBlock ' 用于信息承载使用
	Public ori As PointDouble
	Public oriXYZ_Up, oriXYZ_Down As XYZ
	Public Radius As Double = 0
	Public Perimeter As Double = 0
	Public MidPt As PointDouble
	Public MidXYZ_Up, MidXYZ_Down As XYZ


	Public IncludedAngle As Double = 0 ' 开始点到结束点的角度
	Public ArcLen As Double = 0 ' 弧长
	Public BegTangent, EndTangent As Line  '　起始点处的切线，末尾点处的切线
	Public MidTangent As Line

	''' <summary>
	''' MemberwiseClone makes a shallow copy. Double fields such as Radius and ArcLen are copied by
	''' value, but the XYZ, Line and GraphicsBlock fields refer to the same objects as in the
	''' original. Reassigning a field on the clone leaves the original unchanged.
	''' </summary>
	Public Function CloneInfo() As ArcXYZInfo
		Dim newInfo As New ArcXYZInfo
		newInfo = MemberwiseClone()
		Return newInfo
	End Function
End Class
Public Class LJYParameter
	Public Ele As Element = Nothing
	Public LeiXing As String = ""
	Public GirderHost As Element = Nothing
	Public GirderHostID As String = ""
	Public GirderHostLX As String = ""
	''' <summary>
	''' Each rebar description starts as its own NewString, so none of them is Nothing on a new
	''' record.
	''' </summary>
	Public Rebar_Side As New NewString
	Public Rebar_UP As New NewString
	Public Rebar_Down As New NewString
	Public Rebar_GJ As New NewString
	Public locationPt As XYZ = Nothing
	Public locationPtToPf_UpLeft As XYZ = Nothing
	Public locationPtToPf_DownRight As XYZ = Nothing
	Public PtInLocationAngle As String = ""

	Public beamlocation As Curve = Nothing
	''' <summary>
	''' An XYZ created with no arguments is (0, 0, 0), so these two start at the origin, while
	''' locationPt starts as Nothing.
	''' </summary>
	Public Beamxyz As New XYZ
	Public Columnxyz As New XYZ
	Public ObjLength_Beam As Double = 0
	Public ObjLength_Column As Double = 0
	Public LinkEle As Element = Nothing
	Public box As BoundingBoxXYZ = Nothing
	''' <summary>
	''' Both face lists are created empty, so callers can Add to them without first checking for
	''' Nothing.
	''' </summary>
	Public Class LJYPlanarFace
		Public LevelPF As New List(Of PlanarFace)
		Public VirticalPF As New List(Of PlanarFace)

	End Class
End Class
