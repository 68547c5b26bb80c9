' Builds the calculation record for one model component from a BIMBase BPObject, then gives
' subclasses helpers that turn the element's graphics into CxSolid solids, faces, plan outlines
' and size figures. The constructor reads the id, bounding box, name, storey, floor and several
' property texts. Solid helpers walk every BPGraphics entry, convert solids and polyfaces, and can
' drop very small pieces; the single-solid variants then union the list through
' PubModule.CxBoolUtility. Plan helpers take a horizontal face of a solid and turn its loops into
' a GraphicsBlock, which CalcArea reads as length, width and area. Floor lookup and the cap lookup
' read shared PubModule state, and IsCross compares the integer elevations that subclasses keep in
' the protected height fields.
Imports System.Runtime.Serialization
Imports System.Windows.Media.Media3D
Imports BimBaseLib
Imports BIMBaseCS
Imports BIMBaseCS.BIMCore
Imports BIMBaseCS.Core
Imports BIMBaseCS.Data
Imports BIMBaseCS.Geometry
Imports CadLib
Imports CXSolidClass
Imports GraphicsMathLib
Imports SqlDbOperating


Public MustInherit Class BaseCptInfo
    Implements IIdCptInfo
    Public Const COMPONENT_TYPE As String = "构件类型"
    ''' <summary>
    ''' Shared by every instance and every subclass; nothing in this class assigns it.
    ''' </summary>
    Public Shared FloorParam As FloorParamClass

    Public Const PRECISION As Double = 0.001               'double比较精度,即：指定两个double类型的数的精度，认为其为相等的范围
    Public Const Precision2 As Double = 0.00263           '保护层的精度
    Private Class TrenchInfo
        Public curve1 As CxXYZ
        Public curve2 As CxXYZ
        Public Obj1 As GraphicsBlock
        Public Obj2 As GraphicsBlock
        Public width As Double
    End Class

    ''' <summary>
    ''' Set once in the constructor from CptInfoFactory.GetId on the element's data key, and exposed
    ''' read-only through Id.
    ''' </summary>
    Private _id As Integer
    Public pubId As Integer
    Public IsError As Boolean = False

    Public LevelInfo As LevelInfo
    Public FloorInfo As FloorInfo '构件所在楼层
    Public Type As String '{构件类型,"梁","构件","板".."}
    Public CategoryName As String                '构件的名称
    Public Name As String                '构件的名称
    Public Remark As String = String.Empty            '该构件的处理方法
    ''' <summary>
    ''' 下高程
    ''' </summary>
    ''' <remarks></remarks>
    Protected _downHeight As Integer = 0
    ''' <summary>
    ''' 上高程
    ''' </summary>
    ''' <remarks></remarks>
    Protected _upHeight As Integer = 0
    ''' <summary>
    ''' 该构件的面域
    ''' </summary>
    ''' <remarks></remarks>
    Protected _areaGraphics As GraphicsBlock

    Public beizhu As String                          '构件属性备注
    ''' <summary>
    ''' Filled in the constructor from the merged ranges of the element's graphics; Nothing when
    ''' getGraphics reports Fail.
    ''' </summary>
    Public Box As CxBoundingBox
    Public Height As Double
    Public IsClassError As Boolean = False
    Public IsGroup As Boolean = False

    ''' <summary>
    ''' These four property texts are read once in the constructor through
    ''' BaseDBOClass.GetProperValue, using the Chinese property names as keys.
    ''' </summary>
    Public ZFMS As String '作法描述
    Public CZ As String '材质
    Public ZS As String  '找什么
    Public LC As String '楼层

    ''' <summary>
    ''' The base constructor does not call this, so FloorInfo and LevelInfo come only from the
    ''' storey match in New unless a subclass calls it.
    ''' </summary>
    Protected MustOverride Sub InitFloorInfo()

    ''' <summary>
    ''' Nothing in this class writes _downHeight or _upHeight, so both stay 0 until a subclass sets
    ''' them; IsCross compares these values.
    ''' </summary>
    Public ReadOnly Property DownHeight As Integer
        Get
            Return _downHeight
        End Get
    End Property
    Public ReadOnly Property UpHeight As Integer
        Get
            Return _upHeight
        End Get
    End Property
    Public ReadOnly Property AreaGraphics As GraphicsBlock
        Get
            Return _areaGraphics
        End Get
    End Property

    Public ReadOnly Property Id As Integer Implements IIdCptInfo.Id
        Get
            Return _id
        End Get
    End Property

    ''' <summary>
    ''' The source element, kept so that later helpers such as GetTQD can read its properties after
    ''' construction.
    ''' </summary>
    Public elem As BPObject
    Public IsStructure As Boolean
    Public StoreyNum As Integer
    Public Sub New(elem As BPObject, type As String)

        Me.elem = elem
        _id = CptInfoFactory.GetId(elem.dataKey)
        Me.Type = type
        ' GetBox runs before anything else reads Box.
        Box = GetBox(elem)
        Dim buildName As String = ""
        Name = GetBPValueStr(elem, BIMBaseCS.Common.Tags.TAG_BP_NAME)
        ' Only these two schema names mark an element as structural; any other schema leaves
        ' IsStructure False.
        IsStructure = elem.schemaName = "PKStructure" OrElse elem.schemaName = "PKRCStructure"
        ' Falls back to storey 1 when the element has neither storey tag (see GetSStoreyNum).
        StoreyNum = GetSStoreyNum(elem)
        ' Floor matching runs only when the shared storey list exists; otherwise FloorInfo and
        ' LevelInfo stay Nothing.
        If PubModule.StoreyList Is Nothing = False Then
            Dim storey As BPStorey = BimBaseFloorClass.GetFloorNumAndBPStorey(StoreyNum)
            If storey Is Nothing = False Then
                ' Matches on both classId and objectId of the storey's key. The loop does not stop
                ' at a hit, so if several entries match, the last one wins, and LevelInfo takes
                ' that floor's DownLevel.
                For Each f In PubModule.FloorInfos
                    If f.key.classId = storey.dataKey.classId AndAlso f.key.objectId = storey.dataKey.objectId Then
                        Me.FloorInfo = f
                        Me.LevelInfo = f.DownLevel
                    End If
                Next
            End If


        End If
        LC = BaseDBOClass.GetProperValue(elem, "楼层")
        ZS = BaseDBOClass.GetProperValue(elem, "找什么")
        CZ = BaseDBOClass.GetProperValue(elem, "材质")
        ZFMS = BaseDBOClass.GetProperValue(elem, "作法描述")
    End Sub
    ''' <summary>
    ''' Prefers the relative storey number tag, then the absolute one, and returns 1 when the
    ''' element carries neither, so an untagged element counts as storey 1.
    ''' </summary>
    Private Function GetSStoreyNum(elem As BPObject)
        Dim key As String = ""
        Dim value As BPValue = elem.getValue(BIMBaseCS.Common.Tags.TAG_BP_STOREY_NUM, key)
        If value Is Nothing Then
            value = elem.getValue(BIMBaseCS.Common.Tags.TAG_BP_STOREY_ABSOLUTE_NUM, key)
        End If
        If value Is Nothing Then
            Return 1
        Else
            Return value.getInteger()
        End If
    End Function
    ''' <summary>
    ''' The three GetBPValue helpers each read one tag and turn a missing value into String.Empty,
    ''' 0.0 or 0, so callers cannot tell a missing tag from a stored empty or zero value.
    ''' </summary>
    Protected Overloads Function GetBPValueStr(elem As BPObject, name As String) As String
        Dim keys As String = ""
        Dim value As BPValue = elem.getValue(name, keys)
        If value Is Nothing Then
            Return String.Empty
        End If

        Return value.getString
    End Function

    Protected Overloads Function GetBPValueDbl(elem As BPObject, name As String) As Double
        Dim keys As String = ""
        Dim value As BPValue = elem.getValue(name, keys)
        If value Is Nothing Then
            Return 0.0
        End If

        Return value.getDouble
    End Function

    Protected Overloads Function GetBPValueInt(elem As BPObject, name As String) As Integer
        Dim keys As String = ""
        Dim value As BPValue = elem.getValue(name, keys)
        If value Is Nothing Then
            Return 0
        End If

        Return value.getInteger()
    End Function
    ''' <summary>
    ''' Finds the cap this element sits in through the shared PubModule maps. pubitem turns the
    ''' class and object ids into a key, and povale maps that key plus the suffix 所在承台 to a data-key
    ''' string. The element found there is wrapped by CptInfoFactory and handed back through
    ''' TFCptInfo. Both return paths give Nothing, so callers must read the ByRef argument.
    ''' </summary>
    Protected Function GetTF(elem1 As BPObject, ByRef TFCptInfo As BaseCptInfo)


        ''获取条形基础的范围
        Dim minpoint As GePoint3d = Box.ToRange3d.low + New GeVec3d(-10, -10, -10)
        Dim maxpoint As GePoint3d = Box.ToRange3d.high + New GeVec3d(10, 10, 10)
        Dim doc As BPDocument = BIMBaseCS.ApplicationService.BPApplication.singleton.activeDocument
        Dim gpjid = ""
        If PubModule.povale.ContainsKey(PubModule.pubitem(elem.dataKey.classId.ToString & elem.dataKey.objectId.ToString) & "所在承台") Then
            ' The stored key text is rewritten with Replace before it is parsed as a BPDataKey.
            gpjid = PubModule.povale(PubModule.pubitem(elem.dataKey.classId.ToString & elem.dataKey.objectId.ToString) & "所在承台").Replace("xFFFFFFFF", "0x0")
        End If
        ' When there is no entry for this element, TFCptInfo is left as passed in.
        If gpjid Is Nothing OrElse gpjid = "" Then
            Return Nothing
        End If
        Dim keys = New BIMBaseCS.BPDataKey(gpjid)
        Dim gpjobjid = SqlDbOperating.DBOperationClass.Getpub_cpt_item_Id(keys.objectId, keys.classId)

        Dim TFelem As BPObject

        ' Any exception raised while fetching or wrapping the element is swallowed, which also
        ' leaves TFCptInfo unchanged.
        Try

            TFelem = BPObjectUtil.getObjFromData(doc, keys)

            Dim TFinfo As BaseCptInfo = CptInfoFactory.GetCptInfo(TFelem)
            TFCptInfo = TFinfo
        Catch ex As Exception
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' 按照构件类型截取图元的实体
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overloads Function GetSolid(elem As BPGraphicElement, Optional type As String = "") As CxSolid
        Dim solids As List(Of CxSolid) = GetSolids(elem, type)
        ' The pieces are merged into one solid, and type goes both to the volume filter in
        ' GetSolids and to GetUnionSolid.
        Return PubModule.CxBoolUtility.GetUnionSolid(solids, type)
    End Function

    ''' <summary>
    ''' 按照构件类型截取图元的实体
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetYZSolid(elem As BPGraphicElement, Optional type As String = "") As CxSolid
        ' Works like GetSolid but takes its pieces from GetYZSolids.
        Dim solids As List(Of CxSolid) = GetYZSolids(elem, type)
        Return PubModule.CxBoolUtility.GetUnionSolid(solids, type)
    End Function

    ''' <summary>
    ''' Converts one BPGraphics with no volume filter, and adds each conversion result as returned,
    ''' without the Nothing filter that GetSolids applies.
    ''' </summary>
    Protected Overloads Function GetSolid(graphic As BPGraphics) As List(Of CxSolid)
        Dim solids As New List(Of CxSolid)
        For i = 0 To graphic.size - 1
            If graphic.getType(i) = BPGraphics.Type.TypeSolid Then
                Dim esolid As IGeSolidBase = graphic.getAsSolid(i)
                solids.Add(TransformCxAndFenbevo.FenbevoSolidToCxSolid(esolid))
            ElseIf graphic.getType(i) = BPGraphics.Type.TypePFaceHandle Then
                Dim eFace As PolyfaceHandle = graphic.getAsPolyface(i)
                solids.Add(TransformCxAndFenbevo.FenbevoSolidToCxSolid(eFace))
            End If
        Next
        Return solids
    End Function
    ''' <summary>
    ''' Get Solids of elem By finished solid or polyface
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetSolids(elem As BPGraphicElement, Optional type As String = "") As List(Of CxSolid)
        Dim solids As New List(Of CxSolid)
        Dim collegtion As List(Of BPGraphics) = Nothing
        ' Only a Fail status yields Nothing, so callers must check for Nothing as well as for an
        ' empty list.
        Dim graphicsStatus As BIMBaseCS.BPStatus = elem.getGraphics(collegtion)
        If graphicsStatus = BIMBaseCS.BPStatus.Fail Then
            Return Nothing
        Else
            For Each collegti In collegtion
                For i = 0 To collegti.size - 1
                    If collegti.getType(i) = BPGraphics.Type.TypeSolid Then
                        Dim esolid As IGeSolidBase = collegti.getAsSolid(i)
                        ' Each solid is placed in its own BPGraphics so that its volume can be
                        ' measured on its own.
                        Dim cl = New BPGraphics
                        cl.addSolid(esolid)
                        Dim v = BPGraphicUtil.getGraphicsVolume(cl)
                        ' AndAlso binds tighter than OrElse. A solid is therefore skipped when its
                        ' volume divided by 1e9 is under 0.01 and the element is a PKM_PILEWALL,
                        ' or when the same holds and type contains 计算体积. Example: a volume of 5e6
                        ' gives 0.005 and is dropped in those cases; 2e7 gives 0.02 and is kept.
                        If elem.className.ToLower = "PKM_PILEWALL".ToLower AndAlso v / 1000000000.0 < 0.01 OrElse type.Contains("计算体积") AndAlso v / 1000000000.0 < 0.01 Then
                            Continue For
                        End If

                        Dim CxSol As CxSolid = TransformCxAndFenbevo.FenbevoSolidToCxSolid(esolid)
                        ' When direct conversion fails, the solid is meshed and each mesh piece is
                        ' converted separately. At this stage PKCustomSlab elements also go
                        ' through the small-volume check, besides the pile-wall and 计算体积 cases.
                        If CxSol Is Nothing Then
                            For Each sd1 In BIMBaseCS.SolidCore.BPMeshMeans.convertToMesh(cl, 1)
                                Dim sol = TransformCxAndFenbevo.FenbevoSolidToCxSolid(sd1)
                                If sol Is Nothing Then
                                    Continue For
                                End If
                                If (elem.className.ToLower = "PKM_PILEWALL".ToLower OrElse elem.className.ToLower = "PKCustomSlab".ToLower) AndAlso sol.Volume / 1000000000.0 < 0.01 OrElse type.Contains("计算体积") AndAlso sol.Volume / 1000000000.0 < 0.01 Then
                                    Continue For
                                End If
                                solids.Add(sol)
                            Next
                        Else
                            solids.Add(CxSol)
                        End If
                    ElseIf collegti.getType(i) = BPGraphics.Type.TypePFaceHandle Then
                        Dim efce As PolyfaceHandle = collegti.getAsPolyface(i)
                        Dim cx As CxSolid = TransformCxAndFenbevo.FenbevoSolidToCxSolid(efce)
                        If cx Is Nothing Then
                            Continue For
                        End If
                        If elem.className.ToLower = "PKM_PILEWALL".ToLower AndAlso cx.Volume / 1000000000.0 < 0.01 OrElse type.Contains("计算体积") AndAlso cx.Volume / 1000000000.0 < 0.01 Then
                            Continue For
                        End If
                        solids.Add(cx)
                    End If
                Next
            Next
            Return solids.Where(Function(x) x Is Nothing = False).ToList
        End If
    End Function
    ''' <summary>
    ''' Differs from GetSolids in two ways. Solids that fail to convert get no mesh fallback and
    ''' are removed by the final filter. Polyfaces go through FenbevoYZSolidToCxSolid.
    ''' </summary>
    Protected Function GetYZSolids(elem As BPGraphicElement, Optional type As String = "") As List(Of CxSolid)
        Dim solids As New List(Of CxSolid)
        Dim collegtion As List(Of BPGraphics) = Nothing
        Dim graphicsStatus As BIMBaseCS.BPStatus = elem.getGraphics(collegtion)
        If graphicsStatus = BIMBaseCS.BPStatus.Fail Then
            Return Nothing
        Else
            For Each collegti In collegtion
                For i = 0 To collegti.size - 1
                    If collegti.getType(i) = BPGraphics.Type.TypeSolid Then
                        Dim esolid As IGeSolidBase = collegti.getAsSolid(i)
                        Dim cl = New BPGraphics
                        cl.addSolid(esolid)
                        Dim v = BPGraphicUtil.getGraphicsVolume(cl)
                        ' Uses the same threshold and the same operator grouping as GetSolids.
                        If elem.className.ToLower = "PKM_PILEWALL".ToLower AndAlso v / 1000000000.0 < 0.01 OrElse type.Contains("计算体积") AndAlso v / 1000000000.0 < 0.01 Then
                            Continue For
                        End If

                        Dim CxSol As CxSolid = TransformCxAndFenbevo.FenbevoSolidToCxSolid(esolid)
                        solids.Add(CxSol)

                    ElseIf collegti.getType(i) = BPGraphics.Type.TypePFaceHandle Then
                        Dim efce As PolyfaceHandle = collegti.getAsPolyface(i)
                        Dim cx As CxSolid = TransformCxAndFenbevo.FenbevoYZSolidToCxSolid(efce)
                        If cx Is Nothing Then
                            Continue For
                        End If
                        If elem.className.ToLower = "PKM_PILEWALL".ToLower AndAlso cx.Volume / 1000000000.0 < 0.01 OrElse type.Contains("计算体积") AndAlso cx.Volume / 1000000000.0 < 0.01 Then
                            Continue For
                        End If
                        solids.Add(cx)
                    End If
                Next
            Next
            Return solids.Where(Function(x) x Is Nothing = False).ToList
        End If
    End Function
    ''' <summary>
    ''' Turns one BPGraphics into a single solid. Solids and polyfaces are converted, PKM_PILEWALL
    ''' pieces whose volume divided by 1e9 is under 0.01 are dropped, and there is no 计算体积 option
    ''' here. Nothing entries are removed, and the rest are unioned with an empty type.
    ''' </summary>
    Protected Function BPGraphicstoSolids(elem As BPGraphicElement, graphic As BPGraphics) As CxSolid
        Dim solids As New List(Of CxSolid)
        For i = 0 To graphic.size - 1
            If graphic.getType(i) = BPGraphics.Type.TypeSolid Then
                Dim esolid As IGeSolidBase = graphic.getAsSolid(i)
                Dim cxEsolid As CxSolid = TransformCxAndFenbevo.FenbevoSolidToCxSolid(esolid)
                If elem.className.ToLower = "PKM_PILEWALL".ToLower AndAlso cxEsolid IsNot Nothing AndAlso cxEsolid.Volume / 1000000000.0 < 0.01 Then
                    Continue For
                End If
                solids.Add(cxEsolid)
            ElseIf graphic.getType(i) = BPGraphics.Type.TypePFaceHandle Then
                Dim Eface As PolyfaceHandle = graphic.getAsPolyface(i)
                Dim cxEface As CxSolid = TransformCxAndFenbevo.FenbevoSolidToCxSolid(Eface)
                If elem.className.ToLower = "PKM_PILEWALL".ToLower AndAlso cxEface IsNot Nothing AndAlso cxEface.Volume / 1000000000.0 < 0.01 Then
                    Continue For
                End If
                solids.Add(cxEface)
            End If
        Next
        Return PubModule.CxBoolUtility.GetUnionSolid(solids.Where(Function(x) x Is Nothing = False).ToList, "")
    End Function
    ''' <summary>
    ''' Gives one CptSolid per solid or polyface entry, with no volume filtering. Each wrapper is a
    ''' newly created object, so the Nothing filter keeps all of them, and each one holds whatever
    ''' the converter returned.
    ''' </summary>
    Protected Function GetCPTSolids(elem As BPGraphicElement) As List(Of CptSolid)
        Dim solids As New List(Of CptSolid)
        Dim collegtion As List(Of BPGraphics) = Nothing
        Dim graphicsStatus As BIMBaseCS.BPStatus = elem.getGraphics(collegtion)
        If graphicsStatus = BIMBaseCS.BPStatus.Fail Then
            Return Nothing
        Else
            For Each collegti In collegtion
                For i = 0 To collegti.size - 1
                    If collegti.getType(i) = BPGraphics.Type.TypeSolid Then
                        Dim esolid As IGeSolidBase = collegti.getAsSolid(i)
                        solids.Add(New CptSolid(TransformCxAndFenbevo.FenbevoSolidToCxSolid(esolid)))
                    ElseIf collegti.getType(i) = BPGraphics.Type.TypePFaceHandle Then
                        Dim efce As PolyfaceHandle = collegti.getAsPolyface(i)
                        solids.Add(New CptSolid(TransformCxAndFenbevo.FenbevoSolidToCxSolid(efce)))
                    End If
                Next
            Next
            Return solids.Where(Function(x) x Is Nothing = False).ToList
        End If
    End Function

    ''' <summary>
    ''' Merges the range of every BPGraphics into one axis-aligned box. Example: ranges
    ''' (0,0,0)-(10,5,3) and (8,-2,1)-(20,4,6) give (0,-2,0)-(20,5,6). Because the starting values
    ''' are Integer.MaxValue and MinValue, an empty graphics list yields a box whose minimum exceeds
    ''' its maximum.
    ''' </summary>
    Protected Function GetBox(elem As BPGraphicElement) As CxBoundingBox
        Dim collegtion As List(Of BPGraphics) = Nothing
        Dim graphicsStatus As BIMBaseCS.BPStatus = elem.getGraphics(collegtion)
        If graphicsStatus = BIMBaseCS.BPStatus.Fail Then
            Return Nothing
        Else
            Dim solids As New List(Of CxSolid)
            Dim minx As Double = Integer.MaxValue
            Dim maxx As Double = Integer.MinValue
            Dim miny As Double = Integer.MaxValue
            Dim maxy As Double = Integer.MinValue
            Dim minz As Double = Integer.MaxValue
            Dim maxz As Double = Integer.MinValue
            For Each collegti In collegtion
                minx = Math.Min(minx, collegti.range.low.x)
                maxx = Math.Max(maxx, collegti.range.high.x)
                miny = Math.Min(miny, collegti.range.low.y)
                maxy = Math.Max(maxy, collegti.range.high.y)
                minz = Math.Min(minz, collegti.range.low.z)
                maxz = Math.Max(maxz, collegti.range.high.z)
            Next
            Return New CxBoundingBox(New CxXYZ(minx, miny, minz), New CxXYZ(maxx, maxy, maxz))
        End If
    End Function
    ''' <summary>
    ''' For each solid from GetSolids, collects the planar faces that point mostly downward. Solids
    ''' with no such face are left out, so the outer list can be shorter than the number of solids,
    ''' or empty. Nothing is returned only when GetSolids gives Nothing or no solids.
    ''' </summary>
    Protected Function GetBottomFace(elem As BPObject) As List(Of List(Of CptFace))

        Dim solids As List(Of CxSolid) = GetSolids(elem)
        If solids Is Nothing OrElse solids.Count = 0 Then
            Return Nothing
        End If
        Dim allFace As New List(Of List(Of CptFace))
        For Each solid In solids
            Dim faces As New List(Of CptFace)
            For Each facci In solid.Faces
                If TypeOf facci Is CxPlanarFace Then
                    Dim plan = DirectCast(facci, CxPlanarFace)
                    ' The angle to -Z goes through ToRad and is compared with π/3. A flat
                    ' underside (angle 0) passes, a face tilted 45 degrees passes, and a vertical
                    ' side (90) does not.
                    If DoubleExtensions.ToRad(plan.Plane.Normal.GetTowVectorAngle(-CxXYZ.BasisZ)) < Math.PI / 3.0 Then
                        faces.Add(New CptFace(facci))
                    End If
                End If
            Next
            If faces Is Nothing OrElse faces.Count = 0 Then
                Continue For
            End If
            allFace.Add(faces)
        Next
        Return allFace
    End Function
    ''' <summary>
    ''' 是否交叉而已
    ''' </summary>
    ''' <param name="otherElem"></param>
    ''' <param name="crossHeight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsCross(otherElem As BaseCptInfo, ByRef crossHeight As Integer) As Boolean
        ' Measures how much the two elevation ranges overlap, branching on which top is higher.
        ' Example: this element spans 0 to 3000 and the other 1000 to 2000. This top is higher,
        ' the other's top 2000 is above 0, and this bottom 0 is not above 1000, so crossHeight =
        ' 2000 - 1000 = 1000 and the result is True.
        crossHeight = 0
        If UpHeight > otherElem.UpHeight Then
            ' Equality counts as no overlap: when the lower top only reaches the other's bottom,
            ' the result is False with crossHeight 0.
            If otherElem.UpHeight > DownHeight Then
                If DownHeight > otherElem.DownHeight Then
                    crossHeight = otherElem.UpHeight - DownHeight
                Else
                    crossHeight = otherElem.UpHeight - otherElem.DownHeight
                End If
                Return True
            Else
                Return False
            End If
        ElseIf UpHeight < otherElem.UpHeight Then
            If UpHeight > otherElem.DownHeight Then
                If DownHeight > otherElem.DownHeight Then
                    crossHeight = UpHeight - DownHeight
                Else
                    crossHeight = UpHeight - otherElem.DownHeight
                End If
                Return True
            Else
                Return False
            End If
        Else
            ' Equal tops return True on every path, and the overlap is the span of whichever
            ' element has the higher bottom. Example: both tops at 3000 with bottoms 1000 and 2000
            ' give 1000.
            If DownHeight < otherElem.DownHeight Then
                crossHeight = otherElem.UpHeight - otherElem.DownHeight
            Else
                crossHeight = UpHeight - DownHeight
            End If
        End If

        Return True
    End Function

    Protected Sub GetElementElevation()
    End Sub

    Protected Sub GetGirderElementElevation()
    End Sub
    ''' <summary>
    ''' 判断是否桩帽
    ''' </summary>
    ''' <param name="TQD">请填入0以下的整数，如果判断为不是桩帽的话，请填-1</param>
    ''' <param name="KSDJ">开始等级，情况与参数TQD一样</param>
    ''' <param name="isMsx">是否是桩帽试桩帽，根据属性中的【是否在试桩帽强度达到一定程度后钢筋加弯锚入试桩帽】的值判断，若此属性为空，或者不是【是的】，则为空</param>
    ''' <param name="hntType">属性为【混凝土类型】时，将值赋值到此参数中，用于之后桩帽工程量的混凝土用量的计算</param>
    ''' <remarks></remarks>
    Protected Sub GetTQD(ByRef TQD As Integer, ByRef KSDJ As Integer, ByRef isMsx As Boolean, ByRef hntType As String)
        ' Reads four element properties. The yes/no text can set isMsx, the concrete type goes
        ' straight to hntType, and the start and end number texts are parsed into TQD and KSDJ,
        ' where -1 means no usable number.
        Dim VC As String = String.Empty
        Dim XD As String = String.Empty
        Dim DX As String = String.Empty
        DX = BaseDBOClass.GetProperValue(elem, "是否在试桩帽强度达到一定程度后钢筋加弯锚入试桩帽")
        hntType = BaseDBOClass.GetProperValue(elem, "混凝土类型")
        VC = BaseDBOClass.GetProperValue(elem, "桩帽起始号")
        XD = BaseDBOClass.GetProperValue(elem, "桩帽结束号")

        ' isMsx is only ever set to True here; for any other text the caller's value is left as
        ' passed in.
        If DX IsNot Nothing Then
            If DX.Length <> 0 Then
                If DX = "是的" Then
                    isMsx = True
                End If
            End If
        End If
        ' A missing value, an empty value or the BaseQuantityConst none marker all give -1.
        If VC Is Nothing OrElse VC = String.Empty OrElse VC = BaseQuantityConst.OtherElementNameNone Then
            TQD = -1
        Else
            Dim numStr As String = String.Empty
            If VC.Length > 0 Then
                ''检验本身就是数字的情况    
                If IsNumeric(VC) Then
                    TQD = CInt(VC)
                Else
                    ' Otherwise, digits are collected after the first A or c. Example: A12号 meets
                    ' A, gathers 1 and 2, stops at 号 and gives 12. Non-digits met before any digit
                    ' are stepped over, so A-3x still gives 3. Text with neither letter, such as
                    ' 1-10, leaves numStr empty and gives -1.
                    For i = 0 To VC.Length - 1
                        Dim isFinish As Boolean = False
                        Dim s As String = VC.Substring(i, 1)
                        If s = "A" Or s = "c" Then
                            For j = i + 1 To VC.Length - 1
                                s = VC.Substring(j, 1)
                                If IsNumeric(s) Then
                                    numStr += s
                                Else
                                    If IsNumeric(numStr) Then
                                        TQD = numStr
                                        isFinish = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If isFinish Then
                                Exit For
                            End If
                        Else
                            ''没有字母起码是用数字表示的情况  如 1-10,5到10号桩
                        End If
                    Next
                    ' TQD is taken from numStr after the scan, so digits with no closing
                    ' non-digit, as in A12, still count.
                    If numStr = String.Empty Then
                        TQD = -1
                    Else
                        TQD = numStr
                    End If
                End If
            Else
                TQD = -1
            End If
        End If
        If XD Is Nothing OrElse XD = String.Empty OrElse XD = BaseQuantityConst.OtherElementNameNone Then
            KSDJ = -1
        Else
            Dim numStr As String = String.Empty
            If XD.Length > 0 Then
                If IsNumeric(XD) Then
                    KSDJ = CInt(XD)
                Else
                    For i = 0 To XD.Length - 1
                        Dim isFinish As Boolean = False
                        Dim s As String = XD.Substring(i, 1)
                        ' End numbers follow B or d. Unlike the start parse, the inner scan stops
                        ' at the first non-digit whether or not any digits were found. So B-3
                        ' gathers nothing from its letter and ends as -1, while B7 gives 7.
                        If s = "B" Or s = "d" Then
                            For j = i + 1 To XD.Length - 1
                                s = XD.Substring(j, 1)
                                If IsNumeric(s) Then
                                    numStr += s
                                Else
                                    If IsNumeric(numStr) Then
                                        KSDJ = numStr
                                        isFinish = True
                                    End If
                                    Exit For
                                End If
                            Next
                            If isFinish Then
                                Exit For
                            End If
                        Else
                            ''没有字母起码是用数字表示的情况  如 1-10,5到10号桩  
                        End If
                    Next
                    If numStr = String.Empty Then
                        KSDJ = -1
                    Else
                        KSDJ = numStr
                    End If
                End If
            Else
                KSDJ = -1
            End If
        End If

    End Sub

    ''' <summary>
    ''' 计算box
    ''' </summary>
    ''' <param name="graphy"></param>
    ''' <param name="lenth"></param>
    ''' <param name="width"></param>
    ''' <param name="area">这个值专门用来对变截面的梁的处理</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function CalcArea(graphy As GraphicsBlock, ByRef lenth As Double, ByRef width As Double, ByRef area As Double) As Boolean
        ' Tries to read a rectangle-like outline as a length and a width by walking its corners.
        ' Area comes from graphy.CalcArea on every path except a Nothing input. True means length
        ' and width were found; on False both are 0 and only area holds a value.
        lenth = 0
        width = 0
        area = 0
        If graphy Is Nothing Then
            Return False
        Else
            If TypeOf (graphy) Is PolyLineBlock Then
                Dim poly As PolyLineBlock = DirectCast(graphy, PolyLineBlock)
                Dim startPoint As CadLib.PointDouble = New CadLib.PointDouble
                Dim endPoint As CadLib.PointDouble = New CadLib.PointDouble
                Dim middlePoint As CadLib.PointDouble = New CadLib.PointDouble
                '第一步，需要跨越一个元素
                '从1开始--》 2-1-3，3-2-4,4-3-5....
                Dim angle As Double = 0
                ' state counts the 90-degree corners met so far. Straight joins add to length in
                ' states 0 and 4, add to width in state 1, and are ignored in states 2 and 3. More
                ' than four right-angle corners, or any other angle, fails.
                Dim state As Integer = 0

                '因为从第二点开始，如果第二个点像前一次两个夹角应该为180度，如果有一条边为宽度，另外一个如果没有宽度时，为零

                For i As Integer = 1 To poly.ps.Length - 1
                    startPoint = poly.ps(i - 1)
                    If i = poly.ps.Length - 1 Then
                        endPoint = poly.ps(1)   '因为它形成闭合
                    Else
                        endPoint = poly.ps(i + 1)
                    End If
                    middlePoint = poly.ps(i)

                    angle = GraphicsMathLib.ComponentMath.GetTowLinesAngle(startPoint, endPoint, middlePoint)

                    If ComponentMath.IsSameAngle(angle, 180) Then
                        '相同
                        If state = 0 Then
                            lenth += ComponentMath.CalcDistance(startPoint, middlePoint)
                        ElseIf state = 1 Then
                            width += ComponentMath.CalcDistance(startPoint, middlePoint)
                        ElseIf state = 4 Then
                            lenth += ComponentMath.CalcDistance(startPoint, middlePoint)
                        Else
                            Continue For
                        End If
                        '方向不符合
                    ElseIf ComponentMath.IsSameAngle(angle, 90) AndAlso state = 0 Then
                        state = 1
                        lenth += ComponentMath.CalcDistance(startPoint, middlePoint)
                    ElseIf ComponentMath.IsSameAngle(angle, 90) AndAlso state = 1 Then
                        state += 1
                        width += ComponentMath.CalcDistance(startPoint, middlePoint)
                    ElseIf ComponentMath.IsSameAngle(angle, 90) Then
                        state += 1
                        If state > 4 Then
                            lenth = 0
                            width = 0
                            area = graphy.CalcArea
                            Return False
                        End If
                    Else
                        lenth = 0
                        width = 0
                        area = graphy.CalcArea
                        Return False
                    End If
                Next
            ElseIf TypeOf (graphy) Is UnionBlock Then
                Dim tmpAngle As Integer = 0
                Dim tmpAngle1 As Double = 0
                For i As Integer = 1 To DirectCast(graphy, UnionBlock).data.Count
                    Dim unionBlock1 As GraphicsBlock = DirectCast(DirectCast(graphy, UnionBlock).data(i), GraphicsBlock)
                    Dim unionBlock2 As GraphicsBlock = Nothing
                    If i = DirectCast(graphy, UnionBlock).data.Count Then
                        unionBlock2 = DirectCast(DirectCast(graphy, UnionBlock).data(1), GraphicsBlock)
                    Else
                        unionBlock2 = DirectCast(DirectCast(graphy, UnionBlock).data(i + 1), GraphicsBlock)
                    End If
                    Dim ptComm As CadLib.PointDouble = New CadLib.PointDouble
                    Dim pt1 As CadLib.PointDouble = New CadLib.PointDouble
                    Dim pt2 As CadLib.PointDouble = New CadLib.PointDouble

                    If TypeOf (unionBlock1) Is PolyLineBlock AndAlso TypeOf (unionBlock2) Is PolyLineBlock Then

                        Dim ptBeg1 As CadLib.PointDouble = New CadLib.PointDouble
                        Dim ptEnd1 As CadLib.PointDouble = New CadLib.PointDouble
                        unionBlock1.GetBegEndPoint(ptBeg1, ptEnd1)
                        Dim ptBeg2 As CadLib.PointDouble = New CadLib.PointDouble
                        Dim ptEnd2 As CadLib.PointDouble = New CadLib.PointDouble
                        unionBlock2.GetBegEndPoint(ptBeg2, ptEnd2)

                        ' ptComm receives block 1's unshared end and pt1 its shared end. The angle
                        ' is therefore taken at the shared point, and each step adds block 1's own
                        ' length.
                        If ComponentMath.IsSamePoint(ptBeg1, ptBeg2) Then
                            ptComm = ptEnd1
                            pt1 = ptBeg1
                            pt2 = ptEnd2
                        ElseIf ComponentMath.IsSamePoint(ptBeg1, ptEnd2) Then
                            ptComm = ptEnd1
                            pt1 = ptBeg1
                            pt2 = ptBeg2
                        ElseIf ComponentMath.IsSamePoint(ptEnd1, ptBeg2) Then
                            ptComm = ptBeg1
                            pt1 = ptEnd1
                            pt2 = ptEnd2
                        ElseIf ComponentMath.IsSamePoint(ptEnd1, ptEnd2) Then
                            ptComm = ptBeg1
                            pt1 = ptEnd1
                            pt2 = ptBeg2
                        Else
                            width = 0
                            lenth = 0
                            area = graphy.CalcArea
                            Return False
                        End If

                        tmpAngle1 = ComponentMath.GetTowLinesAngle(ptComm, pt2, pt1)

                        If ComponentMath.IsSameAngle(tmpAngle1, 180) Then
                            '相同
                            If tmpAngle = 0 Then
                                lenth += ComponentMath.CalcDistance(ptComm, pt1)
                            ElseIf tmpAngle = 1 Then
                                width += ComponentMath.CalcDistance(ptComm, pt1)
                            ElseIf tmpAngle = 4 Then
                                lenth += ComponentMath.CalcDistance(ptComm, pt1)
                            Else
                                Continue For
                            End If
                            '方向不符合
                        ElseIf ComponentMath.IsSameAngle(tmpAngle1, 90) AndAlso tmpAngle = 0 Then
                            tmpAngle += 1
                            lenth += ComponentMath.CalcDistance(ptComm, pt1)
                        ElseIf ComponentMath.IsSameAngle(tmpAngle1, 90) AndAlso tmpAngle = 1 Then
                            tmpAngle += 1
                            width += ComponentMath.CalcDistance(ptComm, pt1)
                        ElseIf ComponentMath.IsSameAngle(tmpAngle1, 90) Then
                            tmpAngle += 1
                            If tmpAngle > 4 Then
                                lenth = 0
                                width = 0
                                area = graphy.CalcArea
                                Return False
                            End If
                        Else
                            lenth = 0
                            width = 0
                            area = graphy.CalcArea
                            Return False
                        End If
                    Else
                        lenth = 0
                        width = 0
                        area = graphy.CalcArea
                        Return False
                    End If
                Next
            Else
                ' Other block types give only the area.
                area = graphy.CalcArea
                Return False
            End If
            area = graphy.CalcArea
            Return True
        End If
    End Function

    Public Sub test()
    End Sub
    Public Sub msg(str As String)
        MsgBox(str)
    End Sub


    ''' <summary>
    ''' 计算梁斜长折算系数，并返回最终的长度
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetGirderXS(obj As GraphicsBlock, curve As CxCurve) As Double
        ' Returns a slope multiplier, not a length. finalLen cancels out, so the value passed to
        ' Asin is heightDiff / initLen, run through MathClass.CTDbl. Example: ends 3000 apart in
        ' height on a curve whose distance is 5000 give asin(0.6), a cosine of 0.8 and a factor of
        ' 1.25. Level beams, within 0.0001 in Z, return 1.
        Dim finalLen As Double = obj.CalcLen
        Dim startz As Double = 0
        Dim Endz As Double = 0
        Dim initLen As Double = curve.CalcDistance()
        startz = curve.Starxyz.Z
        Endz = curve.Endxyz.Z
        Dim heightDiff As Double = Math.Abs(startz - Endz)

        If Math.Abs(startz - Endz) < 0.0001 Then
            Return 1

        End If

        Dim bz2 As Double = finalLen * heightDiff / initLen
        Dim sinangle As Double = Math.Asin(MathClass.CTDbl(bz2 / finalLen))
        Return 1.0 / Math.Cos(sinangle)

    End Function
    ''' <summary>
    ''' 通过一个实体得到构件的平面图元（单个闭合多边形）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetComponentAreaGraphy(solid As CxSolid) As GraphicsBlock
        ' Takes the first planar face whose normal Z is within 0.0001 of -1, that is the flat
        ' underside, and whose loops convert to a block. A Nothing solid, or a solid with no such
        ' face, gives Nothing.
        Dim graphy As GraphicsBlock = Nothing

        If solid Is Nothing = False Then
            For Each face In solid.Faces
                If TypeOf (face) Is CxPlanarFace Then
                    If Math.Abs(face.ComputeNormal(Nothing).Z + 1) < 0.0001 Then '这个表示法向为负
                        graphy = CalcTransform.TransformFaceToAreaGraphy(face.LoopList)
                        If Not graphy Is Nothing Then
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        Return graphy
    End Function

    ''' <summary>
    ''' 通过一个实体得到构件的平面图元（单个闭合多边形）以顶面为标准
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetUpGraphy(solid As CxSolid) As GraphicsBlock
        ' Same search as GetComponentAreaGraphy, but for a normal Z near +1, that is the flat top
        ' face.
        Dim graphy As GraphicsBlock = Nothing

        If solid Is Nothing = False Then
            For Each face In solid.Faces
                If TypeOf (face) Is CxPlanarFace Then
                    If Math.Abs(face.ComputeNormal(Nothing).Z - 1) < 0.0001 Then
                        graphy = CalcTransform.TransformFaceToAreaGraphy(face.LoopList)
                        If Not graphy Is Nothing Then
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        Return graphy
    End Function

    ''' <summary>
    ''' Serializable list of line records. Curves builds a fresh CxCurve list from Data on every
    ''' read, so changes to the returned list do not reach Data.
    ''' </summary>
    <DataContract>
    Protected Class BaseLine
        <DataMember> Public Property Data As New List(Of BaseLineDate)

        Public ReadOnly Property Curves As List(Of CxCurve)
            Get
                Dim curves_ As New List(Of CxCurve)
                For Each lineData As BaseLineDate In _Data
                    ' Records with an unrecognised lineType add Nothing to the list.
                    curves_.Add(lineData.GetCurve())
                Next
                Return curves_
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Stores one curve as text: lineType names the kind of curve, and each position is an x,y,z
    ''' string.
    ''' </summary>
    <DataContract>
    Protected Class BaseLineDate
        <DataMember> Public Property lineType As String = String.Empty
        <DataMember> Public Property startPos As String = String.Empty
        <DataMember> Public Property endPos As String = String.Empty
        <DataMember> Public Property arcPos As String = String.Empty

        Public Function GetCurve() As CxCurve
            ' Only CxLine and CxArc are recognised, and the comparison is case-sensitive; any
            ' other lineType returns Nothing.
            If _lineType = "CxLine" Then
                Dim start As CxXYZ = ToCxXYZ(_startPos)
                Dim [end] As CxXYZ = ToCxXYZ(_endPos)
                Return New CxLine(start, [end])
            ElseIf _lineType = "CxArc" Then
                Dim start As CxXYZ = ToCxXYZ(_startPos)
                Dim [end] As CxXYZ = ToCxXYZ(_endPos)
                Dim arcP As CxXYZ = ToCxXYZ(_arcPos)
                ' The arc is built from start, end and the third point in arcPos, in that argument
                ' order.
                Return New CxArc(start, [end], arcP)
            Else
                Return Nothing
            End If
        End Function


        ''' <summary>
        ''' Splits on commas and parses the first three parts with CDbl, which follows the current
        ''' culture. Example: 100,200.5,0 gives (100, 200.5, 0). Fewer than three parts makes the
        ''' indexing throw.
        ''' </summary>
        Private Function ToCxXYZ(str As String) As CxXYZ

            Dim s As String() = str.Split(New Char() {","c})
            Return New CxXYZ(CDbl(s(0)), CDbl(s(1)), CDbl(s(2)))

        End Function

    End Class
End Class
