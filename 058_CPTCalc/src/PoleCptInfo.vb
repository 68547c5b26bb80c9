' Builds the calculation record for a vertical or slanted member element. The constructor reads
' the supporting point, the QTZ material and ZJHeight properties, then orders the two axis
' endpoints by Z and tests whether the axis is slanted. From these it derives the solid, bounding
' box, top and bottom heights, length, angle and outline class, and the later steps depend on that
' order. The interface properties return cached fields; the ITQDCptInfo values hold only their
' defaults until InitTQD runs. ConstructGZZMYCAreaObj draws a closed plan outline around Point,
' with its shape picked by MYCType, so Point, xVal and yVal must be set before it is called.
Imports BimBaseLib
Imports BIMBaseCS.Data
Imports BIMBaseNet
Imports CadLib
Imports GraphicsMathLib
Imports BIMBaseNet.ProjectUtility
Imports BIMBaseNet.Model
Imports BIMBaseNet.DB.Struct
Imports CXSolidClass
Imports DBOperating
Imports BIMBaseNet.DB.Archi

Public Class PoleCptInfo
    Inherits BaseCptInfo
    Implements ISubCptInfo
    Implements ITQDCptInfo
    Implements IXGCptInfo
    Implements ISolidCptInfo
    Implements ISupportingPoint

    ''' <summary>
    ''' Set first from the plan outline by GetElemAreaType; the constructor then forces AreaType.异形
    ''' for BTKey.柱 and BTKey.排水口 elements whose top and bottom faces differ in area.
    ''' </summary>
    Public AreaType As AreaType
    Public IsFamilyInstance As Boolean = True
    ''' <summary>
    ''' True when the axis between the two endpoints is not parallel to Z within tolerance 0.025;
    ''' IsSlanted copies it, and GetPoleAngle reads IsSlanted.
    ''' </summary>
    Public IsSlantedColumn As Boolean
    Public BoadySolid As CptSolid
    Public ExtensionNum As Integer
    Public IsMYC As Boolean = False
    Public isReal As Boolean = False
    Public IsSameUD As Boolean
    Public IsSlanted As Boolean
    Public TopFlat As Boolean = True
    Public Angle As Double = 0
    Public Material As String
    Public QTZMaterial As String
    Public IsDLZ As Boolean

    Public mycHeight As Double
    Public mycInterval As Double
    Public MYCType As MYCType = MYCType.Invalid
    Public mycWidth As Double
    Public Obj1 As GraphicsBlock
    Public Obj2 As GraphicsBlock
    ''' <summary>
    ''' Origin and rotation centre for every MYC outline; each outline is placed relative to it.
    ''' </summary>
    Public Point As PointDouble
    Private _SupportingPoint As String
    Public XgAreaGraphy As GraphicsBlock
    Private _xgSolid As CptSolid
    Public IsNotStanderXG As Boolean = False
    Private _cxSolid As CptSolid
    ''' <summary>
    ''' xVal and yVal are the full outline sizes along X and Y, and they are halved to reach the
    ''' corners from Point; zjHeight stays 0 unless the ZJHeight property is non-empty.
    ''' </summary>
    Public xVal, yVal, zjHeight As Double
    Private _hntType As String = String.Empty
    Private _host As BaseCptInfo
    Private _isMsx As Boolean = False
    ''' <summary>
    ''' -1 marks that InitTQD has not yet passed these fields to GetTQD.
    ''' </summary>
    Private _ksdj As Integer = -1
    Private _tqd As Integer = -1
    Private IsMirrored As Boolean
    Private Rotation As Double

    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        _SupportingPoint = BaseDBOClass.GetProperValue(elem, BTKey.SupportingPoint)

        QTZMaterial = BaseDBOClass.GetProperValue(elem, BTKey.QTZMaterial)
        If BaseDBOClass.GetProperValue(elem, BTKey.ZJHeight) <> "" Then
            zjHeight = CDbl(BaseDBOClass.GetProperValue(elem, BTKey.ZJHeight))
        End If

        Dim sx As Double = GetBPValueDbl(elem, BTKey.StartX)
        Dim sy As Double = GetBPValueDbl(elem, BTKey.StartY)
        Dim sz As Double = GetBPValueDbl(elem, BTKey.StartZ)
        Dim ex As Double = GetBPValueDbl(elem, BTKey.EndX)
        Dim ey As Double = GetBPValueDbl(elem, BTKey.EndY)
        Dim ez As Double = GetBPValueDbl(elem, BTKey.EndZ)
        Dim spt As New CXSolidClass.CxXYZ(sx, sy, sz)
        Dim t1 As New CXSolidClass.CxXYZ(ex, ey, ez)
        ' c1 is the higher endpoint and c2 the lower one; for start Z 0 and end Z 3000, c1 is the
        ' end and c2 is the start. When sz = ez both refer to t1, so the line has zero length.
        Dim c1 As CXSolidClass.CxXYZ = If(sz > ez, spt, t1)
        Dim c2 As CXSolidClass.CxXYZ = If(sz < ez, spt, t1)
        Dim l As New CXSolidClass.CxLine(c1, c2)
        IsSlantedColumn = Not (c1 - c2).IsParallelVector(CXSolidClass.CxXYZ.BasisZ, 0.025)
        IsSlanted = IsSlantedColumn
        ' Must run after IsSlanted is assigned, because GetPoleAngle returns 0 unless IsSlanted is
        ' true.
        Angle = GetPoleAngle(l)
        ' Solid and Box are set only when GetSolid yields a solid, and the equal-Z branch below
        ' reads Box.
        Dim sd = Me.GetSolid(CType(elem, BPGraphicElement), type)
        If sd IsNot Nothing Then
            _cxSolid = New CptSolid(sd)
            Me.Box = sd.Box
        End If


        ' Level endpoints (including the sz = ez case above) take the heights from the solid's
        ' box; otherwise the endpoint Z values give them, e.g. 3000 up and 0 down for a height of
        ' 3000.
        If c1.Z = c2.Z Then
            _upHeight = Box.Max.Z
            _downHeight = Box.Min.Z
        Else
            _upHeight = c1.Z
            _downHeight = c2.Z
        End If
        Me.Height = Me.UpHeight - Me.DownHeight

        ' Must precede GetElemAreaType, which classifies this outline through AreaGraphics.
        _areaGraphics = Me.GetComponentAreaGraphy(sd)
        AreaType = GetElemAreaType()

        ' A slanted axis with nonzero length uses the true axis length: from (0,0,0) to
        ' (400,0,3000) this gives about 3026.5 instead of the vertical 3000.
        If IsSlantedColumn AndAlso l.CalcDistance() > 0 Then
            Me.Height = l.CalcDistance()
        Else
            Me.Height = Me.UpHeight - Me.DownHeight
        End If

        Dim bf = CalcGeometry3D.GetSolidBottomFace(sd, False)
        Dim tf = CalcGeometry3D.GetSolidTopFace(sd, False)
        If bf Is Nothing OrElse tf Is Nothing Then
            IsSameUD = False
        Else
            ' Top and bottom faces count as equal when their areas differ by less than 0.002; if
            ' either face is missing, they count as different.
            IsSameUD = Math.Abs(bf.Area - tf.Area) < 0.002
        End If

        If type = BTKey.柱 OrElse type = BTKey.排水口 Then
            If Not IsSameUD Then
                AreaType = CPTCalc.AreaType.异形
            End If
        End If


    End Sub

    ''' <summary>
    ''' Turns the axis into a graphics block and takes the factor xs from GetGirderXS; the result is
    ''' acos(1/xs) in degrees, e.g. xs = 2 gives 60. It returns 0 for a non-slanted axis or when the
    ''' conversion fails.
    ''' </summary>
    Private Function GetPoleAngle(line As CXSolidClass.CxLine) As Double

        If IsSlanted Then
            Dim obja = TransformCx2DAnd3D.CxCurveToGraphicsBlock(line)
            If obja Is Nothing Then
                Return 0.0
            End If
            Dim xs = GetGirderXS(obja, line)
            Dim jd = System.Math.Acos(1 / xs) * 180 / System.Math.PI
            Return jd

        Else
            Return 0
        End If

    End Function

#Region "接口实现"
    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property
    ''' <summary>
    ''' GetTQD receives the four backing fields, which the ITQDCptInfo properties below then return.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub
    Public ReadOnly Property Host As BaseCptInfo Implements ISubCptInfo.Host
        Get
            Return _host
        End Get
    End Property
    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property
    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property
    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property
    Public ReadOnly Property XGSolid As CptSolid Implements IXGCptInfo.XGSolid
        Get
            Return _xgSolid
        End Get

    End Property
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _cxSolid
        End Get
    End Property
    Public ReadOnly Property SupportingPoint As String Implements ISupportingPoint.SupportingPoint
        Get
            Return _SupportingPoint
        End Get
    End Property
    Public Sub InitHost() Implements ISubCptInfo.InitHost

    End Sub

#End Region
#Region ""
    ''' <summary>
    ''' 获取主梁柱的所有外表面面
    ''' </summary>
    Public Function GetPoleMoudle() As List(Of CptFace)
        ' Returns Nothing when there is no solid. Faces with IsPlanarFace = 0 are kept without a
        ' normal test. Planar faces are kept unless their normal Z is within 0.00001 of +1 or -1,
        ' so a face with normal (0,0,-1) is dropped and one with (1,0,0) is kept.
        If Solid Is Nothing Then
            Return Nothing
        End If
        Dim faces As New List(Of CptFace)
        For Each face In Solid.Faces
            If face.IsPlanarFace = 0 Then
                faces.Add(face)
            Else
                Dim no = face.ComputeNormal()
                If Math.Abs(no.Z + 1) > 0.00001 AndAlso Math.Abs(no.Z - 1) > 0.00001 Then
                    faces.Add(face)
                End If

            End If


        Next
        Return faces
    End Function
#End Region

#Region "构造梁柱明业窗、明筋混凝土处理三面包房、四面包房面积轮廓"
    ''' <summary>
    ''' The parameter mycWidth shadows the field of the same name, so the field is not read here;
    ''' MYCType.Invalid or any other value returns Nothing.
    ''' </summary>
    Public Function ConstructGZZMYCAreaObj(mycWidth As Double) As GraphicsBlock
        Select Case MYCType
            Case MYCType.SingleSide
                Return ConstructGZZMYCAreaObj1(mycWidth)
            Case MYCType.Slotted
                Return ConstructGZZMYCAreaObj2(mycWidth)
            Case MYCType.L
                Return ConstructGZZMYCAreaObj3(mycWidth)
            Case MYCType.T
                Return ConstructGZZMYCAreaObj4(mycWidth)
            Case MYCType.Cross
                Return ConstructGZZMYCAreaObj5(mycWidth)
            Case Else
                Return Nothing
        End Select
    End Function
#Region "单面"
    ''' <summary>
    ''' Closed five-point rectangle widened by mycWidth on the +X side only. With Point (0,0), xVal
    ''' 400, yVal 600 and mycWidth 100 it runs (-200,-300), (300,-300), (300,300), (-200,300) and
    ''' back to the start, before rotation by Rotation about Point.
    ''' </summary>
    Private Function ConstructGZZMYCAreaObj1(mycWidth As Double) As GraphicsBlock


        Dim pts(4) As PointDouble
        Dim hstr As Double = xVal / 2
        Dim wstr As Double = yVal / 2

        pts(0) = New PointDouble(Point.X - hstr, Point.Y - wstr)
        pts(1) = New PointDouble(pts(0).X + xVal + mycWidth, pts(0).Y)
        pts(2) = New PointDouble(pts(1).X, pts(1).Y + yVal)
        pts(3) = New PointDouble(pts(0).X, pts(2).Y)
        pts(4) = pts(0)
        For i = 0 To pts.Length - 1
            ComponentMath.RotatePoint(pts(i), Rotation, Point)
        Next
        Dim tmpObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pts)

        Return tmpObj
    End Function
#End Region

#Region "开槽"
    ''' <summary>
    ''' Widened by mycWidth on both X sides; with the same numbers X spans -300 to 300, i.e. xVal +
    ''' 2·mycWidth.
    ''' </summary>
    Private Function ConstructGZZMYCAreaObj2(mycWidth As Double) As GraphicsBlock

        Dim pts(4) As PointDouble
        Dim hstr As Double = xVal / 2
        Dim wstr As Double = yVal / 2

        pts(0) = New PointDouble(Point.X - hstr - mycWidth, Point.Y - wstr)
        pts(1) = New PointDouble(pts(0).X + xVal + mycWidth * 2, pts(0).Y)
        pts(2) = New PointDouble(pts(1).X, pts(1).Y + yVal)
        pts(3) = New PointDouble(pts(0).X, pts(2).Y)
        pts(4) = pts(0)
        For i = 0 To pts.Length - 1
            ComponentMath.RotatePoint(pts(i), Rotation, Point)
        Next
        Dim tmpObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pts)

        Return tmpObj
    End Function
#End Region

#Region "L"

    ''' <summary>
    ''' L outline: a strip of width mycWidth on the +X side plus one on the -Y side (the +Y side
    ''' when mirrored). Unmirrored with Point (0,0), 400, 600, 100 it gives (-200,300), (300,300),
    ''' (300,-300), (200,-300), (200,-400), (-200,-400) and closes.
    ''' </summary>
    Private Function ConstructGZZMYCAreaObj3(mycWidth As Double) As GraphicsBlock


        Dim pts(6) As PointDouble
        Dim hstr As Double = xVal / 2
        Dim wstr As Double = yVal / 2
        If IsMirrored Then
            pts(0) = New PointDouble(Point.X - hstr, Point.Y - wstr)
            pts(1) = New PointDouble(pts(0).X + xVal + mycWidth, pts(0).Y)
            pts(2) = New PointDouble(pts(1).X, pts(1).Y + yVal)
            pts(3) = New PointDouble(pts(2).X - mycWidth, pts(2).Y)
            pts(4) = New PointDouble(pts(3).X, pts(3).Y + mycWidth)
            pts(5) = New PointDouble(pts(0).X, pts(4).Y)
            pts(6) = pts(0)
        Else

            pts(0) = New PointDouble(Point.X - hstr, Point.Y + wstr)
            pts(1) = New PointDouble(pts(0).X + xVal + mycWidth, pts(0).Y)
            pts(2) = New PointDouble(pts(1).X, pts(1).Y - yVal)
            pts(3) = New PointDouble(pts(2).X - mycWidth, pts(2).Y)
            pts(4) = New PointDouble(pts(3).X, pts(3).Y - mycWidth)
            pts(5) = New PointDouble(pts(0).X, pts(4).Y)
            pts(6) = pts(0)
        End If


        For i = 0 To pts.Length - 1
            ComponentMath.RotatePoint(pts(i), Rotation, Point)
        Next

        Dim tmpObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pts)
        Return tmpObj
    End Function
#End Region

#Region "T"
    ''' <summary>
    ''' T outline: strips on both X sides and on the -Y side (the +Y side when mirrored). Unmirrored
    ''' with the same numbers it gives (-200,-300), (-200,-400), (200,-400), (200,-300), (300,-300),
    ''' (300,300), (-300,300), (-300,-300) and closes.
    ''' </summary>
    Private Function ConstructGZZMYCAreaObj4(mycWidth As Double) As GraphicsBlock


        Dim pts(8) As PointDouble
        Dim hstr As Double = xVal / 2
        Dim wstr As Double = yVal / 2
        If IsMirrored Then
            pts(0) = New PointDouble(Point.X - hstr, Point.Y + wstr)
            pts(1) = New PointDouble(pts(0).X, pts(0).Y + mycWidth)
            pts(2) = New PointDouble(pts(1).X + xVal, pts(1).Y)
            pts(3) = New PointDouble(pts(2).X, pts(0).Y)
            pts(4) = New PointDouble(pts(3).X + mycWidth, pts(3).Y)
            pts(5) = New PointDouble(pts(4).X, pts(4).Y - yVal)
            pts(6) = New PointDouble(pts(0).X - mycWidth, pts(5).Y)
            pts(7) = New PointDouble(pts(6).X, pts(0).Y)
            pts(8) = pts(0)
        Else

            pts(0) = New PointDouble(Point.X - hstr, Point.Y - wstr)
            pts(1) = New PointDouble(pts(0).X, pts(0).Y - mycWidth)
            pts(2) = New PointDouble(pts(1).X + xVal, pts(1).Y)
            pts(3) = New PointDouble(pts(2).X, pts(0).Y)
            pts(4) = New PointDouble(pts(3).X + mycWidth, pts(3).Y)
            pts(5) = New PointDouble(pts(4).X, pts(4).Y + yVal)
            pts(6) = New PointDouble(pts(0).X - mycWidth, pts(5).Y)
            pts(7) = New PointDouble(pts(6).X, pts(0).Y)
            pts(8) = pts(0)


        End If


        For i = 0 To pts.Length - 1
            ComponentMath.RotatePoint(pts(i), Rotation, Point)
        Next
        Dim tmpObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pts)


        Return tmpObj
    End Function
#End Region

#Region "十"
    ''' <summary>
    ''' Cross outline: a strip of width mycWidth on all four sides, without the corner squares. With
    ''' the same numbers it passes through (-200,-400), (200,-400), (300,-300), (300,300),
    ''' (200,400), (-200,400) and (-300,300) over 12 vertices plus the closing point.
    ''' </summary>
    Private Function ConstructGZZMYCAreaObj5(mycWidth As Double) As GraphicsBlock


        Dim pts(12) As PointDouble
        Dim hstr As Double = xVal / 2
        Dim wstr As Double = yVal / 2
        pts(0) = New PointDouble(Point.X - hstr, Point.Y - wstr)
        pts(1) = New PointDouble(pts(0).X, pts(0).Y - mycWidth)
        pts(2) = New PointDouble(pts(1).X + xVal, pts(1).Y)
        pts(3) = New PointDouble(pts(2).X, pts(0).Y)
        pts(4) = New PointDouble(pts(3).X + mycWidth, pts(3).Y)
        pts(5) = New PointDouble(pts(4).X, pts(4).Y + yVal)
        pts(6) = New PointDouble(pts(3).X, pts(5).Y)
        pts(7) = New PointDouble(pts(6).X, pts(6).Y + mycWidth)
        pts(8) = New PointDouble(pts(0).X, pts(7).Y)
        pts(9) = New PointDouble(pts(8).X, pts(6).Y)
        pts(10) = New PointDouble(pts(9).X - mycWidth, pts(9).Y)
        pts(11) = New PointDouble(pts(10).X, pts(0).Y)
        pts(12) = pts(0)

        For i = 0 To pts.Length - 1
            ComponentMath.RotatePoint(pts(i), Rotation, Point)
        Next
        Dim tmpObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pts)
        Return tmpObj
    End Function
#End Region


#End Region

    Protected Overrides Sub InitFloorInfo()
        ' Elevation for this element comes from the base GetElementElevation.
        GetElementElevation()
    End Sub

    ''' <summary>
    ''' A CalcArea success means 矩形, and the size outputs are discarded. Otherwise a UnionBlock with
    ''' exactly two parts whose data(1) and data(2) are both ArcBlock gives 圆柱; every other shape
    ''' gives 异形.
    ''' </summary>
    Private Function GetElemAreaType() As AreaType
        Dim f = AreaGraphics
        Dim width As Double
        Dim height As Double
        Dim area As Double
        If CalcArea(f, height, width, area) Then
            Return AreaType.矩形
        Else
            If TypeOf AreaGraphics Is CadLib.UnionBlock Then
                If CType(AreaGraphics, CadLib.UnionBlock).data.Count = 2 Then

                Else
                    Return AreaType.异形

                End If
                Dim c2 = CType(CType(AreaGraphics, CadLib.UnionBlock).data(1), CadLib.GraphicsBlock)
                Dim c3 = CType(CType(AreaGraphics, CadLib.UnionBlock).data(2), CadLib.GraphicsBlock)
                Return If((TypeOf c2 Is ArcBlock) AndAlso (TypeOf c3 Is ArcBlock), AreaType.圆柱, AreaType.异形)
            Else
                Return AreaType.异形
            End If
        End If

    End Function

End Class
