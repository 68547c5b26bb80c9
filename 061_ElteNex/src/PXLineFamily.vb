' Drainage pipe line family that turns a pipe element and its ConduitLineItem into
' SingleRealityModel records whose Formula strings carry length, quantity and scale terms. The
' split-segment constructor supplies the line item, a length and an id suffix; the two
' formula-building result methods return Nothing without that line item. Each entry of the item's
' length array is either a number or "?", which falls back to the Length property, itself computed
' lazily from CurrLineLength when no length was given.
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.ComponentsParts
Imports AZPropertyOperation
Imports RaldaZa.Az3D.Base.SingleRealityModel
Imports RevitExtension
Imports RevitExtension.ConduitLineItem
''' <summary>
''' 排水管线行类
''' </summary>
Friend Class PXLineFamily
    Inherits LineBaseFamily

    ''' <summary>
    ''' 拆分后包含的ID
    ''' </summary>
    Private _idAppnd As String = "_ipPX"

    ''' <summary>
    ''' A stored 0 counts as not yet computed, so a zero length triggers CurrLineLength again on
    ''' every read.
    ''' </summary>
    Friend Overrides ReadOnly Property Length() As Double
        Get
            If _length = 0.0F Then

                _length = CurrLineLength()

            End If
            Return _length
        End Get
    End Property
    Private _length As Double = 0.0F


    ''' <summary>
    ''' 管线项
    ''' </summary>
    Private _lineItem As ConduitLineItem = Nothing
    ''' <summary>
    ''' 初始化函数
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="prop"></param>
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
        Dim accessType As New List(Of AccessoriesType) From {
                AccessoriesType.过渡件
            }
        InitAccessTypeConne(accessType)
    End Sub
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
        Dim accessType As New List(Of AccessoriesType) From {
        AccessoriesType.过渡件
    }
        InitAccessTypeConne(accessType)
    End Sub
    ''' <summary>
    ''' Constructor for one split segment: it keeps the line item, preset length and id suffix but
    ''' registers no accessory types.
    ''' </summary>
    Friend Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String), ByVal currLength As Double, lineItem As ConduitLineItem, ByVal idAppnd As String)
        MyBase.New(elem, prop, propertyDic)
        Me._idAppnd = idAppnd
        Me._length = currLength
        Me._lineItem = lineItem
    End Sub

    Friend Sub New(elemId As String, prop As AZPropertyOperation.BaseProperty, ByVal propertyDic As Dictionary(Of String, String), ByVal currLength As Double)
         MyBase.New(elemId, prop, propertyDic, currLength)
    End Sub
    ''' <summary>
    ''' 计算管道的碎片结果，支持当段多个管线段
    ''' </summary>
    ''' <returns></returns>
    Friend Function CalculationIncorporeityResultList() As List(Of SingleRealityModel)
        If _lineItem Is Nothing Then
            Return Nothing
        End If
        Dim result As New List(Of SingleRealityModel)
        Dim srm As SingleRealityModel
        Dim currLength As Double = 0.0F
        For Each itemLenStr As String In _lineItem.GetLengthArray()
            If String.IsNullOrEmpty(itemLenStr) Then
                Continue For
            End If
            If Not itemLenStr.Equals("?") Then
                ' Double.TryParse sets currLength to 0 when the text is not a number.
                Double.TryParse(itemLenStr, currLength)
            Else
                currLength = Length
            End If
            ' The model id is the element's integer id followed by the suffix text, e.g. 1234 and
            ' "7" give 12347; CInt throws when that text is not a number in Int32 range.
            srm = New SingleRealityModel(CInt(String.Format("{0}{1}", CurrElement.Id.IntegerValue, _idAppnd)), CSByte(FloorNumber), SystemId, PropertyHashCode, CalcuItemEnum.Volume, PropertyDic, 0L)

            Dim cmoStr As String = String.Format("{0}{1}{2}", ReturnsSingleFormula(CtpName, currLength, False), ReturnsSingleFormula(QSSLStr, 1, False), ReturnsSingleFormula(LineScaleStr, _lineItem.Scale, False))
            srm.Formula = cmoStr
            result.Add(srm)
        Next
        Return result
    End Function
    ''' <summary>
    ''' Folds all length entries into one model: each distinct length appears once with its
    ''' occurrence count as quantity, minus ylStr when given, and the terms are joined through
    ''' CumsumReturnsFormula.
    ''' </summary>
    Friend Function CalculationIncorporeityResult(ylStr As String) As SingleRealityModel
        If _lineItem Is Nothing Then
            Return Nothing
        End If

        Dim currLength As Double = 0.0F
        Dim srmFormulaStr As String = String.Empty
        Dim itemFormulaStr As String = String.Empty
        Dim setCount As Integer = 1
        For Each itemLenStr As String In _lineItem.GetLengthArray().Distinct()
            ' Counting runs over the full array, so for entries "3", "3", "5" the term for 3 gets
            ' quantity 2 and the term for 5 gets 1.
            setCount = _lineItem.GetLengthArray().Count(Function(x) x = itemLenStr)
            If String.IsNullOrEmpty(itemLenStr) Then
                Continue For
            End If
            If Not itemLenStr.Equals("?") Then
                Double.TryParse(itemLenStr, currLength)
            Else
                currLength = Length
            End If
            If String.IsNullOrEmpty(ylStr) Then
                itemFormulaStr = String.Format("({0}{1})", currLength, ReturnsSingleFormula(QSSLStr, setCount, False))
            Else
                itemFormulaStr = String.Format("({0}-{1}){2}", currLength, ylStr, ReturnsSingleFormula(QSSLStr, setCount, False))
            End If

            If String.IsNullOrEmpty(srmFormulaStr) Then
                srmFormulaStr = itemFormulaStr
            Else
                srmFormulaStr = CumsumReturnsFormula(srmFormulaStr, itemFormulaStr)
            End If

        Next
        If String.IsNullOrEmpty(srmFormulaStr) Then

            ' No usable entries leave an empty formula, replaced by "0.0" so the model still
            ' carries a value.
            srmFormulaStr = "0.0"

        End If
        Dim srm As SingleRealityModel = New SingleRealityModel(CInt(String.Format("{0}{1}", CurrElement.Id.IntegerValue, _idAppnd)), CSByte(FloorNumber), SystemId, PropertyHashCode, CalcuItemEnum.Volume, PropertyDic, 0L)
        Dim cmoStr As String = String.Format("{0}{1}{2}", CtpName, srmFormulaStr, ReturnsSingleFormula(LineScaleStr, _lineItem.Scale, False))
        srm.Formula = cmoStr

        Return srm
    End Function
    ''' <summary>
    ''' DLT功能版本
    ''' </summary>
    Friend Function CalculationIncorporeityResult_DLT() As SingleRealityModel
        Dim srm As SingleRealityModel = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CalcuItemEnum.Length, PropertyDic, 0L)
        srm.Formula = "0.0"
        Return srm
    End Function
End Class
