' Builds quantity-calculation geometry for doors, windows and openings that sit in a host wall.
' The base constructor reads the element's host wall, the wall's center curve, its placement
' origin and its size. From these it derives three things: a plan line on that curve, a closed
' rectangular footprint as thick as the wall, and a vertical solid. Subclass constructors run
' after the base one, so Solid and LineGraphics are already set when they read them. The
' bay-window classes only add dimension fields on top of this geometry. The MLC class adds door
' and window areas with matching formula text.
Imports CadLib
Imports CXSolidClass
Imports CxGeometryLib
Imports GraphicsMathLib
Imports BimBaseLib
Imports BIMBaseCS.Archi
Imports BIMBaseCS.Data
Imports BIMBaseCS.Geometry

'公方基类
Public MustInherit Class BaseDoorWindowCptInfo
	Inherits BaseCptInfo
	Implements ISubCptInfo, ILineCptInfo, ISolidCptInfo


	''' <summary>
	''' Does all its work in one fixed order: host data first, then the plan line, then the
	''' footprint, then the solid, and last the outline list. Every later step depends on values set
	''' by the earlier ones.
	''' </summary>
	Public Sub New(ByVal elem As BPObject, ByVal type As String)
		MyBase.New(elem, type)

		Dim hostGraphics As BIMBaseCS.Geometry.IGeCurveBase = BIMBaseCS.Geometry.IGeCurveBase.createSegment(BIMBaseCS.Geometry.GeSegment3d.createByZero())
		Dim hostCurve As CxCurve = Nothing
		Dim parentHostcenterPt As CXSolidClass.CxXYZ = Nothing
		Dim isOpening As Boolean = False

		' The class name is compared without regard to case. Only opening, door and window are
		' handled, and the steps below expect one of them to have set the origin, the host curve
		' and Width/Height.
		If elem.className.ToLower = ComponentName.Opening.ToLower Then
			Dim dwTemp As BIMBaseCS.Archi.BPArchOpening = CType(elem, BIMBaseCS.Archi.BPArchOpening)
			dwTemp.getRelationWall(hostwall)
			dwTemp.getRelationWallCenterCurve(hostGraphics)
			Dim pointElem As BIMBaseCS.Geometry.GePoint3d = dwTemp.getPlacementOrigin
			parentHostcenterPt = pointElem.ToCxXYZ()
			Width = dwTemp.Width
			Height = dwTemp.Height
			' Marks the placement origin as the vertical middle of the opening, which is used to
			' lower the base height further down.
			isOpening = True
		ElseIf elem.className.ToLower = ComponentName.Door.ToLower Then
			Dim dwTemp As New BIMBaseCS.Archi.BPArchDoor
			dwTemp = CType(elem, BIMBaseCS.Archi.BPArchDoor)
			dwTemp.getRelationWall(hostwall)
			dwTemp.getRelationWallCenterCurve(hostGraphics)
			Dim pointElem As BIMBaseCS.Geometry.GePoint3d = dwTemp.getPlacementOrigin
			parentHostcenterPt = pointElem.ToCxXYZ()
			Width = dwTemp.Width
			Height = dwTemp.Height
		ElseIf elem.className.ToLower = ComponentName.Window.ToLower Then
			Dim dwTemp As BIMBaseCS.Archi.BPArchWindow = CType(elem, BIMBaseCS.Archi.BPArchWindow)
			dwTemp.getRelationWall(hostwall)
			dwTemp.getRelationWallCenterCurve(hostGraphics)
			Dim pointElem As BIMBaseCS.Geometry.GePoint3d = dwTemp.getPlacementOrigin
			parentHostcenterPt = pointElem.ToCxXYZ()
			Width = dwTemp.Width
			Height = dwTemp.Height
		End If
		hostCurve = TransformCxAndFenbevo.IGecurvetoCxCurve(hostGraphics)
		Dim zheight As Double = parentHostcenterPt.Z
		Dim dwPoint As CXSolidClass.CxXYZ
		' Projecting the placement origin onto the host curve gives the element's position along
		' the wall line.
		dwPoint = hostCurve.GetProjectPt(parentHostcenterPt)
		Dim p1 As CXSolidClass.CxXYZ = hostCurve.Endxyz
		Dim p0 As CXSolidClass.CxXYZ = hostCurve.Starxyz
		' Steps half the width from the projected point toward each end of the host curve. For
		' example, Width 1200 puts endPt 600 toward the curve end and starPt 600 toward the curve
		' start, so the plan line is 1200 long.
		Dim endPt As CXSolidClass.CxXYZ = dwPoint.GetExtendXyz(p1 - dwPoint, Width / 2)
		Dim starPt As CXSolidClass.CxXYZ = dwPoint.GetExtendXyz(p0 - dwPoint, Width / 2)
		' The line runs from the end-side point back to the start-side point, so its Direction
		' points toward the curve start.
		Me.mcdline = New CxLine(endPt, starPt)
		_LineGraphics = TransformCx2DAnd3D.CxCurveToGraphicsBlock(Me.mcdline)
		Dim vecLine As CXSolidClass.CxXYZ = Me.mcdline.Direction
		' Crossing the line direction with the Z axis gives a horizontal unit vector perpendicular
		' to the wall line, which is used to offset the footprint to both faces of the wall.
		Dim vec As CXSolidClass.CxXYZ = (vecLine.CrossProduct(CXSolidClass.CxXYZ.BasisZ)).Normalize
		If Not hostCurve Is Nothing Then
			HostLineGraphics = TransformCx2DAnd3D.CxCurveToGraphicsBlock(hostCurve)
		End If
		If Not hostwall Is Nothing Then
			' If there is no host wall, Ply stays 0 and the footprint below collapses onto the
			' plan line.
			Ply = GetBPValueDbl(hostwall, ProjectConst.BPPropName_Width) '门窗同一主构件 厚度相同
			_host = CptInfoFactory.GetCptInfo(hostwall)
		End If
		' Each corner is offset Ply/2 to one side of an end point, and its Z is forced to 0 so the
		' extrusion starts at the ground plane. For example, Ply 200 puts the corners 100 on each
		' side of the line.
		Dim ptt5 As New CXSolidClass.CxXYZ(endPt.GetExtendXyz(vec, Ply / 2).X, endPt.GetExtendXyz(vec, Ply / 2).Y, 0)
		Dim ptt6 As New CXSolidClass.CxXYZ(endPt.GetExtendXyz(-vec, Ply / 2).X, endPt.GetExtendXyz(-vec, Ply / 2).Y, 0)
		Dim ptt7 As New CXSolidClass.CxXYZ(starPt.GetExtendXyz(vec, Ply / 2).X, starPt.GetExtendXyz(vec, Ply / 2).Y, 0)
		Dim ptt8 As New CXSolidClass.CxXYZ(starPt.GetExtendXyz(-vec, Ply / 2).X, starPt.GetExtendXyz(-vec, Ply / 2).Y, 0)
		Dim curves As New List(Of CptCurve)
		' The edges visit ptt5, ptt7, ptt8, ptt6 and return to ptt5, which forms one closed
		' rectangle: two long sides along the wall and two short sides across it.
		Dim lt1 As New CxLine(ptt5, ptt7)
		Dim lt2 As New CxLine(ptt7, ptt8)
		Dim lt3 As New CxLine(ptt8, ptt6)
		Dim lt4 As New CxLine(ptt6, ptt5)
		Dim loopCurve As New List(Of CxCurve)
		loopCurve.Add(lt1)
		loopCurve.Add(lt2)
		loopCurve.Add(lt3)
		loopCurve.Add(lt4)
		' For an opening the origin height is the middle, so the base is lowered by half the
		' height. For example, origin Z 1550 with Height 2100 gives zheight 500.
		If isOpening = True Then '如果是孔洞，在creaSolid中，显示3D形式
			zheight = zheight - Height / 2
		End If
		' At base 0 a single extrusion of Height is enough. Otherwise the solid from 0 to zheight
		' is subtracted from the solid from 0 to zheight + Height. With zheight 500 and Height
		' 2100, this leaves a solid from 500 to 2600.
		If zheight = 0 Then
			_solid = New CptSolid(CxSolid.CreateByFaceAndDirect(loopCurve, CXSolidClass.CxXYZ.BasisZ * Height))
		Else
			Dim dwBaseSolid As CxSolid = CxSolid.CreateByFaceAndDirect(loopCurve, CXSolidClass.CxXYZ.BasisZ * zheight)
			Dim dwTopSolid As CxSolid = CxSolid.CreateByFaceAndDirect(loopCurve, CXSolidClass.CxXYZ.BasisZ * (zheight + Height))
			_solid = PubModule.BoolUtility.GetDifferenceSolidNotTry(New CptSolid(dwTopSolid), New CptSolid(dwBaseSolid))
		End If

		' The same four edges are wrapped as CptCurve and stored as one loop. Each construction
		' adds exactly one loop to OutLines.
		Dim ptcurve5 As New CptCurve(lt1)
		Dim ptcurve6 As New CptCurve(lt2)
		Dim ptcurve7 As New CptCurve(lt3)
		Dim ptcurve8 As New CptCurve(lt4)
		curves.Add(ptcurve5)
		curves.Add(ptcurve6)
		curves.Add(ptcurve7)
		curves.Add(ptcurve8)
		OutLines.Add(curves)
	End Sub
	''' <summary>
	''' Not assigned anywhere in this class.
	''' </summary>
	Public FramedPly As Double
	Public ReadOnly Property Host() As BaseCptInfo Implements ISubCptInfo.Host
		Get
			Return _host
		End Get
	End Property
	''' <summary>
	''' Set only when the host curve converted to a non-null CxCurve.
	''' </summary>
	Public HostLineGraphics As GraphicsBlock
	Public ReadOnly Property LineGraphics As GraphicsBlock Implements ILineCptInfo.LineGraphics
		Get
			Return _LineGraphics
		End Get
	End Property
	Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
		Get
			Return _solid
		End Get
	End Property

	''' <summary>
	''' Wall thickness read from the host wall's width property, and the footprint's total depth
	''' across the wall.
	''' </summary>
	Public Ply As Double
	''' <summary>
	''' Element width from the door, window or opening, and the length of the plan line.
	''' </summary>
	Public Width As Double

	Protected _LineGraphics As GraphicsBlock
	Protected _solid As CptSolid
	Private _host As BaseCptInfo
	Public OutLines As New List(Of List(Of CptCurve))
	''' <summary>
	''' The plan line centered on the projected origin, running from endPt to starPt.
	''' </summary>
	Public mcdline As CxLine
	Public hostwall As New BPArchWall

	''' <summary>
	''' Rebuilds the host info from hostwall through the same factory call the constructor uses. It
	''' does nothing when hostwall is Nothing.
	''' </summary>
	Public Sub InitHost() Implements ISubCptInfo.InitHost
		If hostwall Is Nothing Then Return
		_host = CptInfoFactory.GetCptInfo(hostwall)
	End Sub

	''' <summary>
	''' Floor data for these elements comes from the element's elevation.
	''' </summary>
	Protected Overrides Sub InitFloorInfo()
		Call GetElementElevation()
	End Sub

End Class

'公方基类
Public MustInherit Class BayWindowCptInfo
	Inherits BaseDoorWindowCptInfo

	''' <summary>
	''' Only forwards to the base constructor. All dimension fields below start at zero or False,
	''' and no constructor in this class sets them.
	''' </summary>
	Public Sub New(ByVal elem As BPObject, ByVal type As String)
		MyBase.New(elem, type)
	End Sub
	Public Point As CXSolidClass.CxXYZ
	Public Rotation As Double
	Public Mirrored As Boolean


	Public topheight As Double = 0   '顶面高度
	Public bottomheight As Double = 0   '底面高度
	Public topBottomHeight As Double = 0  '顶面底面总高度

	Public dzWidth As Double = 0  '吊柱宽度
	Public dzHeight As Double = 0 '吊柱高度


	Public holeHeight As Double = 0   '孔洞高度

	Public holeWidth As Double = 0  '孔洞宽度

	Public isHaveTop As Boolean = False

	Public ydHeight As Double = 0   '洋帽板高度
	Public ydLeftLenght As Double = 0 '洋帽板左边宽度
	Public ydRightLenght As Double = 0 '洋帽板右边宽度

	Public listFace As New List(Of CptFace)   '吊柱柱面
	Public listAllFace As New List(Of CptFace)  '所有面
	Public ydSolid As CptSolid '洋帽板体
	Public BottomSolid As CptSolid '下部封闭体
End Class

'矩形
Public Class RectBayWindowCptInfo
	Inherits BayWindowCptInfo


	''' <summary>
	''' Forwards unchanged, so the rectangular-variant fields keep their zero defaults after
	''' construction.
	''' </summary>
	Public Sub New(ByVal elem As BPObject, ByVal type As String)
		MyBase.New(elem, type)
	End Sub
	Public lenght As Double = 0  '总长度
	Public toplenght As Double = 0  '顶面上部总长度
	Public topwidth As Double = 0   '顶面宽度
	Public bottomlenght As Double = 0
	Public bottomwidth As Double = 0
	Public leftwidth As Double = 0   '左外挑阳台宽度
	Public rightwidth As Double = 0   '右外挑阳台宽度


	Public isHaveLeft As Boolean = False
	Public isHaveRight As Boolean = False

	Public dzlenght As Double = 0  '吊柱长度

	Public x2 As Double = 0   '具体见查表，以下同
	Public x3 As Double = 0
	Public x5 As Double = 0
	Public x6 As Double = 0

	Public sideCount As Double   '侧面个数
	Public sideLenght As Double   '侧面尺寸
End Class
'梯形
Public Class TrapezoidBayWindowCptInfo
	Inherits BayWindowCptInfo



	''' <summary>
	''' Forwards unchanged. The three-part length, top, bottom and hanging-column fields start at
	''' zero.
	''' </summary>
	Public Sub New(ByVal elem As BPObject, ByVal type As String)
		MyBase.New(elem, type)
	End Sub

	Public lenght1 As Double = 0   '长
	Public lenght2 As Double = 0
	Public lenght3 As Double = 0

	Public toplenght1 As Double = 0    '顶部长度
	Public toplenght2 As Double = 0
	Public toplenght3 As Double = 0
	Public topwidth As Double = 0    '顶部宽度

	Public bottomlenght1 As Double = 0    '底部长
	Public bottomlenght2 As Double = 0
	Public bottomlenght3 As Double = 0
	Public bottomwidth As Double = 0     '底部宽
	'吊柱
	Public dzlenght1 As Double = 0
	Public dzlenght2 As Double = 0
	Public dzlenght3 As Double = 0
	Public dzlenght11 As Double = 0
	Public dzlenght22 As Double = 0
	Public dzlenght33 As Double = 0

	Public b As Double = 0
	Public b1 As Double = 0
End Class
'三角
Public Class TriangleBayWindowCptInfo
	Inherits BayWindowCptInfo


	''' <summary>
	''' Forwards unchanged. The two-part length fields start at zero.
	''' </summary>
	Public Sub New(ByVal elem As BPObject, ByVal type As String)
		MyBase.New(elem, type)
	End Sub

	Public lenght1 As Double = 0   '长
	Public lenght2 As Double = 0

	Public toplenght1 As Double = 0    '顶部长度
	Public toplenght2 As Double = 0
	Public topwidth As Double = 0    '顶部宽度

	Public bottomlenght1 As Double = 0    '底部长
	Public bottomlenght2 As Double = 0
	Public bottomwidth As Double = 0     '底部宽

	Public dzlenght1 As Double = 0    '吊柱左边宽度
	Public dzlenght2 As Double = 0
	Public dzlenght11 As Double = 0     '吊柱右边宽度
	Public dzlenght22 As Double = 0

	Public b As Double = 0
	Public b1 As Double = 0

End Class
'拐角1
Public Class CornerBayWindow1CptInfo
	Inherits BayWindowCptInfo


	''' <summary>
	''' Forwards unchanged. The paired length, width and wall-thickness fields start at zero.
	''' </summary>
	Public Sub New(ByVal elem As BPObject, ByVal type As String)
		MyBase.New(elem, type)
	End Sub
	Public lenght1 As Double = 0
	Public width1 As Double = 0
	Public lenght2 As Double = 0
	Public width2 As Double = 0

	Public toplenght1 As Double = 0
	Public topwidth1 As Double = 0
	Public toplenght2 As Double = 0
	Public topwidth2 As Double = 0

	Public bottomlenght1 As Double = 0
	Public bottomwidth1 As Double = 0
	Public bottomlenght2 As Double = 0
	Public bottomwidth2 As Double = 0


	Public leftwidth As Double = 0
	Public rightwidth As Double = 0

	Public dzlenght As Double = 0

	Public holeWidth1 As Double = 0
	Public holeWidth2 As Double = 0

	Public isHaveLeft As Boolean = False
	Public isHaveRight As Boolean = False

	Public x1 As Double = 0

	Public x2 As Double = 0

	Public wallply1 As Double = 0
	Public wallply2 As Double = 0
End Class
'拐角4
Public Class CornerBayWindow4CptInfo
	Inherits BayWindowCptInfo


	''' <summary>
	''' Forwards unchanged. All fields start at zero or False.
	''' </summary>
	Public Sub New(ByVal elem As BPObject, ByVal type As String)
		MyBase.New(elem, type)
	End Sub
	Public lenght As Double = 0

	Public toplenght As Double = 0
	Public topwidth As Double = 0

	Public bottomlenght As Double = 0
	Public bottomwidth As Double = 0

	Public leftwidth As Double = 0
	Public rightwidth As Double = 0

	Public dzlenght As Double = 0


	Public isHaveLeft As Boolean = False
	Public isHaveRight As Boolean = False

	Public x2 As Double = 0

	Public x4 As Double = 0

End Class
'弧窗
Public Class ArcBayWindowCptInfo
	Inherits BayWindowCptInfo


	''' <summary>
	''' Forwards unchanged. The radius, length and area fields start at zero.
	''' </summary>
	Public Sub New(ByVal elem As BPObject, ByVal type As String)
		MyBase.New(elem, type)
	End Sub
	Public lenght1 As Double = 0
	Public radius As Double = 0
	Public topradius As Double = 0
	Public bottomradius As Double = 0

	Public lenght2 As Double = 0


	Public area As Double = 0

	Public toplenght1 As Double = 0
	Public toplenght2 As Double = 0

	Public topwidth As Double = 0


	Public toparea As Double = 0

	Public bottomlenght1 As Double = 0
	Public bottomlenght2 As Double = 0

	Public bottomwidth As Double = 0

	Public bottomarea As Double = 0
	Public leftwidth As Double = 0
	Public rightwidth As Double = 0

	Public dzlenght1 As Double = 0   '吊柱左边距离
	Public dzlenght2 As Double = 0
	Public dzlenght11 As Double = 0
	Public dzlenght22 As Double = 0

	Public dzArea As Double = 0

	Public a As Double = 0
	Public b As Double = 0


End Class
''' <summary>
''' Adds plan-type flags, a bounding box, integer top and bottom heights, and one line-graphics
''' entry on top of the base geometry.
''' </summary>
Public Class DoorWindowCptInfo
	Inherits BaseDoorWindowCptInfo

	Public IsOpening As Boolean
	Public IsFamilyInstance As Boolean
	Public MLCLineGraphics As List(Of OverObjClass)

	''' <summary>
	''' Relies on the base constructor having built the solid, because the bounding box is taken
	''' from it.
	''' </summary>
	Public Sub New(ByVal elem As BPObject, ByVal type As String)
		MyBase.New(elem, type)

		Normal = CXSolidClass.CxXYZ.Zero
		Dim boxSolid As CptSolid = Me.Solid
		Me.Box = boxSolid.Solid.Box
		' Openings set IsOpening. Doors and windows set IsFamilyInstance. The cast results are not
		' used further.
		If elem.className.ToLower = ComponentName.Opening.ToLower Then
			Dim dwTemp As BIMBaseCS.Archi.BPArchOpening = CType(elem, BIMBaseCS.Archi.BPArchOpening)
			IsOpening = True
		ElseIf elem.className.ToLower = ComponentName.Door.ToLower Then
			Dim dwTemp As BIMBaseCS.Archi.BPArchDoor = CType(elem, BIMBaseCS.Archi.BPArchDoor)
			IsFamilyInstance = True
		ElseIf elem.className.ToLower = ComponentName.Window.ToLower Then
			Dim dwTemp As BIMBaseCS.Archi.BPArchWindow = CType(elem, BIMBaseCS.Archi.BPArchWindow)
			IsFamilyInstance = True
		End If
		' CInt rounds to the nearest integer, with ties going to the even value. For example,
		' 2600.4 gives 2600, 2600.5 gives 2600, and 2601.5 gives 2602.
		_upHeight = CInt(Me.Box.Max.Z)
		_downHeight = CInt(Me.Box.Min.Z)

		MLCLineGraphics = New List(Of OverObjClass)
		' A single entry that pairs the plan line with the element's vertical range and its Id.
		MLCLineGraphics.Add(New OverObjClass(Me.LineGraphics, Me.UpHeight, DownHeight, elem.Id))

	End Sub
	Public Normal As CxXYZ
	Public IsRoundDoorWindow As Boolean
End Class

''' <summary>
''' Splits the element's width × height into a door figure and a window figure, each as an area and
''' as formula text.
''' </summary>
Public Class MLCCptInfo
	Inherits DoorWindowCptInfo

	Public SectionType As String

	Public Sub New(ByVal elem As BPObject, ByVal type As String)
		MyBase.New(elem, type)
		Dim dwWidth As Double = 0
		Dim dwHeight As Double = 0
		Dim dwMlcWidth As Double = 0
		Dim dwMlcHeight As Double = 0
		' A door fills only the first size pair and a window only the second, so for any one
		' element at least one product is zero. An opening leaves both pairs at zero.
		If elem.className.ToLower = ComponentName.Opening.ToLower Then
			Dim dwTemp As BIMBaseCS.Archi.BPArchOpening = CType(elem, BIMBaseCS.Archi.BPArchOpening)
			IsOpening = True
		ElseIf elem.className.ToLower = ComponentName.Door.ToLower Then
			Dim dwTemp As BIMBaseCS.Archi.BPArchDoor = CType(elem, BIMBaseCS.Archi.BPArchDoor)
			dwWidth = dwTemp.Width
			dwHeight = dwTemp.Height
			IsFamilyInstance = True
		ElseIf elem.className.ToLower = ComponentName.Window.ToLower Then
			Dim dwTemp As BIMBaseCS.Archi.BPArchWindow = CType(elem, BIMBaseCS.Archi.BPArchWindow)
			dwMlcWidth = dwTemp.Width
			dwMlcHeight = dwTemp.Height
			IsFamilyInstance = True
		End If

		' Each product is divided by 1000 twice. For a 900 × 2100 door, doorArea is 1.89, winArea
		' is 0, and tempMlcArea is 1.89.
		tempMlcArea = (dwWidth * dwHeight + dwMlcWidth * dwMlcHeight) / 1000 / 1000
		' The formula text is built from the same sizes divided by 1000 and formatted with
		' ComponentMath.CTDbl, so it shows the factors behind the matching area.
		tempMlcFormula = "(" & GraphicsMathLib.ComponentMath.CTDbl(dwWidth / 1000) & "×" & GraphicsMathLib.ComponentMath.CTDbl(dwHeight / 1000) & "+" & GraphicsMathLib.ComponentMath.CTDbl(dwMlcWidth / 1000) & "×" & GraphicsMathLib.ComponentMath.CTDbl(dwMlcHeight / 1000)
		doorArea = dwWidth * dwHeight / 1000 / 1000
		doorFormula = "(" & GraphicsMathLib.ComponentMath.CTDbl(dwWidth / 1000) & "×" & GraphicsMathLib.ComponentMath.CTDbl(dwHeight / 1000)
		winArea = dwMlcWidth * dwMlcHeight / 1000 / 1000
		winFormula = "(" & GraphicsMathLib.ComponentMath.CTDbl(dwMlcWidth / 1000) & "×" & GraphicsMathLib.ComponentMath.CTDbl(dwMlcHeight / 1000)
	End Sub
	Public tempMlcArea As Double = 0
	Public tempMlcFormula As String = ""
	Public doorArea As Double = 0
	Public doorFormula As String = ""
	Public winArea As Double = 0
	Public winFormula As String = ""

End Class
