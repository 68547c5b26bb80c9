Imports Autodesk.Revit.DB
Imports PeltaTia
Imports AZPropertyOperation
Imports Bll3D = RaldaZa.Az3D.Base


''' <summary>
''' 构件基类型
''' </summary>
''' <remarks></remarks>
Public Class BasicsFamily
    Implements IBaseFamily
    Friend Overridable ReadOnly Property Length As Double = 0

    ''' <summary>
    ''' 清单定额的JS计算公式
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property JSReturnsFormula As String = String.Empty

    Friend Property IsZeroClearingReturnsFormula As Boolean = True

    Friend Property DecimalPlace As Integer = 3

    Friend PropModel As BaseProperty

    Friend Overridable ReadOnly Property Unit As String
        Get
            Return "m"
        End Get
    End Property
    Friend Overridable ReadOnly Property ComputedResult As Double
        Get
            Return _computedResult
        End Get
    End Property
    Private _computedResult As Double = 0

    Public Overridable ReadOnly Property Endpoints As IList(Of XYZ)


    Friend Overridable ReadOnly Property ConnectingElements() As IList(Of Element)
    Friend ReadOnly Property CurrElement() As Element
    Private _CurrElementID As String
    Friend ReadOnly Property CurrElementId() As String
        Get
            If String.IsNullOrEmpty(_CurrElementID) AndAlso Not (CurrElement Is Nothing) Then
                _CurrElementID = CurrElement.Id.IntegerValue
            End If
            Return _CurrElementID
        End Get
    End Property
    ''' <summary>
    ''' 获取名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property CtpName As String
        Get
            Dim result As String = String.Empty
            If Not (CurrElement Is Nothing) Then
                result = CurrElement.Name
            End If
            If _PropertyDic.Count > 0 AndAlso _PropertyDic.ContainsKey(CommStr.FamilyName) Then
                result = _PropertyDic(CommStr.FamilyName)
            End If

            result = RemoveSquareBrackets(result)
            Return result
        End Get
    End Property
    ''' <summary>
    ''' 获取构件类型
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property CtpType As String
        Get
            Dim result As String = String.Empty
            If _PropertyDic.Count > 0 AndAlso _PropertyDic.ContainsKey(CommStr.KeyOne) Then
                result = _PropertyDic(CommStr.KeyOne)
            End If
            Return result
        End Get
    End Property

    Friend ReadOnly Property ProfessionalTypes As String
        Get
            Dim result As String = String.Empty
            If _PropertyDic.Count > 0 AndAlso _PropertyDic.ContainsKey(CommStr.RevitCategory) Then
                result = _PropertyDic(CommStr.RevitCategory)
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' 获取楼层编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property FloorNumber As Integer
        Get
            Dim result As Integer = 0
            If _PropertyDic.Count > 0 AndAlso _PropertyDic.ContainsKey(CommStr.LevelCode) Then
                Integer.TryParse(_PropertyDic(CommStr.LevelCode).Replace(CommStr.Layer, ""), result)
            End If
            Return result
        End Get
    End Property
    ''' <summary>
    ''' 获取系统分类
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property SystemId As Integer
        Get
            Dim result As Integer = 0
            If _PropertyDic.Count > 0 AndAlso _PropertyDic.ContainsKey(CommStr.SystemTypeCode) Then
                Integer.TryParse(_PropertyDic(CommStr.SystemTypeCode), result)
            End If
            Return result
        End Get
    End Property

    Friend ReadOnly Property PropertyDic As Dictionary(Of String, String)

    Private _OtherAccessoriesList As List(Of AccessoriesFamily)
    Friend ReadOnly Property OtherAccessoriesList() As List(Of AccessoriesFamily)
        Get
            If _OtherAccessoriesList Is Nothing Then
                _OtherAccessoriesList = New List(Of AccessoriesFamily)
            End If
            Return _OtherAccessoriesList
        End Get
    End Property

    Private _AccessoriesList As List(Of AccessoriesFamily)
    ''' <summary>
    ''' 综合基类附加的的配件
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property AccessoriesList() As List(Of AccessoriesFamily)
        Get
            If _AccessoriesList Is Nothing Then
                _AccessoriesList = New List(Of AccessoriesFamily)
            End If
            Return _AccessoriesList
        End Get
    End Property

    Private _IsOutPutAmount As Boolean = False
    Friend ReadOnly Property IsOutPutAmount As Boolean
        Get
            If _PropertyDic.Count > 0 AndAlso _PropertyDic.ContainsKey(CommStr.OutputQuantity) Then
                _IsOutPutAmount = _PropertyDic(CommStr.OutputQuantity) = CommStr.Yes
            End If
            Return _IsOutPutAmount
        End Get
    End Property

    ''' <summary>
    ''' 获取当前构件是否需要计算工程量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overridable ReadOnly Property IsIncorporeity As Boolean
        Get
            Return _isIncorporeity
        End Get
    End Property
    Private _isIncorporeity As Boolean = False

    Friend Overridable ReadOnly Property IsOtherCalculatedQuantity As Boolean
        Get
            Return False
        End Get
    End Property

    Friend ReadOnly Property PropertyHashCode As Integer
        Get
            Return PropModel.PropertyOldNameToString(_PropertyDic).GetHashCode()
        End Get
    End Property

    Sub New(ByVal elem As Element, ByVal prop As BaseProperty)
        _CurrElement = elem
        _Endpoints = PipeElemCommonClass.GetElementXYZ(elem)
        _ConnectingElements = PipeElemCommonClass.ConnectorElements(elem, Nothing)
        PropModel = prop
        _PropertyDic = prop.GetPropertyValueAndRevitParameterGroupDictionary(elem)
    End Sub
    Sub New(ByVal elem As Element, ByVal prop As BaseProperty, ByVal propertyDic As Dictionary(Of String, String))
        _CurrElement = elem
        _Endpoints = PipeElemCommonClass.GetElementXYZ(elem)
        _ConnectingElements = PipeElemCommonClass.ConnectorElements(elem, Nothing)
        PropModel = prop
        _PropertyDic = propertyDic
    End Sub

    Sub New(ByVal elemId As String, ByVal prop As BaseProperty, ByVal propertyDic As Dictionary(Of String, String))
        _CurrElement = Nothing
        _CurrElementID = elemId
        _Endpoints = New List(Of XYZ)
        _ConnectingElements = New List(Of Element)
        PropModel = prop
        _PropertyDic = propertyDic
        _isIncorporeity = True
    End Sub

    ''' <summary>
    ''' 返回单条的JS计算公式
    ''' </summary>
    ''' <param name="cptName"></param>
    ''' <param name="value"></param>
    ''' 默认是转换为米；
    ''' <param name="isToM"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ReturnsSingleFormula(ByVal cptName As String, ByVal value As Double, Optional ByVal isToM As Boolean = True) As String
        If isToM Then
            Return String.Format("%{0}%={1}", cptName, Math.Round(value / 1000, Me.DecimalPlace))
        End If
        Return String.Format("%{0}%={1}", cptName, value)
    End Function

    ''' <summary>
    ''' 拼接JS公式信息
    ''' </summary>
    ''' <param name="cptName"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Friend Sub CumsumReturnsFormula(ByVal cptName As String, ByVal value As Double)
        If IsZeroClearingReturnsFormula And value = 0 Then Exit Sub

        If String.IsNullOrEmpty(_JSReturnsFormula) Then
            _JSReturnsFormula = ReturnsSingleFormula(cptName, value)
        Else
            _JSReturnsFormula = String.Format("{0}+{1}", _JSReturnsFormula, ReturnsSingleFormula(cptName, value))
        End If
    End Sub

    Friend Sub ReplaceJSReturnsFormula(ByVal oldValue As String, ByVal newValue As String)
        _JSReturnsFormula = _JSReturnsFormula.Replace(oldValue, newValue)
    End Sub


    ''' <summary>
    ''' 拼接JS公式信息
    ''' </summary>
    ''' <param name="jsFormula"></param>
    ''' <remarks></remarks>
    Friend Sub CumsumReturnsFormula(ByVal jsFormula As String)
        If String.IsNullOrEmpty(jsFormula) Then Exit Sub
        If String.IsNullOrEmpty(_JSReturnsFormula) Then
            _JSReturnsFormula = jsFormula
        Else
            _JSReturnsFormula = String.Format("{0}+{1}", _JSReturnsFormula, jsFormula)
        End If
    End Sub
    ''' <summary>
    ''' 重载：拼接JS公式信息，注意：返回Ret
    ''' </summary>
    ''' <param name="jsRet"></param>
    ''' <param name="jsFormula"></param>
    ''' <remarks></remarks>
    Friend Function CumsumReturnsFormula(ByVal jsRet As String, ByVal jsFormula As String) As String
        If String.IsNullOrEmpty(jsFormula) Then Return jsRet
        If String.IsNullOrEmpty(jsRet) Then
            jsRet = jsFormula
        Else
            jsRet = String.Format("{0}+{1}", jsRet, jsFormula)
        End If
        Return jsRet
    End Function

    ''' <summary>
    ''' 执行计算
    ''' </summary>
    ''' <param name="isExtension">是否为延长米</param>
    ''' <param name="isToMi">是否返回米单位;传入False：返回毫米</param>
    ''' <remarks></remarks>
    Friend Overridable Sub ExecCompute(Optional ByVal isExtension As Boolean = True, Optional ByVal isToMi As Boolean = True)
        _JSReturnsFormula = ReturnsSingleFormula(CtpName, 1, False)
        _computedResult = 1
    End Sub
    ''' <summary>
    ''' 毫米转换为米单位
    ''' </summary>
    ''' <param name="val"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ToMiUnit(ByVal val As Double) As Double
        Return Math.Round(val / 1000, Me.DecimalPlace)
    End Function

    Protected Function ToDecimalPlace(ByVal val As Double) As Double
        Return Math.Round(val, Me.DecimalPlace)
    End Function

    ''' <summary>
    ''' 获取属性的值转换为double
    ''' </summary>
    ''' <param name="proName">属性名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetPropertyToDouble(ByVal proName As String) As Double
        Dim result As Double = 0
        If Me.PropertyDic.ContainsKey(proName) Then
            Double.TryParse(Me.PropertyDic(proName), result)
        End If
        Return result
    End Function

    Protected Function GetPropertyToInteger(ByVal proName As String) As Integer
        Dim result As Integer = 0
        If Me.PropertyDic.ContainsKey(proName) Then
            Integer.TryParse(Me.PropertyDic(proName), result)
        End If
        Return result
    End Function
    Protected Function GetPropertyToString(ByVal proName As String) As String
        Dim result As String = ""
        If Me.PropertyDic.ContainsKey(proName) Then
            result = Me.PropertyDic(proName)
        End If
        Return result
    End Function

    Friend Overridable Function DefaultCalcuRulesFormula() As List(Of Bll3D.Model.CalcuRulesFormula)
        Dim l As New List(Of Bll3D.Model.CalcuRulesFormula)
        Dim ff As New Bll3D.Model.CalcuRulesFormula With {.ItemName = Bll3D.CalcuItemEnum.PAZKTFS, .FormulaString = Me.JSReturnsFormula, .FormulaValue = 1}
        l.Add(ff)
        Return l
    End Function

    Friend Function RemoveSquareBrackets(ByVal str As String) As String
        Dim value = str
        If String.IsNullOrEmpty(value) Then Return value

        If value.Contains(CommStr.SquareBrackets1) Then
            value = value.Replace("【"c, " "c)
        End If
        If value.Contains(CommStr.SquareBrackets2) Then
            value = value.Replace("】"c, " "c)
        End If


        Return value
    End Function

    ''' <summary>
    ''' 删除字符串的【】，包含【】的内容
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Friend Sub CutStr(ByRef str As String)
        '如果包含【和】
        If (str.Contains(CommStr.SquareBrackets1) And str.Contains(CommStr.SquareBrackets2)) Then
            '如果【在前面
            If str.IndexOf("【"c) < str.IndexOf("】"c) Then
                str = str.Substring(0, str.IndexOf("【"c)) + str.Substring(str.IndexOf("】"c) + 1)

                CutStr(str)
            End If

        End If
    End Sub

    Friend Overridable Function DefaultCalcuRulesFormula1() As List(Of Bll3D.SingleRealityModel)
        Dim l As New List(Of Bll3D.SingleRealityModel)
        Dim ff As New Bll3D.SingleRealityModel(Me.CurrElementId, Me.FloorNumber, Me.SystemId, Me.PropertyHashCode, Bll3D.CalcuItemEnum.PAZKTFS, Me.PropertyDic, Me.IsIncorporeity, 0)
        ff.Formula = Me.JSReturnsFormula
        l.Add(ff)
        Return l
    End Function
    ''' <summary>
    ''' 返回属性栏中的值
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetPropertyDicByValue(ByVal key As String) As String
        Dim result As String = String.Empty
        If PropertyDic IsNot Nothing AndAlso PropertyDic.Count > 0 Then
            If PropertyDic.ContainsKey(key) Then
                result = PropertyDic(key)
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' 返回属性的值转换为double
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetPropertyDicByValueToDouble(ByVal key As String) As Double
        Dim result As Double = 0
        Double.TryParse(GetPropertyDicByValue(key), result)
        Return result
    End Function

End Class
