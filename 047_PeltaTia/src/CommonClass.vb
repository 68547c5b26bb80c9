' Shared helpers for a Revit add-in's forms and data: reflection-based deep copying, bringing an
' already open form to the front, converting between "r,g,b" text and Revit or .NET colors,
' splitting condition strings on their operator, lenient conversions from Object, trimming and
' extracting decimals, timing an action, flattening string dictionaries, and evaluating arithmetic
' text through DataTable.Compute. Every member is Shared and independent, so the class holds no
' state and needs no particular call order.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public Class CommonClass
#Region "DeepCopy"
    '深度拷贝
    Public Shared Function DeepCopy(Of T)(obj As T) As T
        ' A fresh identity table is created on each call, so copies from separate calls never
        ' share objects.
        Return CType(DeepCopy(obj, New System.Runtime.CompilerServices.ConditionalWeakTable(Of Object, Object)()), T)
    End Function

    ' visited maps each source object already copied to its copy, so shared and circular
    ' references keep pointing to one copy.
    Private Shared Function DeepCopy(obj As Object, visited As System.Runtime.CompilerServices.ConditionalWeakTable(Of Object, Object)) As Object
        ' Strings are immutable, so the same instance is returned rather than a copy.
        If obj Is Nothing OrElse TypeOf obj Is String Then Return obj
        Dim objType = obj.GetType()

        ' Boxed value types are returned as they are, without copying the fields inside them.
        If objType.IsValueType Then Return obj '如果对象是值类型
        Dim done As Object = Nothing
        If visited.TryGetValue(obj, done) Then Return done
        If objType.IsArray Then
            ' Elements of a one-dimensional array are copied by recursion; other ranks keep
            ' the elements of the shallow clone.
            Dim arr = CType(CType(obj, Array).Clone(), Array)
            ' The clone is registered before its elements are copied, so an element that points
            ' back to this array resolves to the clone and does not recurse forever.
            visited.Add(obj, arr)
            If arr.Rank = 1 Then
                For i = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                    arr.SetValue(DeepCopy(arr.GetValue(i), visited), i)
                Next
            End If
            Return arr
        End If
        ' Needs a public parameterless constructor; a type without one throws here, and that
        ' exception is not caught.
        Dim copy As Object = Activator.CreateInstance(obj.GetType())
        ' Registered before the fields are filled, for the same cycle reason as with arrays.
        visited.Add(obj, copy)
        Dim fields = obj.GetType().GetFields(Reflection.BindingFlags.[Public] Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

        For Each field In fields
            Try
                ' A field that cannot be read or set is skipped silently and keeps the value the
                ' constructor gave it.
                field.SetValue(copy, DeepCopy(field.GetValue(obj), visited))
            Catch ex As System.Exception
            End Try
        Next

        Return copy
    End Function
#End Region

#Region "窗体是否打开"
    ''' <summary>
    ''' 判断窗体是否已存在,如果已经存在则将已有窗体置于最前端
    ''' </summary>
    ''' <param name="ofrm">打开的窗体</param>
    ''' <returns></returns>
    Public Shared Function IsFromOpen(ByVal ofrm As Form) As Boolean
        Dim IsOpened As Boolean = False
        For Each openedfrm As Form In Application.OpenForms
            If openedfrm.Name = ofrm.Name Then
                ' Setting TopMost on and then off raises the window above all others once, without
                ' leaving it pinned on top.
                openedfrm.TopMost = True '使窗体置于所有窗体的最前端
                openedfrm.TopMost = False '恢复为普通窗体
                openedfrm.Activate() '如果窗体最小化,将其恢复,否则窗体不动
                IsOpened = True
                ' Only the first form with a matching name is brought forward.
                Exit For
            End If
        Next
        Return IsOpened
    End Function
#End Region

#Region "颜色操作"
    ''' <summary>
    ''' 获取revit中的颜色对象
    ''' </summary>
    ''' <param name="strCol">颜色字符</param>
    ''' <returns></returns>
    Public Shared Function GetRevitColor(ByVal strCol As String) As Autodesk.Revit.DB.Color
        Dim strValue As String() = strCol.Split(New Char() {","c})
        Dim col = New Autodesk.Revit.DB.Color(CByte(CInt(strValue(0))), CByte(CInt(strValue(1))), CByte(CInt(strValue(2))))
        Return col
    End Function

    ''' <summary>
    ''' 获取revit颜色对象的rgb字符串
    ''' </summary>
    ''' <param name="Col">颜色字符</param>
    ''' <returns></returns>
    Public Shared Function GetColorRGBStr(ByVal Col As Autodesk.Revit.DB.Color) As String
        Return String.Format("{0},{1},{2}", Col.Red, Col.Green, Col.Blue)
    End Function

    ''' <summary>
    ''' 获取.net中的颜色对象
    ''' </summary>
    ''' <param name="strCol">颜色字符</param>
    ''' <returns></returns>
    Public Shared Function GetColor(ByVal strCol As String) As Drawing.Color
        Dim strValue As String() = strCol.Split(New Char() {","c})
        Dim col = Drawing.Color.FromArgb(CInt(strValue(0)), CInt(strValue(1)), CInt(strValue(2)))
        Return col
    End Function

    ''' <summary>
    ''' 获取.net颜色对象的rgb字符串
    ''' </summary>
    ''' <param name="Col">颜色字符</param>
    ''' <returns></returns>
    Public Shared Function GetColorRGBStr(ByVal Col As Drawing.Color) As String
        Return String.Format("{0},{1},{2}", Col.R, Col.G, Col.B)
    End Function

    ''' <summary>
    ''' 是否是颜色字符
    ''' </summary>
    ''' <param name="str">颜色字符</param>
    ''' <returns></returns>
    Public Shared Function IsColorRGBStr(ByVal str As String) As Boolean
        Dim pattern As String = "^\d{1,3},\d{1,3},\d{1,3}$" '颜色字符正则
        Dim reg As New Regex(pattern)
        Return reg.IsMatch(str)
    End Function
#End Region

#Region "条件分隔符"
    ''' <summary>
    ''' 区分字符串中的连接符
    ''' </summary>
    ''' <param name="condStr">条件字符串</param>
    ''' <param name="fh">条件分隔符</param>
    ''' <returns></returns>
    Public Shared Function ConditionSplit(ByVal condStr As String, ByRef fh As String) As String()
        '分离多个条件
        Dim condStrs As String()

        If condStr.Contains(ConditionContent.xchgfe) OrElse condStr.Contains(ConditionContent.xchgf) Then
            fh = ConditionContent.xchgf
            Dim [cStr] = condStr.Replace(ConditionContent.xchgf, ConditionContent.zzcj)
            [cStr] = [cStr].Replace(ConditionContent.xchgfe, ConditionContent.zzcj) '不区分符号中英文
            condStrs = [cStr].Split("|"c)
        ElseIf condStr.Contains(ConditionContent.cjhf) OrElse condStr.Contains(ConditionContent.cjhfe) Then
            fh = ConditionContent.cjhfe
            Dim [cStr] = condStr.Replace(ConditionContent.cjhfe, ConditionContent.zzcj)
            [cStr] = [cStr].Replace(ConditionContent.cjhf, ConditionContent.zzcj)
            condStrs = [cStr].Split("|"c)
        ElseIf condStr.Contains(ConditionContent.cjfhe) OrElse condStr.Contains(ConditionContent.cjfh) Then
            fh = ConditionContent.cjfh
            Dim [cStr] = condStr.Replace(ConditionContent.cjfh, ConditionContent.zzcj)
            [cStr] = [cStr].Replace(ConditionContent.cjfhe, ConditionContent.zzcj)
            condStrs = [cStr].Split("|"c)
        ElseIf condStr.Contains(ConditionContent.denghao) Then
            fh = ConditionContent.denghao
            condStrs = condStr.Split("="c) '分离多个条件
        ElseIf condStr.Contains(ConditionContent.dayu) OrElse condStr.Contains(ConditionContent.dayudy) Then
            fh = ConditionContent.dayudy
            Dim [cStr] = condStr.Replace(ConditionContent.dayudy, ConditionContent.zzcj)
            [cStr] = [cStr].Replace(ConditionContent.dayu, ConditionContent.zzcj)
            condStrs = [cStr].Split("|"c)
        ElseIf condStr.Contains(ConditionContent.xiaoyu) OrElse condStr.Contains(ConditionContent.xiaoyudy) Then
            fh = ConditionContent.xiaoyudy
            Dim [cStr] = condStr.Replace(ConditionContent.xiaoyudy, ConditionContent.zzcj)
            [cStr] = [cStr].Replace(ConditionContent.xiaoyu, ConditionContent.zzcj)
            condStrs = [cStr].Split("|"c)
        Else
            condStrs = Nothing
        End If
        Return condStrs
    End Function
#End Region

#Region "加密解密"
    ''' <summary>
    ''' 对字符串进行解密
    ''' </summary>
    ''' <param name="cont">字符串</param>
    ''' <returns></returns>
    Public Shared Function DecryptByString(ByVal cont As String) As String
        Dim str = SBase64.DecodingForString(cont)
        str = DEncrypt.Decrypt(str)
        Return str
    End Function

    ''' <summary>
    ''' 对字符串进行加密
    ''' </summary>
    ''' <param name="cont">字符串</param>
    ''' <returns></returns>
    Public Shared Function EncryptByString(ByVal cont As String) As String
        Dim mima = DEncrypt.Encrypt(cont)
        mima = SBase64.EncodingForString(mima)
        Return (mima)
    End Function
#End Region

#Region "判断是否为空"
    ''' <summary>
    ''' 将object变量转为字符串，如果为NULL则返回"",成功返回字符串,失败返回""
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    Public Shared Function ToIsNullByString(obj As Object) As String
        Dim strValue As String = ""
        Try
            ' CStr(Nothing) gives Nothing, which If turns into "". A value that cannot convert
            ' throws, is caught, and also yields "".
            strValue = If(CStr(obj), "")
        Catch ex As Exception
        End Try

        Return strValue
    End Function

    ''' <summary>
    ''' 将object变量转为int，如果为NULL则返回0,成功返回整数,失败返回0
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    Public Shared Function ToIsNullByInteger(obj As Object) As Integer
        Dim strValue As Integer = 0
        Try
            ' CInt rounds half to even, so "2.5" gives 2 and "3.5" gives 4. Nothing gives 0, and
            ' text such as "abc" throws and leaves 0.
            strValue = CInt(obj)
        Catch ex As Exception
        End Try

        Return strValue
    End Function

    ''' <summary>
    ''' 将object变量转为布尔值，如果为NULL则返回False,成功返回布尔值,失败返回False
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    Public Shared Function ToIsNullByBoolean(obj As Object) As Boolean
        Dim strValue As Boolean = False
        Try
            ' A nonzero number or "True" gives True. Text that cannot convert throws and leaves
            ' False.
            strValue = CBool(obj)
        Catch ex As Exception
        End Try

        Return strValue
    End Function
#End Region

#Region "取小数点后6位"
    ''' <summary>
    ''' 取小数点后6位
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    Public Shared Function ToReserveDecimal(obj As Double) As Double
        Dim strValue As Double = 0
        ' Floor truncates toward negative infinity: 1.23456789 becomes 1.234567, while -1.23456789
        ' becomes -1.234568.
        strValue = Math.Floor(obj * 1000000) / 1000000
        Return strValue
    End Function

    ''' <summary>
    ''' 仅保留指定位数小数
    ''' </summary>
    ''' <param name="val"></param>
    ''' <param name="numbr">小数点后几位</param>
    ''' <returns></returns>
    Public Shared Function ToReserveDecimals(ByVal val As Double, Optional ByVal numbr As String = "14") As Double
        Dim strValue As Double = 0
        ' numbr is spliced into the quantifier, so it controls how many characters after the
        ' integer part are kept.
        Dim pattern As String = "^-?\d+(.\d{0," & numbr & "})?"
        Dim reg As New Regex(pattern)
        Try
            ' "f14" writes the number with fixed decimals. For example, 3.14159 with numbr "2"
            ' gives "3.14159000000000"; the match is "3.14", which converts to 3.14. A failed
            ' conversion returns 0.
            Dim strnew As String = reg.Match(val.ToString("f14")).Value
            strValue = CDbl(strnew)
        Catch ex As Exception
        End Try

        Return strValue
    End Function

    ''' <summary>
    ''' 提取指定小数数值
    ''' </summary>
    ''' <param name="val"></param>
    ''' <param name="numbr">小数点后几位</param>
    ''' <returns></returns>
    Public Shared Function ToExtractNumber(ByVal val As String, Optional ByVal numbr As String = "14") As Double
        Dim strValue As Double = 0
        Dim pattern As String = "\d+(\.\d+)?"
        Dim reg As New Regex(pattern)
        Try
            ' Takes the first unsigned run of digits with an optional fraction, so "abc-12.5mm"
            ' gives 12.5 without the sign. With no digits the match is "", CDbl throws, and 0 is
            ' returned.
            Dim strnew As String = reg.Match(val).Value
            strValue = CDbl(strnew)
        Catch ex As Exception
        End Try

        Return strValue
    End Function

    ''' <summary>
    ''' 提取指定小数数值
    ''' </summary>
    ''' <param name="val"></param>
    ''' <param name="numbr">小数点后几位</param>
    ''' <returns></returns>
    Public Shared Function ToExtractNumberStr(ByVal val As String, Optional ByVal numbr As String = "14") As String
        Dim strValue As String = ""
        Dim pattern As String = "\d+(\.\d+)?"
        Dim reg As New Regex(pattern)
        Try
            ' Same match as ToExtractNumber, but the text is returned; "" means no digits were
            ' found.
            strValue = reg.Match(val).Value
        Catch ex As Exception
        End Try

        Return strValue
    End Function

    ''' <summary>
    ''' 提取字符串中的数字和符号
    ''' </summary>
    ''' <param name="val"></param>
    ''' <returns></returns>
    Public Shared Function ToExtractIntStr(ByVal val As String) As String
        Dim strValue As String = ""
        ' Inside the class, " -." is a range from space to period. It keeps space and punctuation
        ' such as + , ( ) - and . along with digits. "L=-12.5m" becomes "-12.5".
        Dim strPattern As String = "[^0-9 -.]"

        Dim reg As New Regex(strPattern)
        Try
            strValue = reg.Replace(val, "")
        Catch ex As Exception
        End Try

        Return strValue
    End Function

#Region "是否是数字"
    ''' <summary>
    ''' 是否是数字(包含小数)
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Public Shared Function IsNumeric(ByVal value As String) As Boolean
        ' Requires at least one digit on each side of an optional point, so "1." and ".5" are
        ' rejected, while "+3" and "-0.25" are accepted.
        Return Regex.IsMatch(value, "^[+-]?[0-9]{1,}(?:\.[0-9]{1,})?$")
    End Function
#End Region
#End Region

#Region "加载时间"
    ''' <summary>
    ''' 加载时间
    ''' </summary>
    ''' <param name="fun">加载函数</param>
    ''' <returns></returns>
    Public Shared Function YunTime(ByVal fun As Action) As String
        Dim s As New System.Diagnostics.Stopwatch
        s.Start()
        ' The action runs synchronously on the caller's thread. If it throws, the exception
        ' propagates and no time is returned.
        fun.Invoke()
        s.Stop()
        Dim ts As TimeSpan = s.Elapsed
        Dim totalhours As Double = ts.TotalHours
        Dim totalMinutes As Double = ts.TotalMinutes
        Dim totalSeconds As Double = ts.TotalSeconds
        Dim totamilliseconds As Double = ts.TotalMilliseconds
        ' Each number is a total in its own unit, not a component of the time: 1.5 s gives
        ' "0.000416…h0.025Minutes1.5s1500ms".
        Dim elapsedTime As String = String.Format("{0}h{1}Minutes{2}s{3}ms",
                                                  totalhours,
                                                  totalMinutes,
                                                  totalSeconds,
                                                  totamilliseconds)
        Return elapsedTime
    End Function
#End Region

#Region "属性包哈希值"
    '属性包哈希值
    Public Shared Function GetPropertyHashID(ByVal dic As Dictionary(Of String, String)) As Integer
        Dim str As String = ""
        ' Keys and values are concatenated with no separator in enumeration order, so {"ab":"c"}
        ' and {"a":"bc"} give the same text and the same hash.
        For Each key In dic
            str = String.Format("{0}{1}{2}", str, key.Key, key.Value)
        Next
        Return str.GetHashCode()
    End Function

    ''' <summary>
    ''' Builds the same concatenated text that GetPropertyHashID hashes.
    ''' </summary>
    Public Shared Function GetPropertyToString(ByVal dic As Dictionary(Of String, String)) As String
        Dim str As String = ""
        For Each key In dic
            str = String.Format("{0}{1}{2}", str, key.Key, key.Value)
        Next
        Return str
    End Function

    ''' <summary>
    ''' 将简单的key_value转为字符串
    ''' </summary>
    ''' <param name="dic">字典类型数据</param>
    ''' <param name="intermediateSymbol">中间分隔符</param>
    ''' <param name="endSymbol">末尾分隔符</param>
    ''' <returns></returns>
    Public Shared Function DicToString(ByVal dic As Dictionary(Of String, String), Optional ByVal intermediateSymbol As String = "∈", Optional ByVal endSymbol As String = "∑") As String
        Dim str As String = String.Empty
        If dic.Count > 0 Then
            Dim ls As New List(Of String)
            For Each key In dic
                ls.Add(String.Format("{0}{1}{2}", key.Key, intermediateSymbol, key.Value))
            Next
            ' {"a":"1","b":"2"} gives "a∈1∑b∈2". An empty dictionary gives String.Empty.
            str = String.Join(endSymbol, ls)
        End If
        Return str
    End Function
#End Region

#Region "字符串转方程式计算"
    ''' <summary>
    ''' 匹配获取js表达式中的数字与符号，可以是计算表达式
    ''' </summary>
    ''' <param name="jsStr">需要被替换的字符串</param>
    ''' <returns>返回结果</returns>
    ''' <remarks></remarks>
    Public Shared Function ReplaceAndCompute(jsStr As String) As Double
        Dim output = 0.0
        Dim math_eval As MatchEvaluator = New MatchEvaluator(AddressOf MathEvalFunction)
        Dim reg As Regex = New Regex("[\d()（）+\-*.×/÷^²³™‰]+")
        ' Each run of digits and operator characters is replaced by whatever MathEvalFunction
        ' returns, and the remaining text is what Compute evaluates.
        Dim outStr As String = reg.Replace(jsStr, math_eval)
        output = Compute(outStr)
        Return output
    End Function

    Private Shared Function MathEvalFunction(match As Match) As String
        Dim value As String = String.Empty
        Return value
    End Function

    ''' <summary>
    ''' 执行表达式返回计算结果
    ''' </summary>
    ''' <param name="str">需执行的表达式</param>
    ''' <returns>计算结果</returns>
    ''' <remarks></remarks>
    Private Shared Function Compute(str As String) As Double
        Dim table As New DataTable
        ' DataTable.Compute parses the text as a DataColumn expression; the empty filter applies
        ' no row filter. Text it cannot parse throws a syntax exception.
        Dim result = table.Compute(str, "")
        table.Dispose()
        Return CDbl(result)
    End Function
#End Region

End Class
