' Builds a DC component from a model element's solid. It works out the bottom face and the
' formwork faces, which are all faces except the top and bottom. From the bottom face it derives
' the module length and the plan area. Concrete grade values are filled only when InitTQD runs, so
' TQD and KSDJ read -1, and IsMsx reads False, until then. Host is exposed but left unassigned
' here.
Imports BIMBaseCS.Core
Imports BIMBaseCS.Data
Imports CXSolidClass

Public Class DCCptInfo
    Inherits BaseCptInfo
    Implements ISubCptInfo
    Implements ITQDCptInfo
    Implements ISolidCptInfo

    Public BottomFace As CptFace
    Public DCSolid As CptSolid
    Public ExtendWidth As Double '凹类构件面积比构件线长多出的宽度 AreaGraphics.Area/Graphics.Len
    Public HostType As String


    Public Material As String


    Public ModuleFaces As New List(Of CptFace)

    Public ModuleLen As Double 'DC的模长
    Public Ply As Double

    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)

        ' DCSolid and _solid are both built from the same element solid.
        Dim elemSolid = GetSolid(elem, "")
        If elemSolid IsNot Nothing Then
            DCSolid = New CptSolid(elemSolid)
            _solid = New CptSolid(elemSolid)
            Box = elemSolid.Box
            _upHeight = Box.Max.Z
            _downHeight = Box.Min.Z
            Ply = _upHeight - _downHeight
        Else
            ' Without a solid only the top height is read, from DCHeight, and BottomFace stays
            ' Nothing.
            _upHeight = GetBPValueDbl(elem, "DCHeight")
        End If

        '捕集线和底面区域获取
        GetBottomFace()

        '凹类DC多出的宽度
        If BottomFace IsNot Nothing Then
            '求底面线长
            For Each curve In BottomFace.Face.LoopList
                ' The module length is the sum of the lengths of every loop curve of the bottom
                ' face, so a 300×200 rectangular base gives 1000.
                ModuleLen += curve.CalcDistance
            Next

            '求区域
            Dim areaObj = CalcTransform.TransformFaceToAreaGraphy(BottomFace.Face)
            If areaObj IsNot Nothing Then
                ' The plan area is the bottom face projected to area graphics; if that conversion
                ' fails, _areaGraphics is not set.
                _areaGraphics = areaObj.areaObj
            End If

            '求底面的法向与z轴夹角,用于近似计算凹类构件的扩充宽度
            Dim bottomNormal = BottomFace.ComputeNormal
            Dim angle As Double = -1
            angle = bottomNormal.GetTowVectorAngle(CxXYZ.BasisZ)
            If angle > 90 Then
                angle = 180 - angle
            End If
        End If
    End Sub

    '获取DC的底面面
    Private Function GetBottomFace()
        ' With no solid, BottomFace and ModuleFaces stay unset or empty.
        If _solid Is Nothing Then
            Return False
        Else
            BottomFace = CalcGeometry3D.GetSolidBottomFace(_solid, False)
        End If

        '获取模板面
        Dim dcTopFace = CalcGeometry3D.GetSolidTopFace(_solid, False)
        Dim allFaces As New List(Of CptFace)
        If BottomFace IsNot Nothing Then
            allFaces.Add(BottomFace)
        End If

        ' A face is skipped when it matches the bottom face or the top face by IsSameFace; each
        ' remaining face becomes a formwork face.
        For Each face In _solid.Faces
            Dim loop_bo As Boolean = False
            For Each existFace In allFaces
                If face.IsSameFace(existFace) Then
                    loop_bo = True
                    Exit For
                End If
            Next
            If loop_bo Then
                Continue For
            End If

            If dcTopFace IsNot Nothing Then
                If face.IsSameFace(dcTopFace) Then
                    loop_bo = True
                End If
                If loop_bo Then
                    Continue For
                End If
            End If
            ModuleFaces.Add(face)
        Next


    End Function

    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property

    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        ' GetTQD fills the four backing fields by reference.
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub

    Private _hntType As String = String.Empty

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

    Private _isMsx As Boolean = False
    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Public Sub InitHost() Implements ISubCptInfo.InitHost

    End Sub

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub

    Private _solid As CptSolid
    Private _host As BaseCptInfo 'DC所属宿主


End Class
