' Shared data types for the calculation. CountRecClass holds one result row and can copy another
' row into itself, and DataClass collects several values under each string key. Plain records
' describe layer data, check faces, added parameters, characteristics and outer wall lines. Two
' comparers order points along a line or arc and levels by height. The types do not call one
' another.
Imports BIMBaseCS.Data.Relation
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports BimBaseLib
Imports CadLib
Imports System.Data.SqlClient
Imports BIMBaseCS
Imports BIMBaseCS.Data
Imports BIMBaseNet.Geometries
Imports BIMBaseCS.Archi
Imports BIMBaseCS.MODEL
Imports CPTCalc.CalcGeometry3D
Imports CXSolidClass

Public Class CountRecClass
    Public pid As Integer '图纸ID
    Public floorfrom As Integer
    Public floorto As Integer '楼层序号
    Public paperName As String '图纸名称
    Public cptClass As String '构件类型
    Public Caption As String '标题
    Public fno As Integer
    Public fid As Integer
    Public guid As String '构件GUID
    Public name As String '构件名称
    Public position As String '构件位置
    Public formula As String '定额计算式
    Public result As Double '计算结果
    Public pfid As Integer '此记录的父级的fid，通过所在行判断父级
    Public OrderId As Integer
    Public AddStr As String = ""
    Public remark As String = "" '备注信息
    Public TQD As String = "" '是否带清单
    Public typeid As Integer
    Public prop As String = ""
    Public characteristic As String '族类型通过特性选择构件的特征信息，如果为空，则列出构件所在族所有构件，如果不为空，如果能匹配，则选择匹配的，如果不能枚举的，列出所有
    ''' <summary>
    ''' Declared without a type, so it holds any Object.
    ''' </summary>
    Public checkHost
    Public col3DCheckDedContent As List(Of CheckContent)
    Public col3DCheckAddContent As List(Of CheckContent)
    Public individualName As String
    Public projectName As String
    Public CalcCount As CalcCount

    ''' <summary>
    ''' 设置相关属性
    ''' </summary>
    ''' <param name="srcObj"></param>
    ''' <remarks></remarks>
    Public Sub SetValue(ByVal srcObj As CountRecClass)
        ' Copies the source's fields one by one. The two CheckContent lists and CalcCount are
        ' reference types, so afterwards both records share the same instances, and a change made
        ' through one shows in the other.
        pid = srcObj.pid
        floorfrom = srcObj.floorfrom
        floorto = srcObj.floorto
        ' A Nothing string is replaced by "" on the source itself before copying, so srcObj is
        ' changed too; the same check is repeated for name, position and formula.
        If srcObj.paperName = Nothing Then
            srcObj.paperName = ""
        End If
        paperName = srcObj.paperName
        cptClass = srcObj.cptClass
        Caption = srcObj.Caption
        fno = srcObj.fno
        fid = srcObj.fid
        guid = srcObj.guid
        If srcObj.name = Nothing Then
            srcObj.name = ""
        End If
        name = srcObj.name
        If srcObj.position = Nothing Then
            srcObj.position = ""
        End If
        position = srcObj.position
        If srcObj.formula = Nothing Then
            srcObj.formula = ""
        End If
        formula = srcObj.formula
        result = srcObj.result
        pfid = srcObj.pfid
        OrderId = srcObj.OrderId
        remark = srcObj.remark
        TQD = srcObj.TQD
        prop = srcObj.prop
        characteristic = srcObj.characteristic
        checkHost = srcObj.checkHost
        col3DCheckDedContent = srcObj.col3DCheckDedContent
        col3DCheckAddContent = srcObj.col3DCheckAddContent
        individualName = srcObj.individualName
        CalcCount = srcObj.CalcCount
    End Sub
End Class

Public Class DataClass
    ''' <summary>
    ''' Maps each key to a one-based VB Collection holding every value added under it, in insertion
    ''' order, with duplicates kept.
    ''' </summary>
    Private Insclo As New Dictionary(Of String, Collection)
    ''' <summary>
    ''' Appends to the key's list and creates the list on first use; for example, two calls with key
    ''' "a" make values available at GetValue("a", 1) and GetValue("a", 2).
    ''' </summary>
    Public Sub SetValue(ByVal value As Object, ByVal key As String)
        If Insclo.ContainsKey(key) = True Then
            Insclo.Item(key).Add(value)
        Else
            Dim lst As New Collection
            Insclo.Add(key, lst)
            lst.Add(value)
        End If
    End Sub
    ''' <summary>
    ''' Index is one-based, as Collection is. A missing key or an Index past the end returns "",
    ''' which cannot be told apart from a stored empty string. An Index below 1 passes the count
    ''' check and reaches Collection.Item, which rejects it.
    ''' </summary>
    Public Function GetValue(ByVal key As String, Optional ByVal Index As Integer = 1) As Object
        If Insclo.ContainsKey(key) = True Then
            Dim lst = Insclo.Item(key)
            If lst.Count >= Index Then
                Return lst.Item(Index)
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function
End Class

#Region "平面图要素 图层信息"
Public Class LayerDataClass
    ''' <summary>
    ''' Each instance creates its own three parameter objects, so these fields are not Nothing on a
    ''' new instance.
    ''' </summary>
    Public LayPro As New LayProClass
    Public PoleParam As New PoleParamClass
    Public AreaParam As New AreaParamClass
End Class
Public Class LayProClass
    Public pid As Integer

    Public pt1x As Single
    Public pt1y As Single
    Public upHeight1 As String
    Public pt2x As Single
    Public pt2y As Single
    Public upHeight2 As String
    Public downHeight As String


    Public isProper As Integer

End Class

Public Class PoleParamClass

    Public pid As Integer

    Public ptx As Single
    Public pty As Single
    Public rotate As Single
End Class
Public Class AreaParamClass
    Public pid As Integer

    Public x1 As Single
    Public y1 As Single
    Public x2 As Single
    Public y2 As Single
    Public ang As Single
    Public Height As Integer
End Class
#End Region

#Region "检查标识"
Public Class CheckFace
    Public id As Integer
    Public typename As String
    Public countitem As String
    Public face As String
End Class
#End Region

Public Class AddParam
    Public value As String
    Public id As String
    Public Sub New(ByVal id As String, ByVal value As String)
        Me.value = value
        Me.id = id
    End Sub
    ''' <summary>
    ''' Sets both fields to "", so a default instance never holds Nothing.
    ''' </summary>
    Public Sub New()
        value = ""
        id = ""
    End Sub
End Class


Public Class Characteristic
    Public Name As String
    Public IsInstance As Boolean
    Public Source As CharacteristicSource
    ''' <summary>
    ''' IsInstance is True only when isInstance is exactly "√". Any source other than "族库",
    ''' including an empty one, maps to DocFamily.
    ''' </summary>
    Public Sub New(name As String, isInstance As String, source As String)
        Me.Name = name
        Me.IsInstance = isInstance = "√"
        Me.Source = If(source = "族库", CharacteristicSource.LibFamily, CharacteristicSource.DocFamily)
    End Sub
End Class
Public Class OutWallLine
    Public Curve As CxCurve = Nothing
    Public HostElemId As Integer
    Public Sub New(curve As CxCurve, hostElemId As Integer)
        Me.Curve = curve
        Me.HostElemId = hostElemId
    End Sub
End Class
''' <summary>
''' Orders points by how far along Curve they sit from its start point; Curve must be set before
''' sorting.
''' </summary>
Public Class CompareCXPointByLine
    Implements IComparer(Of CxXYZ)
    Public Curve As CxCurve
    Public Function Compare(x As CxXYZ, y As CxXYZ) As Integer Implements IComparer(Of CxXYZ).Compare
        ' For a line, the order is by straight distance from the start point.
        If TypeOf Curve Is CxLine Then
            Dim p0 = Curve.Starxyz
            Dim d1 = p0.CalcDistance(x)
            Dim d2 = p0.CalcDistance(y)
            Return d1.CompareTo(d2)
        ElseIf TypeOf Curve Is CxArc Then
            ' For an arc, the order is by the angle from the start vector around the centre, in
            ' the range 0 to 2π. GetTowVectorAngle only gives 0 to 180 degrees, so a point lying
            ' clockwise about the plane normal gets 2π minus its angle; for example, a point 90°
            ' clockwise maps to 3π/2 and sorts after one 90° counter-clockwise.
            Dim c = CType(Curve, CxArc)
            Dim p0 = Curve.Starxyz - c.Orig
            Dim p1 = x - c.Orig
            Dim p2 = y - c.Orig
            Dim a1 = p0.GetTowVectorAngle(p1).ToRad
            ' The cross product points along Normal, at an angle near 0, for counter-clockwise
            ' points, and opposite it for clockwise ones; anything above the small tolerance
            ' counts as clockwise.
            If p0.CrossProduct(p1).GetTowVectorAngle(c.Plane.Normal) > 0.001 Then
                a1 = 2 * Math.PI - a1
            End If
            Dim a2 = p0.GetTowVectorAngle(p2).ToRad
            If p0.CrossProduct(p2).GetTowVectorAngle(c.Plane.Normal) > 0.001 Then
                a2 = 2 * Math.PI - a2
            End If
            Return a1.CompareTo(a2)
        End If
    End Function
End Class

Class CompareLevelInfo
    Implements IComparer(Of LevelInfo)
    ''' <summary>
    ''' Sorts levels from lowest to highest Height, and equal heights compare as equal.
    ''' </summary>
    Public Function Compare(x As LevelInfo, y As LevelInfo) As Integer Implements IComparer(Of LevelInfo).Compare
        Return x.Height.CompareTo(y.Height)
    End Function
End Class
