' Line family that reports a length read from the element's WGBeamLenStr parameter, converted to
' millimetres and optionally to metres, and caches the last value for ComputedResult; unlike
' sibling families it registers no accessory types.
Imports RaldaZa.Az3D.Base
Imports AZPropertyOperation
''' <summary>
''' 构件模型
''' </summary>
Friend Class GCLineFamily
    Inherits LineBaseFamily

    ''' <summary>
    ''' Holds whatever the most recent LineLength call produced, so it stays 0 until LineLength has
    ''' run.
    ''' </summary>
    Friend Overrides ReadOnly Property ComputedResult() As Double
        Get
            Return _computedResult
        End Get
    End Property

    ''' <summary>
    ''' 计算结果
    ''' </summary>
    Private _computedResult As Double = 0.0F

    ''' <summary>
    ''' 初始化构件模型
    ''' </summary>
    ''' <param name="elem">图元</param>
    ''' <param name="prop">属性</param>
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)

    End Sub
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)

    End Sub
    Friend Sub New(elemId As String, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String), ByVal currLength As Double)
        MyBase.New(elemId, prop, propertyDic, currLength)
    End Sub
    ''' <summary>
    '''  表面积或管道长度函数
    ''' </summary>
    Friend Overrides Function LineLength(Optional ByVal isExtension As Boolean = True, Optional ByVal isToMi As Boolean = True) As Double

        Dim lengthPara As Autodesk.Revit.DB.Parameter = CurrElement.LookupParameter(WGBeamLenStr)
        Dim currLength As Double = 0.0F

        If lengthPara IsNot Nothing Then
            ' Revit stores lengths in internal feet; 304.8 turns them into millimetres, e.g. 10 ft
            ' becomes 3048 mm. A missing parameter leaves the length at 0.
            currLength = lengthPara.AsDouble() * 304.8
        End If
        CumsumReturnsFormula(CtpName, currLength)
        ' With isToMi the millimetres become metres rounded to DecimalPlace, e.g. 3048 mm gives
        ' 3.048.
        If isToMi Then
            currLength = Math.Round(currLength / 1000, DecimalPlace)
        End If
        '当前表面积加工后的计算值
        _computedResult = currLength
        Return currLength
    End Function


End Class
