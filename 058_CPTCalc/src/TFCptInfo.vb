' Reads one element's solid and per-element attribute values kept in pubmodule.povale, which
' supply the work width, a coefficient XS and a base elevation. It also marks the element standard
' when its top and bottom faces are close in area.
Imports BIMObject
Imports BIMBaseCS.CS2Data
Imports BIMBaseCS.Data
Imports CXSolidClass
Public Class TFCptInfo
    Inherits BaseCptInfo
    Implements ISubCptInfo
    Implements ISolidCptInfo
    Implements ISolidsCptInfo

    Public BottomArea As Double

    Public IsStander As Boolean

    Public IsVarySlopTF As Boolean

    Public QPHeight As Double

    Public SoilType As String

    Private _solids As New List(Of CptSolid)


    Public WorkWidth As Double

    Public XS As Double

    Public Sub New(elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Dim slid As CxSolid = GetSolid(elem, "")
        If slid IsNot Nothing Then
            _solid = New CptSolid(slid)
            Box = CType(slid, CXSolidClass.CxGeometryObject).Box
            _upHeight = Box.Max.Z
            _downHeight = Box.Min.Z
        End If
        Height = (UpHeight - DownHeight)
        Dim porject As String = ""
        ' Each attribute is looked up by the element's pubitem key, built from class id then
        ' object id, followed by the attribute name. A missing key leaves the field at 0.
        If pubmodule.povale.ContainsKey(pubmodule.pubitem(elem.dataKey.classId.ToString() + elem.dataKey.objectId.ToString()) + AttNameData__TueRai) Then
            WorkWidth = pubmodule.povale(pubmodule.pubitem(elem.dataKey.classId.ToString() + elem.dataKey.objectId.ToString()) + AttNameData__TueRai)
        End If

        If pubmodule.povale.ContainsKey(pubmodule.pubitem(elem.dataKey.classId.ToString() + elem.dataKey.objectId.ToString()) + AttNameData__Project) Then
            porject = pubmodule.povale(pubmodule.pubitem(elem.dataKey.classId.ToString() + elem.dataKey.objectId.ToString()) + AttNameData__Project)
        End If
        If porject IsNot Nothing AndAlso porject.Length > 0 Then
            ' XS is the trimmed text after the first ';', converted through Single. For example,
            ' "a;1.5" gives 1.5; text with no ';' is converted whole, since IndexOf returns -1 and
            ' the substring starts at 0.
            Me.XS = CSng(porject.Trim().Substring(porject.Trim().IndexOf(";") + 1, porject.Trim().Length - (porject.Trim().IndexOf(";") + 1)))
        End If

        If pubmodule.povale.ContainsKey(pubmodule.pubitem(elem.dataKey.classId.ToString() + elem.dataKey.objectId.ToString()) + AttNameData__ElevationBase) Then
            QPHeight = pubmodule.povale(pubmodule.pubitem(elem.dataKey.classId.ToString() + elem.dataKey.objectId.ToString()) + AttNameData__ElevationBase)
        End If

        Dim bottomFace As CptFace = CalcGeometry3D.GetSolidBottomFace(_solid, True)
        Dim topFace As CptFace = CalcGeometry3D.GetSolidTopFace(_solid, True)
        ' The element is standard when top and bottom areas differ by less than 10. For example,
        ' areas 100 and 105 set BottomArea to 100, while 100 and 120 leave BottomArea at 0.
        If Math.Abs(bottomFace.Area - topFace.Area) < 10 Then
            BottomArea = bottomFace.Area
            IsStander = True
        Else
            IsStander = False
        End If
        IsVarySlopTF = False
    End Sub

    Private _host As BaseCptInfo
    Public ReadOnly Property Host As BaseCptInfo Implements ISubCptInfo.Host
        Get
            Return Me._host
        End Get
    End Property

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

    Public Sub InitHost() Implements ISubCptInfo.InitHost

    End Sub

    ''' <summary>
    ''' Floor information uses the base element-elevation lookup.
    ''' </summary>
    Protected Overrides Sub InitFloorInfo()
        MyBase.GetElementElevation()
    End Sub
End Class
