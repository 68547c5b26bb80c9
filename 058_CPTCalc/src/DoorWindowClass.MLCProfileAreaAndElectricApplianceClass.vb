' Computes quantities for a Revit-based costing tool: the outline area of a wall opening, door,
' window or curtain wall, and the result rows for electrical appliances. GetMLCProfileArea
' collects boundary curves from the element and finds the host wall. It turns those curves into
' closed loops, flattens them into 2D graphics blocks and adds up the block areas.
' ElectricApplianceClass.Calc picks a calculation from the element's calc class. Each calculation
' builds one characteristic string from parameters and creates a CalcResult for each matching
' position. It then passes the keyed collection through quota, bill and enterprise adjustment
' steps in a fixed order.
Imports Autodesk.Revit.DB
Imports BaseControlLib.BaseControlLib
Imports Autodesk.Revit.UI
Imports CadLib.CadCommon
Imports GraphicsMathLib
Imports CadLib
Imports CptLib.CalcResult
Imports RevitLib
Imports SqlDB.SqlDbHelper
Imports ComponentLib.ComponentProper
Imports CptLib.CollectionDedectionWithParameters
Imports ComponentLib.DbCadComponent
Imports GraphicsMathLib.GeometryLib
Imports ElevationLib

Partial Public Class DoorWindowClass
    Inherits BaseGraphy

#Region "墙面粉刷面积"
    ''' <summary>
    ''' Holds the door, window, hole and wall-plaster areas, each next to its formula text;
    ''' GetMLCProfileArea returns only a Double and does not fill this class.
    ''' </summary>
    Private Class MLCProperty
        '门面积
        Public doorArea As Double
        '门面积计算公式
        Public doorFormula As String
        '窗面积
        Public windowArea As Double
        '窗面积计算公式
        Public windowFormula As String
        '孔洞面积
        Public stableArea As Double
        '孔洞面积计算公式
        Public stableFormula As String
        '墙面粉刷面积
        Public mlcArea As Double
        '墙面粉刷面积计算公式
        Public mlcFormula As String
    End Class

    ''' <summary>
    ''' Returns the summed area of the closed outline loops found for the element, or 0 when no wall
    ''' host is found.
    ''' </summary>
    Private Function GetMLCProfileArea(ByVal hole As Element) As Double
        Dim host As Element = Nothing
        Dim res, resArea As Double
        Dim curColLineArc As New Collection
        Dim isRaiseException As Boolean
        ' Exceptions while reading geometry or the host are swallowed; host keeps whatever value
        ' it had, so a failure before it is set gives a result of 0.
        Try
            If TypeOf hole Is Opening Then
                curColLineArc = CalcGeometry3D.GetOpeningBoundary(hole, width)
                host = CType(hole, Opening).Host
            ElseIf TypeOf hole Is FamilyInstance Then
                '获取基体
                curColLineArc = CalcGeometry3D.GetAppointLineArc(m_app, hole, True)
                host = CType(hole, FamilyInstance).Host
            Else
                ' An element that is neither an Opening nor a FamilyInstance acts as its own host,
                ' so a wall passed in directly reaches the curtain-wall branch below.
                isRaiseException = True
                host = hole
            End If
        Catch ex As Exception

        End Try
        ' Only an opening hosted by a wall, or a curtain wall itself, gets an area. Any other host,
        ' or none, returns 0.
        If TypeOf host Is Wall Then
            Dim curCloseCurve As New CurveArrArray
            ' For a wall passed in directly, only a curtain wall adds loops: each cell's curve
            ' loops go in as separate arrays, so the area is summed over all cells. Any other wall
            ' adds no loops.
            If isRaiseException Then
                If TypeOf hole Is Wall AndAlso CType(m_doc.GetElement(hole.GetTypeId), WallType).Kind = WallKind.Curtain Then
                    Dim curtainCells As List(Of CurtainCell) = CType(CType(hole, Wall).CurtainGrid.GetCurtainCells, List(Of CurtainCell))
                    If curtainCells IsNot Nothing _
                        AndAlso curtainCells.Count > 0 Then
                        For Each cell As CurtainCell In curtainCells
                            For Each profile As CurveArray In cell.CurveLoops
                                curCloseCurve.Append(profile)
                            Next
                        Next
                    End If
                End If
            Else

                ' For a hosted door, window or opening, the boundary curves are trimmed against
                ' the host wall and joined into one closed loop. If no closed curve comes back,
                ' curCloseCurve stays empty.
                CalcGeometry3D.FilterLineArc(curColLineArc, CType(host, Wall))
                Dim curDoorWindowClose As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(curColLineArc)
                If curDoorWindowClose IsNot Nothing AndAlso curDoorWindowClose.Count > 0 Then
                    Dim curClose As New CurveArray
                    For Each curve As Curve In curDoorWindowClose
                        curClose.Append(curve)
                    Next
                    curCloseCurve.Append(curClose)
                End If
            End If


            ' Each closed loop becomes a 2D graphics block; blocks that are Nothing are skipped,
            ' so an empty or missing block list gives 0.
            res = 0
            Dim listGraphyWall As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy1(curCloseCurve)
            If listGraphyWall IsNot Nothing AndAlso listGraphyWall.Count > 0 Then
                For Each gb As GraphicsBlock In listGraphyWall
                    If gb IsNot Nothing Then
                        res = res + gb.CalcArea
                    End If
                Next
            End If
            resArea = res
        Else
            resArea = 0
        End If
        Return resArea
    End Function

    ''' <summary>
    ''' Removes each curve whose length is within 5 mm of width, with lengths in feet (304.8 mm per
    ''' foot). For example, with a width of 0.5 ft, a 0.51 ft curve differs by 3.048 mm and is
    ''' dropped, while a 0.52 ft curve differs by 6.096 mm and is kept. Null or empty input is left
    ''' as it is; otherwise the caller's reference is replaced.
    ''' </summary>
    Public Shared Sub FilterLineArc(ByRef colLineArc As Collection, ByVal width As Double)
        If colLineArc IsNot Nothing AndAlso colLineArc.Count <> 0 Then
            Dim newLineArc As New Collection
            For Each lineArc As Curve In colLineArc
                If Not (Math.Abs(lineArc.Length - width) * 304.8 < 5) Then
                    newLineArc.Add(lineArc)
                End If
            Next
            colLineArc = newLineArc
        End If
    End Sub
#End Region
End Class
''' <summary>
''' 用电设备安装
''' </summary>
''' <remarks></remarks>
Public Class ElectricApplianceClass
    Inherits BaseGraphy
    Public Overrides Sub Calc()
        ' Position values are set before dispatch; a calc class not listed below produces no
        ' results at all.
        SetPosValue(True)

        Select Case curValue.cptClass
            Case CalcModel_PM_ClassName.室内配电箱, CalcModel_PM_ClassName.临时配电箱_台, CalcModel_PM_ClassName.照明配电箱, CalcModel_PM_ClassName.消防配电箱, CalcModel_PM_ClassName.光伏配电箱
                CalcPoint()
            Case CalcModel_PM_ClassName.给排水设备_电动机_第五册电气设备安装工程_第三章动力机械设备安装
                CalcDQFC()
        End Select
    End Sub
    ''' <summary>
    ''' 点数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcPoint()
        ' The characteristic text grows through successive AddCharacteristic calls in this
        ' parameter order, followed by annotations, and every result row then copies the finished
        ' string.
        Dim curList As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim resColl As New Collection
        Dim tePrp As String = ""
        AddCharacteristic(curEle, tePrp)
        '进线方式
        Dim connectType As String = GetElemParameterString(curEle, CalcModel_PM_propertyTypeName.进线方式)
        AddCharacteristic(CalcModel_PM_propertyTypeName.进线方式, connectType, tePrp)
        '进线位数
        Dim proTermWay As String = GetElemParameterString(curEle, CalcModel_PM_propertyTypeName.进线位数)
        AddCharacteristic(CalcModel_PM_propertyTypeName.进线位数, proTermWay, tePrp)
        '箱体尺寸
        Dim promode As String = GetElemParameterString(curEle, CalcModel_PM_propertyTypeName.箱体尺寸)
        AddCharacteristic(CalcModel_PM_propertyTypeName.箱体尺寸, promode, tePrp)
        '安装方式
        Dim instype As String = GetElemParameterString(curEle, CalcModel_PM_propertyTypeName.安装方式)
        AddCharacteristic(CalcModel_PM_propertyTypeName.安装方式, instype, tePrp)
        '进出线方式
        Dim curenter As String = GetElemParameterString(curEle, CalcModel_PM_propertyTypeName.进出线方式)
        AddCharacteristic(CalcModel_PM_propertyTypeName.进出线方式, curenter, tePrp)
        '功率
        Dim power As String = GetElemParameterString(curEle, CalcModel_PM_propertyTypeName.功率)
        AddCharacteristic(CalcModel_PM_propertyTypeName.功率, power, tePrp)
        '控制箱尺寸
        Dim protectType As String = GetElemParameterString(curEle, CalcModel_PM_propertyTypeName.控制箱尺寸)
        AddCharacteristic(CalcModel_PM_propertyTypeName.控制箱尺寸, protectType, tePrp)
        '含量相关注释
        AddAnnotation(curEle, tePrp)
        '遍历表头
        For Each curPos As String In curList
            Dim curResult As CptLib.CalcResult = New CptLib.CalcResult()
            curResult.characteristic = tePrp
            curResult.remark = CStr(GetRemark(curEle, curValue.cptClass, curPos))
            Dim dedec As Collection = New Collection
            Select Case curPos
                ' Only position Num40 yields a row, fixed at 1 point; other positions in curList
                ' are skipped. Rows are keyed by position, so a repeated position would make
                ' Collection.Add raise an error.
                Case PositionNumber.Num40
                    '有效
                    curResult.formula = PositionNumber.CalcFormulaPoint
                    curResult.result = 1
                    GetDedectionsCheckContent(curEle, dedec, MemoryProperDataClass.CurType, curPos, curResult)
                    resColl.Add(curResult, curPos)
            End Select
        Next
        '计算定额含量
        GetItemResult(resColl, Mode.ZDYDE)
        '计算清单含量
        GetItemResult(resColl, Mode.ZDYQD)
        '重新赋值清单项目及工作内容
        GetQDResult(resColl, resColl)
        '调整企业定额值
        GetEnterpriseResult(resColl)
    End Sub
    ''' <summary>
    ''' 动力法成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcDQFC()
        Dim curList As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim resColl As New Collection
        Dim tePrp As String = ""
        AddCharacteristic(curEle, tePrp)
        '功率
        Dim promode As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), CalcModel_PM_propertyTypeName.功率, m_doc)
        AddCharacteristic(CalcModel_PM_propertyTypeName.功率, promode, tePrp)

        '含量相关注释
        AddAnnotation(curEle, tePrp)
        '遍历表头
        For Each curPos As String In curList
            Dim curResult As CptLib.CalcResult = New CptLib.CalcResult()
            curResult.characteristic = tePrp
            curResult.remark = CStr(GetRemark(curEle, curValue.cptClass, curPos))
            Dim dedec As Collection = New Collection

            Select Case curPos
                Case PositionNumber.Num40
                    '有效
                    curResult.formula = PositionNumber.CalcFormulaPoint
                    curResult.result = 1
                    GetDedectionsCheckContent(curEle, dedec, MemoryProperDataClass.CurType, curPos, curResult)
                    resColl.Add(curResult, curPos)
                ' The value is a length in mm: taken from the location curve, or summed over the
                ' midline curves when the element is not curve-based. It is raised to at least
                ' 1000 mm and reported in metres; for example, 600 mm gives 1 and 2500 mm gives
                ' 2.5.
                Case PositionNumber.Num143
                    '水平安装脚手架
                    Dim area As Double = 0
                    If curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                        area = CType(curEle.Location, LocationCurve).Curve.Length * 304.8
                    Else
                        area = GetMidLine1(curEle, New List(Of Curve)).Sum(Function(c) c.Length * 304.8)
                    End If

                    If area < 1000 Then
                        area = 1000
                    End If
                    ' The formula text and the result both carry the same metre value.
                    curResult.formula = CTDbl(area / 1000)
                    curResult.result = area / 1000
                    GetDedectionsCheckContent(curEle, dedec, MemoryProperDataClass.CurType, curPos, curResult)
                    resColl.Add(curResult, curPos)
            End Select
        Next
        '计算定额含量
        GetItemResult(resColl, Mode.ZDYDE)
        '计算清单含量
        GetItemResult(resColl, Mode.ZDYQD)
        '重新赋值清单项目及工作内容
        GetQDResult(resColl, resColl)
        '调整企业定额值
        GetEnterpriseResult(resColl)
    End Sub
End Class
