' Builds info for a step element from its solid: the box, rounded heights, volume, the top faces
' and an area outline merged from them. A template area is summed from the non-horizontal faces.
' The TQD values start at -1, -1, False and an empty string, and change only when InitTQD calls
' GetTQD. GetStepAreaObj reads TopFaces, so the constructor must set TopFaces before calling it.
Imports BIMBaseCS.Data
Imports CadLib
Imports CXSolidClass
Imports GraphicsMathLib

Public Class StepCptInfo
    Inherits BaseCptInfo
    Implements ILineCptInfo, ITQDCptInfo, ISolidCptInfo, ISolidsCptInfo

    Private _solids As New List(Of CptSolid)
    Public Material As String
    Public IsFloor As Boolean '是否楼板
    Public IsFamilyInstance As Boolean
    Public IsLineCpt As Boolean
    Public IsStairs As Boolean  '是否楼梯构件
    Public IsSlabEdge As Boolean
    Public TopFaces As List(Of CptFace)
    Public OpenFaces As List(Of CptFace)
    Public SideFaces As List(Of CptFace)
    Public TemplateFaces As List(Of CptFace)
    Public TemplateArea As Double = 0
    Public RisersArea As Double = 0
    Private _LineGraphics As GraphicsBlock
    Public Curve As CptCurve
    Public StepCount As Integer = 0
    Public StepHeight As Double = 0
    Public StepWidth As Double = 0
    Public lowestHeight As Double = 0
    Public StructureDeep As Double = 0
    Public stepSideArea As Double = 0

    Public Volume As Double = 0
    Public StairsRuns As List(Of StairsRunCptInfo)
    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Me._tqd = -1
        Me._ksdj = -1
        Me._hntType = String.Empty
        Me._isMsx = False
        Me.IsFloor = False '是否楼板
        Me.IsStairs = False  '是否楼梯构件
        ' IsSlabEdge starts True, while IsFloor and IsStairs start False.
        Me.IsSlabEdge = True

        Dim solid As CxSolid = GetSolid(elem, "")
        If Not solid Is Nothing Then
            Me._solid = New CptSolid(solid)
            Me.Box = solid.Box
            Me._upHeight = CInt(Me.Box.Max.Z)
            Me._downHeight = CInt(Me.Box.Min.Z)

            Me.Volume = solid.Volume

            Me.TopFaces = CalcGeometry3D.GetSolidTopFaces(Me._solid, False)

            Me._areaGraphics = GetStepAreaObj()
        End If
        ' SideFaces is always an empty list after construction.
        Me.SideFaces = New List(Of CptFace)
        ' This runs even without a solid: it returns 0, and TemplateFaces becomes an empty list
        ' because a Nothing ByRef argument is replaced.
        Me.TemplateArea = GetTemplateArea(solid, Me.TemplateFaces)
    End Sub


    ''' <summary>
    ''' Skips faces whose normal lies within PRECISION of +Z or -Z, then sums the remaining faces
    ''' except the single largest one, which is held in top and never added. For side faces of area
    ''' 5, 8 and 3 in that order, it holds 5, then adds 5 and holds 8, then adds 3. The result is 8,
    ''' with the faces of area 5 and 3 in colFace.
    ''' </summary>
    Private Function GetTemplateArea(solid As CxSolid, ByRef colFace As List(Of CptFace)) As Double
        If colFace Is Nothing Then
            colFace = New List(Of CptFace)
        End If
        If solid Is Nothing Then Return 0
        Dim res As Double = 0
        Dim bottom As CptFace = Nothing
        Dim top As CptFace = Nothing
        For Each f In solid.Faces
            If f.ComputeNormal(Nothing).GetTowVectorAngle(CxXYZ.BasisZ) < PRECISION OrElse
                Math.Abs(f.ComputeNormal(Nothing).GetTowVectorAngle(CxXYZ.BasisZ) - Math.PI) < PRECISION Then
            Else
                If top Is Nothing Then
                    top = New CptFace(f)
                Else
                    If top.Area < f.Area Then
                        colFace.Add(top)
                        res += top.Area
                        top = New CptFace(f)

                    Else
                        res += f.Area
                        colFace.Add(New CptFace(f))
                    End If
                End If
            End If
        Next
        Return res
    End Function

    Public ReadOnly Property LineGraphics As GraphicsBlock Implements ILineCptInfo.LineGraphics
        Get
            Return Me._LineGraphics
        End Get
    End Property

    Private _tqd As Integer
    Private _ksdj As Integer
    Private _hntType As String
    Private _isMsx As Boolean

    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return Me._tqd
        End Get
    End Property
    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return Me._ksdj
        End Get
    End Property
    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return Me._isMsx
        End Get
    End Property
    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return Me._hntType
        End Get
    End Property

    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(Me._tqd, Me._ksdj, Me._isMsx, Me._hntType)
    End Sub

    Private _solid As CptSolid
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return Me._solid
        End Get
    End Property

    Public ReadOnly Property Solids As List(Of CptSolid) Implements ISolidsCptInfo.Solids
        Get
            Return Me._solids
        End Get
    End Property

    ''' <summary>
    ''' Draws every top face into one GraphicsBlockDataClass, so their outlines share one key set.
    ''' CloseClassNew then searches those keys for closed loops. The first entry of cla, as filled
    ''' by GetMaxCloseArea, is converted to the returned UnionBlock.
    ''' </summary>
    Private Function GetStepAreaObj()
        Dim faces As List(Of CptFace) = Me.TopFaces
        Dim forceGB As New GraphicsBlockDataClass
        Dim cla() As Collection = Nothing

        For Each f As CptFace In faces
            Dim rdObj As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy1(f)   '处理单个面和得到关键点
            forceGB.DrawObj(rdObj, 1)      '显示面区域，生成轮廓线
        Next

        Dim bls As CloseClassNew = New CloseClassNew        '生成类

        bls.SetData(forceGB.Tkeylist, forceGB.BlockInfoDic)     '输入搜索信息
        bls.GetMaxCloseArea(cla, Nothing)                         '获取最大闭环
        Dim blok As UnionBlock = Nothing
        bls.UnionPsToUnion(cla(0), blok)                        '将最大闭环转为块数据

        Return blok
    End Function


    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub

End Class
