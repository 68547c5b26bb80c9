' Builds a stair record from a BIM element. It reads scalar dimensions through FieldNameDic keys
' and parses the JSON run description to set the stair type and step counts. It then takes the
' element's outer solid and its list of component solids. From the outer solid it derives the
' bounding box, a scaled volume, and a plan outline: the largest of the upward-facing planar
' faces. The TQD values stay at -1, -1, False and empty until InitTQD calls GetTQD. StairsRuns and
' StairsLandings start empty and are not filled by this class.
Imports BIMBaseCS.Data
Imports GraphicsMathLib
Imports System.Runtime.Serialization
Imports CXSolidClass
Imports BIMBaseNet.DB.Struct
Imports CxGeometryLib
Imports BIMBaseNet

Public Class StairsCptInfo : Inherits BaseCptInfo : Implements ISolidCptInfo, ISolidsCptInfo, ITQDCptInfo

    Public HaveLanding As Boolean = False
    Public IsSketched As Boolean = False
    Public IsStairs As Boolean = False

    Public StairsRuns As New List(Of StairsRunCptInfo)
    Public StairsLandings As New List(Of StairsLandingCptInfo)

    ''' <summary>
    ''' Set only when an outer solid exists, as that solid's volume divided by 1000 three times.
    ''' </summary>
    Public Volume As Double

   
    Private _solids As New List(Of CptSolid)
    Private _solid As CptSolid
    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property
    Public ReadOnly Property Solids As List(Of CptSolid) Implements ISolidsCptInfo.Solids
        Get
            Return _solids
        End Get
    End Property

    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property
    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property

    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property
    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property

    ''' <summary>
    ''' Hands the four backing fields to the inherited GetTQD; call it before reading TQD, KSDJ,
    ''' IsMsx or hntType.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub
    Public Width As Double
    Public StrudDeep As Double
    Public TreadWidth As Double
    Public PracticalWidth As Double
    Public TreadHeight As Double
    Public TreadCount As Integer
    Public TreadCount1 As Integer
    Public ClearWidthOfStairwell As Double
    Public HorizontalLength As Double
    Public StepNum1 As Integer
    Public StepNum2 As Integer
    Public StairsType As StairClass.StairsType

    Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        Me.Height = GetBPValueDbl(elem, FieldNameDic("单梯跑高度"))
        Me.Width = GetBPValueDbl(elem, FieldNameDic("楼梯跨度"))
        Me.TreadWidth = GetBPValueDbl(elem, FieldNameDic("踏步宽度"))
        TreadHeight = GetBPValueDbl(elem, FieldNameDic("踏步高度"))
        ClearWidthOfStairwell = GetBPValueDbl(elem, FieldNameDic("梯井宽度"))

        HorizontalLength = GetBPValueDbl(elem, FieldNameDic("水平长度"))

        Dim solidOuter As CxSolid
        Try
            ' The JSON is read from the element's step-info field and deserialized into the
            ' StepInfos contract below.
            Dim cc = JsonHelper.JsonToT(Of StepInfos)(GetBPValueStr(elem, FieldNameDic("独立梯段信息")))
            ' A null result or a missing Step list leaves StairsType at its default and both step
            ' counts at 0.
            If cc IsNot Nothing AndAlso cc.Step IsNot Nothing Then
                If cc.Step.Count = 1 Then
                    StairsType = StairClass.StairsType.单跑
                    StepNum1 = cc.Step(0).Num
                ElseIf cc.Step.Count = 2 Then
                    StairsType = StairClass.StairsType.双跑
                    StepNum1 = cc.Step(0).Num
                    StepNum2 = cc.Step(1).Num
                ElseIf cc.Step.Count = 3 Then
                    StairsType = StairClass.StairsType.拐角
                    StepNum1 = cc.Step(0).Num
                    StepNum2 = cc.Step(2).Num
                End If

            End If
        Catch ex As Exception

        End Try

        IsStructure = False
        ' Both casts are outside the Try, so an element that is not a BPGraphicElement throws
        ' here.
        solidOuter = GetSolid(DirectCast(elem, BPGraphicElement), type)
        _solids = GetCPTSolids(DirectCast(elem, BPGraphicElement))
        ' Without an outer solid, _solid, Box, Volume and _areaGraphics are left unset.
        If solidOuter IsNot Nothing Then
            _solid = New CptSolid(solidOuter)
            Box = solidOuter.Box
            ' For example, a solid volume of 2.4e9 gives a Volume of 2.4.
            Volume = _solid.Volume / 1000 / 1000 / 1000
            Dim leftPath As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
            For Each face As CxFace In solidOuter.Faces
                If TypeOf face Is CxPlanarFace Then
                    Dim planarFace As CxPlanarFace = TryCast(face, CxPlanarFace)
                    ' Only planar faces whose normal has a positive Z, that is, faces pointing
                    ' upward, add their loops as candidate area graphics.
                    If planarFace.ComputeNormal(Nothing).Z > 0 Then
                        leftPath.Add(CalcTransform.TransformFaceToAreaGraphy(planarFace.LoopList))
                    End If
                End If
            Next
            ' Of the collected upward faces, GetMaxAreaGraphy picks the graphic with the largest
            ' area as the stair's plan outline.
            _areaGraphics = LayerObjectClass.GetMaxAreaGraphy(PubModule.CadObj, leftPath)
        End If

    End Sub

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub

    ''' <summary>
    ''' Data contract for deserializing the JSON run description; Step holds one entry per run and
    ''' starts as an empty list.
    ''' </summary>
    <DataContract()>
    Protected Class StepInfos
        <DataMember()>
        Public Property [Step] As New List(Of StepData)
    End Class
    ''' <summary>
    ''' One run entry. Only Num is used by the constructor, as a step count.
    ''' </summary>
    <DataContract()>
    Protected Class StepData
        <DataMember()>
        Public Property [Step] As Integer
        <DataMember()>
        Public Property Num As Integer
    End Class

End Class
