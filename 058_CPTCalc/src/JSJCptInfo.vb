' Gathers one element's solid, box heights, bottom outline and a split of its faces into module
' and hole module faces. The constructor depends on its order: heights come from the box, Height
' from the heights, and the face split reads Solid, which is set first. TQD, KSDJ, IsMsx and
' hntType hold defaults until InitTQD is called.
Imports BIMBaseCS.CS2Data
Imports BIMBaseCS.Data
Imports BIMObject
Imports CXSolidClass

Public Class JSJCptInfo
    Inherits BasicCptInfo
    Implements ITQDCptInfo

    Public BottomAreaGraphics As CadLib.GraphicsBlock
    Public SolidAndHole As CPTCalc.CptSolid

    Public HoleSolid As CPTCalc.CptSolid

    Public Material As String

    Public ModuleFaces As List(Of CptFace)

    Public HoleModuleFaces As List(Of CptFace)

    Public IsStandard As Boolean

    Public Sub New(elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Dim slid As CxSolid = GetSolid(elem, "")

        If slid IsNot Nothing Then
            _solid = New CptSolid(slid)
            Box = CType(slid, CXSolidClass.CxGeometryObject).Box
            ' SolidAndHole is taken from Solid, so it is set only when the element has a solid.
            SolidAndHole = Solid
        End If
        _upHeight = Box.Max.Z
        _downHeight = Box.Min.Z
        ' QDTFSolid is assigned here only when GetTF leaves a TFCptInfo.
        GetTF(elem, Me.TFCptInfo)
        If Me.TFCptInfo IsNot Nothing Then
            Me.QDTFSolid = Me.TFCptInfo.Solid
        End If
        Height = (UpHeight - DownHeight)
        Dim bottomFace As CptFace = CalcGeometry3D.GetSolidBottomFace(_solid, False)
        If bottomFace IsNot Nothing Then
            ' The bottom outline goes into both BottomAreaGraphics and the base area graphics. If
            ' there is no bottom face or no conversion result, neither is assigned.
            Dim result3 As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(bottomFace.Face)
            If Not result3 Is Nothing Then
                Me.BottomAreaGraphics = result3.areaObj
                Me._areaGraphics = result3.areaObj
            End If
        End If
        GetJSJModuleFace()
    End Sub

    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty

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

    ''' <summary>
    ''' TQD and KSDJ read -1, IsMsx False and hntType empty until this runs. The four backing fields
    ''' are handed to the base GetTQD here and are assigned nowhere else in the class.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        MyBase.GetTQD(Me._tqd, Me._ksdj, Me._isMsx, Me._hntType)
    End Sub

    ''' <summary>
    ''' Sorts the faces of Solid and recreates both lists on each call. Faces that
    ''' GetNeedDedctionFace1 matches against HoleSolid are dropped. Faces whose normal X and Y are
    ''' each about 1 or below PRECISION (zero or negative) are grouped by the text of X and Y; the
    ''' largest face per group stays in ModuleFaces and the rest go to HoleModuleFaces. Every other
    ''' face goes straight to ModuleFaces.
    ''' </summary>
    Private Sub GetJSJModuleFace()
        If Me.Solid Is Nothing Then
            Exit Sub
        End If
        Me.ModuleFaces = New List(Of CptFace)
        Me.HoleModuleFaces = New List(Of CptFace)
        Dim notOnlyOneFaces As New Dictionary(Of String, CptFace)
        For Each face As CptFace In Me.Solid.Faces
            ' A normal Z within PRECISION of 1 marks an upward face, which is listed nowhere.
            If Math.Abs(face.ComputeNormal().Z - 1) < PRECISION Then
                Continue For
            Else
                Dim needDedFaces As List(Of CptFace) = CPTCalc.BaseGraphy.GetNeedDedctionFace1(face, Me.HoleSolid)
                If needDedFaces.Count <> 0 Then
                    Continue For
                End If
                If Math.Abs(face.ComputeNormal().X - 1) < PRECISION OrElse face.ComputeNormal().X < PRECISION Then
                    If Math.Abs(face.ComputeNormal().Y - 1) < PRECISION OrElse face.ComputeNormal().Y < PRECISION Then
                        ' The key is X then Y as text; a normal of (1,0,z) gives "10". For
                        ' example, with faces of area 4 then 6 on that key, the 4 enters
                        ' ModuleFaces first, then the 6 displaces it into HoleModuleFaces.
                        If notOnlyOneFaces.ContainsKey(face.ComputeNormal().X.ToString() + face.ComputeNormal().Y.ToString()) Then
                            ' Only a strictly larger stored face wins, so on equal areas the newer
                            ' face replaces the older one.
                            If notOnlyOneFaces(face.ComputeNormal().X.ToString() + face.ComputeNormal().Y.ToString()).Area > face.Area Then
                                Me.HoleModuleFaces.Add(face)
                                Continue For
                            Else
                                Me.ModuleFaces.Remove(notOnlyOneFaces(face.ComputeNormal().X.ToString() + face.ComputeNormal().Y.ToString()))
                                Me.HoleModuleFaces.Add(notOnlyOneFaces(face.ComputeNormal().X.ToString() + face.ComputeNormal().Y.ToString()))
                                Me.ModuleFaces.Add(face)
                                notOnlyOneFaces(face.ComputeNormal().X.ToString() + face.ComputeNormal().Y.ToString()) = face
                                Continue For
                            End If
                        Else
                            notOnlyOneFaces.Add(face.ComputeNormal().X.ToString() + face.ComputeNormal().Y.ToString(), face)
                            Me.ModuleFaces.Add(face)
                        End If
                    Else
                        Me.ModuleFaces.Add(face)
                    End If
                Else
                    Me.ModuleFaces.Add(face)
                End If
            End If
        Next
    End Sub

    Private Sub GetJSJHoleModuleFace()
        If Me.HoleSolid Is Nothing Then
            Exit Sub
        End If
        Me.HoleModuleFaces = New List(Of CptFace)
        For Each face As CptFace In Me.HoleSolid.Faces
            If Not (Math.Abs(face.ComputeNormal().Z) < PRECISION) Then
                Continue For
            Else
                Me.HoleModuleFaces.Add(face)
            End If
        Next
    End Sub


End Class
