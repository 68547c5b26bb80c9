' Extends the quantity model with the component's key/value property dictionary. Three
' assembly-internal properties read the 构件名称, 构件类型 and 专业类型 entries as text, each falling back to
' an empty string. The base constructor sets the IDs, floor, computation item and region first,
' and then the dictionary is stored.
Imports RaldaZa.AzBase3D

''' <summary>
''' 作为单体物理量模型（输出模型）
''' </summary>
''' <remarks>每一个将每一个影响最终产生工程量的计算结果模型化</remarks>
Public Class SingleRealityVModel
    Inherits ComponentsPartsModel
    Private ReadOnly _propertyDic As Dictionary(Of String, String)
    Friend ReadOnly Property PropertyDic As Dictionary(Of String, String)
        Get
            Return _propertyDic
        End Get
    End Property

    Friend ReadOnly Property CtpName As String
        Get
            Dim name As String = String.Empty
            ' The empty string comes back when the dictionary is empty or lacks the key; for
            ' example, a dictionary holding only 构件类型 gives CtpType its value but CtpName "".
            If _propertyDic.Count > 0 AndAlso _propertyDic.ContainsKey("构件名称") Then _
                name = _propertyDic("构件名称")
            Return name
        End Get
    End Property
    Friend ReadOnly Property CtpType As String
        Get
            Dim name As String = String.Empty
            If _propertyDic.Count > 0 AndAlso _propertyDic.ContainsKey("构件类型") Then _
                name = _propertyDic("构件类型")
            Return name
        End Get
    End Property
    Friend ReadOnly Property SpecialtyType As String
        Get
            ' Returns 专业类型 as raw text, where RealityModel.SpecialityType parses the same key into
            ' an enum.
            Dim name As String = String.Empty
            If _propertyDic.Count > 0 AndAlso _propertyDic.ContainsKey("专业类型") Then _
                name = _propertyDic("专业类型")
            Return name
        End Get
    End Property
    ''' <summary>
    '''     构造一个工程量
    ''' </summary>
    ''' <param name = "graphicId">图元ID</param>
    ''' <param name="floorNum"></param>
    ''' <param name = "systemId">系统ID</param>
    ''' <param name = "propertyId">物理构件属性ID</param>
    ''' <param name="calcutItem">对应规则项ID</param>
    ''' <param name="realityPropertyDic"></param>
    ''' <param name = "regionId">区域ID</param>
    Public Sub New(graphicId As Integer, floorNum As SByte, systemId As Integer, propertyId As Integer, calcutItem As ComputationalItemType, realityPropertyDic As Dictionary(Of String, String), Optional regionId As Long = 0)
        MyBase.New(graphicId, floorNum, systemId, propertyId, calcutItem, regionId)
        ' Stored by reference, not copied, so later edits by the caller show through; a null
        ' dictionary makes all three properties throw.
        _propertyDic = realityPropertyDic
    End Sub
End Class
