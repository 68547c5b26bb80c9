' Works out ring-beam quantities for the current element and the slope factor used for inclined
' girders. CalcYZL takes the element's solid, the solid's bounding box and a type height
' parameter, and runs the bottom face through GetMidLine. From these it gets a length, a height
' and a width. It then builds one CalcResult per requested item and hands the collections to the
' quota and list result routines. InitIntersectComponent copies the shared intersect map into
' member collections, and OrderCountItem puts the total item first. GetGirderXS returns 1/cos of
' the element's slope, taken from its location curve, its sloped bottom edge or its top-face
' normal.
Imports CadLib.CalcGeometry2D
Imports CadLib.CalcGeometry3D
Imports CptLib.CalcResult
Imports CadLib.GraphicsBlock
Imports ElevationLib
Imports CptLib.CalcModule
Imports CadLib.ParameterClass
Imports CadLib.MathClass
Imports CadLib.CADComponentGraphics
Imports RevitLib.RevitVersionClass
Imports RevitGeometryLib.GeometryGraphy
Imports BaseControlLib
Imports System.Math
Imports CadLib
Imports System.Windows.Forms
Imports Graphics2DLib.WarningData
Partial Public Class GriderClass
    Inherits BaseGraphy
#Region "变量定义"
#Region "内部构件相交实体变量定义"
#End Region


#End Region
#Region "构件工程量计算"
    '计算圈梁体积
    Private Sub CalcYZL()
        ' arrItem holds the item names for the current type; each name selects one Select Case
        ' branch below, and a name matching no branch produces no result.
        Dim arrItem As Collection
        '工程量扣减计算结果值
        arrItem = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim arrItemResult As New Collection
        Dim arrQDResultItem As New Collection
        Dim curElemTpye = MemoryProperDataClass.CurType
        Dim strCharacteristic As String = ""
        Call AddCharacteristic(curEle, strCharacteristic)
        Dim curSolid As Autodesk.Revit.DB.Solid
        curSolid = GetYZLSolid(curEle)
        ' The bounding box is local to its transform, so the origin Z is added to get model
        ' elevations; storing them as Integer rounds the millimetre values to whole numbers.
        Dim bbMax As Integer
        Dim bbMin As Integer
        Dim bbBox As Autodesk.Revit.DB.BoundingBoxXYZ
        bbBox = curSolid.GetBoundingBox()
        '获取横断面大小、高度
        bbMax = (bbBox.Max.Z + bbBox.Transform.Origin.Z) * ft_mm
        bbMin = (bbBox.Min.Z + bbBox.Transform.Origin.Z) * ft_mm
        '长宽高
        Dim h As Double
        '根据模式获取计算高度值
        Dim para As Autodesk.Revit.DB.Parameter
        '获取族类型
        para = GetElemParameter(m_doc.GetElement(curEle.GetTypeId), CalcDescription.cptDicData.YZCOMPH_MM)
        '不同的分模式需要计算不同的高度，圈梁底是以底为标准计算
        '获取构件顶标高、构件底标高
        If para Is Nothing Then
            ' With no height parameter on the type, the solid's vertical extent is used as the
            ' height.
            h = bbMax - bbMin
        Else
            ' The type parameter is in feet; it is converted to millimetres and rounded to an
            ' integer.
            h = (CInt((para.AsDouble() * ft_mm)))
        End If

        Dim gravelList As New List(Of Autodesk.Revit.DB.Curve)
        Dim gravelLen As Double = 0
        '获取2维图元
        Dim graphy As CadLib.GraphicsBlock
        graphy = GetSolidLowBottomFace(curSolid) '获取实体面
        ' GetMidLine receives the bottom face, the bottom elevation, gravelList and gravelLen
        ' (which starts at 0); gravelLen is then used as the cross-section width in the YDSD,
        ' volume and area items.
        Dim MMCom = GetMidLine(graphy, bbMin, gravelList, gravelLen)
        ' L is the summed length of the returned curves in millimetres; every result divides it by
        ' 1000 to give metres.
        Dim L As Double = MMCom?.Sum(Function(c) c.Length)
        For Each s As String In arrItem
            '计算项及结果值定义
            Dim curItemResult = New CptLib.CalcResult With {.characteristic = strCharacteristic,
                .remark = GetRemark(curEle, curValue.cptClass, s)}
            Dim curQDResultItem = New CptLib.CalcResult With {.characteristic = strCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, s)}
            Dim graphydylx As New Collection
            Select Case s
                Case CalcDescription.cptDicData.YZCOMPZJ_M '圈梁周长，米
                    '圈梁定额和清单一致
                    curItemResult.formula = CalcDescription.gscptDicResult.YZLCompZJ & CTDbl(L / 1000#)
                    curItemResult.result = L / 1000#
                    ' The same result object is added to both collections under key s, so quota
                    ' and list entries share one instance; a repeated item name would make
                    ' Collection.Add raise an error.
                    arrItemResult.Add(curItemResult, s)
                    arrQDResultItem.Add(curItemResult, s)
                Case CalcDescription.cptDicData.YZCOMPH_MM
                    '圈梁定额和清单一致
                    curItemResult.formula = CalcDescription.gscptDicResult.YZLCompH & CTDbl(h / 1000#)
                    curItemResult.result = h / 1000#
                    arrItemResult.Add(curItemResult, s)
                    arrQDResultItem.Add(curItemResult, s)
                Case CalcDescription.cptDicData.YZCOMPYDSD_MM '圈梁遇到过梁柱去除
                    '圈梁定额和清单一致
                    curItemResult.formula = CalcDescription.gscptDicResult.YZLCompSD & CTDbl(gravelLen / 1000#)
                    curItemResult.result = gravelLen / 1000#
                    arrItemResult.Add(curItemResult, s)
                    arrQDResultItem.Add(curItemResult, s)

                Case CalcDescription.cptDicData.YZCOMPTJ '圈梁体积
                    Dim YZLVolume As Double = 0
                    Dim graveLenVolume As Double
                    YZLVolume = curSolid.Volume '圈梁体积
                    ' Revit reports volume in cubic feet; multiplying by ft_m three times gives
                    ' cubic metres.
                    YZLVolume = YZLVolume * ft_m * ft_m * ft_m
                    '圈梁定额和清单一致
                    graveLenVolume = gravelLen * h * L / 1000 / 1000 / 1000 - YZLVolume
                    curItemResult.formula = CalcDescription.gscptDicResult.YZLCompSD & CTDbl(gravelLen / 1000) & CalcDescription.gscptDicResult.YZLCompDMXS & CTDbl(h / 1000) & CalcDescription.gscptDicResult.YZLCompV _
                        & CTDbl(L / 1000) & CalcDescription.gscptDicResult.YZLCompST &
                        CTDbl(graveLenVolume)
                    ' The stored result is the actual solid volume; the width × height × length
                    ' product appears only in the formula text.
                    curItemResult.result = YZLVolume
                    arrItemResult.Add(curItemResult, s)
                    arrQDResultItem.Add(curItemResult, s)
                Case CalcDescription.cptDicData.YZCOMPMJ
                    curItemResult.formula = CalcDescription.gscptDicResult.YZLCompDESM & CTDbl(gravelLen / 1000) & CalcDescription.gscptDicResult.YZLCompDEMJ &
                        CTDbl(h / 1000) & CalcDescription.gscptDicResult.YZLCompLJXS & CTDbl(L / 1000)
                    ' Formwork area is two sides of (width + height) over the length; e.g. (240 +
                    ' 300) × 2 × 10000 / 10^6 = 10.8 m².
                    curItemResult.result = (gravelLen + h) * 2 * L / 1000 / 1000
                    arrItemResult.Add(curItemResult, s)
                    arrQDResultItem.Add(curItemResult, s)
            End Select
        Next
        ' Only under this rule are the results passed on: quota items first, then list items, then
        ' GetQDResult over both, then enterprise items from the list collection.
        If IsQDDERule Then '需要清单跟定额规则
            '显示结果定额项到列表
            Call GetItemResult(arrItemResult, mode.ZDYDE)
            '显示结果清单项到列表
            Call GetItemResult(arrQDResultItem, mode.ZDYQD)
            Call GetQDResult(arrItemResult, arrQDResultItem)
            '增加企业清单
            Call GetEnterpriseResult(arrQDResultItem)
        End If
    End Sub

#End Region
#Region "内部构件相交实体处理"
    Public Overrides Sub InitIntersectComponent()
        ' An empty or missing map leaves every member collection as it was.
        If Not colGirderInterParam Is Nothing AndAlso colGirderInterParam.Count > 0 Then
            '全部初始化成员变量
            colPole = colGirderInterParam("立柱")
            colKQZ = colGirderInterParam("暗柱")
            colFloor = colGirderInterParam("板")
            colTwall = colGirderInterParam("t_墙")
            colGirder = colGirderInterParam("大梁")
            colHJD = colGirderInterParam("基础梁")
            colGZ = colGirderInterParam("构件柱")
            colLCZS = colGirderInterParam("圈梁抽上皮的实体")
            colStairsLanding = colGirderInterParam("楼梯平台板")
            colTYTG = colGirderInterParam("通用填充墙")
            colYX = colGirderInterParam("通用洞口")
            colLJY = colGirderInterParam("预制拉结眼")
            colXG = colGirderInterParam("悬挂构件")
            colZM = colGirderInterParam("通用楼板")
            colStairs = colGirderInterParam("楼梯")
            colMtj = colGirderInterParam("门头")
            colDLJC = colGirderInterParam("吊梁基础")
            colJSJ = colGirderInterParam("集水井")
            colTXJC = colGirderInterParam("条形基础")
            colSBJC = colGirderInterParam("设备基础")
            colYP = colGirderInterParam("预制拉结板")
            '预制圈相关
            colJCL = colGirderInterParam("加劲肋")
            colYZZ = colGirderInterParam("预制构件云支座")
            colYZL = colGirderInterParam("预制云支座之梁")
            colYZQ = colGirderInterParam("预制圈")
            colYZNEQ = colGirderInterParam("预制内嵌板")
            colYZB = colGirderInterParam("预制板")
            colYZYTB = colGirderInterParam("预制圆托板")
            colYZKTB = colGirderInterParam("预制矩形托板")
            colYZLT = colGirderInterParam("预制联梯")
        End If
    End Sub


#End Region

#Region "扣除重复计算项目"
    ''' <summary>
    ''' 整理工程量
    ''' </summary>
    ''' <param name="countItem"></param>
    Public Sub OrderCountItem(ByRef countItem As Collection)
        ' Nothing and an empty collection are left untouched.
        If countItem Is Nothing OrElse countItem.Count = 0 Then Return
        Dim orderItem As New Collection
        ' The total item is always placed first, keyed by its own name.
        orderItem.Add(CalcDescription.Item_Total, CalcDescription.Item_Total)
        For Each item In countItem
            Dim strItem As String = CStr(item)
            ' Contains checks keys, and keys equal values, so duplicates are dropped, including a
            ' later Item_Total; e.g. {A, Total, A, B} becomes {Total, A, B}.
            If Not orderItem.Contains(strItem) Then
                orderItem.Add(strItem, strItem)
            End If
        Next
        ' Because countItem is ByRef, the caller's variable now points to the rebuilt collection.
        countItem = orderItem
    End Sub

#End Region
#Region "板相交计算"
    ''' <summary>
    ''' 根据图元查找对用节点坐标，配合上面方法使用
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    Public Shared Function GetGirderXS(obj As CadLib.GraphicsBlock, elem As Autodesk.Revit.DB.Element) As Double
        ' Line-based elements take their slope from the location curve's end elevations.
        If TypeOf elem.Location Is Autodesk.Revit.DB.LocationCurve Then
            Dim _translen = obj.CalcLen()
            Dim _midH As Double = 0
            Dim _startZ As Double = 0
            Dim _endZ As Double = 0
            Dim _locurve = DirectCast(elem.Location, Autodesk.Revit.DB.LocationCurve).Curve
            ' The curve's full (sloped) length in millimetres is the divisor for the slope.
            Dim _chadMidH As Double = _locurve.Length * ft_mm
            _startZ = _locurve.GetEndPoint(0).Z * ft_mm
            _endZ = _locurve.GetEndPoint(1).Z * ft_mm
            Dim _chaZ As Double = Math.Abs(_startZ - _endZ)
            ' Ends less than 0.0001 mm apart in height count as level, giving factor 1.
            If Math.Abs(_startZ - _endZ) < 0.0001 Then
                Return 1
            End If
            If _chadMidH = 0 Then
                Return 0
            End If
            '取弧度，当弧度大价值最大1.57()
            Dim y = _translen * _chaZ / _chadMidH / _translen
            Dim Rad As Double = Math.Asin(CTDbl(y))
            ' 1/cos(asin(0.6)) = 1/0.8 = 1.25, the ratio of sloped to horizontal length.
            Dim XS = 1 / Math.Cos(Rad)
            '当截面四点高度有差别的时候，取中间节点
            Return CDbl(XS)
        ElseIf obj IsNot Nothing Then
            ' Without a location curve, the slope comes from the element's bottom edges.
            Dim _translen As Double = obj.CalcLen()
            Dim _topHValue As Double = 0
            Dim _bottomHValue As Double = 0
            Dim bbox As Autodesk.Revit.DB.BoundingBoxXYZ
            bbox = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
            Dim _bboxTopH As Double = bbox.Max.Z * ft_mm
            Dim _bboxBottomH = bbox.Min.Z * ft_mm
            Dim collineGetBottomTopH = GetBottomEdgeFromInstance(m_doc, m_app, elem)
            ' With no bottom edges the element is treated as level.
            If collineGetBottomTopH Is Nothing OrElse collineGetBottomTopH.Count = 0 Then
                Return 1
            End If
            Dim longline As Double = 0
            ' Collection indexes start at 1, hence the loop from 1 to Count.
            For p1 As Integer = 1 To collineGetBottomTopH.Count
                Dim startz = CType(collineGetBottomTopH(p1), Autodesk.Revit.DB.Curve).GetEndPoint(0).Z
                Dim endz = CType(collineGetBottomTopH(p1), Autodesk.Revit.DB.Curve).GetEndPoint(1).Z
                ' Only the last edge that is sloped beyond PRECISION is kept. If none is
                ' sloped, both heights stay 0 and the factor is 1.
                If Math.Abs(startz - endz) >= PRECISION Then
                    ' The slope test uses raw Revit feet against PRECISION, while the level test
                    ' below uses millimetres.
                    longline = CType(collineGetBottomTopH(p1), Autodesk.Revit.DB.Curve).Length * ft_mm
                    _bottomHValue = startz * ft_mm
                    _topHValue = endz * ft_mm
                End If
            Next
            Dim _chadMidH As Double = Math.Abs(_bottomHValue - _topHValue)
            Dim _chaL As Double = Math.Abs(_bottomHValue - _topHValue)
            If Math.Abs(_bottomHValue - _topHValue) < 0.0001 Then
                Return 1
            End If
            If _chadMidH = 0 Then
                Return 0
            End If
            '取弧度，当弧度大价值最大1.57()
            Dim y = _translen * _chaL / longline / _translen
            Dim Rad As Double = Math.Asin(CTDbl(y))
            Dim XS = 1 / Math.Cos(Rad)
            '当截面四点高度有差别的时候，取中间节点
            Return CDbl(XS)
        Else
            ' With neither a location curve nor a graphic block, the factor comes from the top
            ' face's normal at UV (0, 0).
            Dim uv As Autodesk.Revit.DB.UV = New Autodesk.Revit.DB.UV()
            Dim topface As Autodesk.Revit.DB.Face = GetTopFace(elem, True)
            '获取底面片，判断和云支座是哪个平面相交
            Dim Pnormal As Autodesk.Revit.DB.XYZ
            Pnormal = topface.ComputeNormal(uv)
            ' Length over Z component is 1/cos of the face tilt; e.g. normal (0, 0.6, 0.8) gives
            ' 1.25, and a horizontal face gives 1.
            Dim XS = 1 / (Pnormal.Z / Pnormal.GetLength())
            Return XS
        End If
    End Function
    Private Function IsDLL(elem As Autodesk.Revit.DB.Element) As Boolean
        ' True only when the class name read through the "Description" parameter equals this fixed
        ' string exactly.
        If ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, m_doc, "Description") = "独立基础" Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

End Class
