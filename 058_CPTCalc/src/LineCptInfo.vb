' Builds a linear component's main curve from a base line stored as JSON in one of several element
' properties. When a relative elevation is set and the curve is straight, the curve is shifted
' sideways by that amount. Any failure on this path falls back to the longest edge of the solid.
Imports BIMBaseCS.Data
Imports CXSolidClass
Imports BimBaseLib

Public Class LineCptInfo
    Inherits BaseCptInfo
    Implements ISolidCptInfo

    '实体
    Private _solid As CptSolid

    '面积
    Public Area As Double

    '是否是线状构件
    Public IsLineCpt As Boolean = True

    Public Curve As CptCurve '线状构件主边

    Public Curves As New List(Of CptCurve) '线状构件所有边
    Public IsRailing As Boolean = False '是否是栏杆

    Public IsStructuralColumns As Boolean = False '是否为构造柱

    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        Dim solidGeom As CxSolid = GetSolid(CType(elem, BPGraphicElement), type)
        _solid = New CptSolid(solidGeom)
        Dim line As BaseLine = Nothing
        Dim baseCurve As CxCurve = Nothing
        Try
            '基线
            line = JsonHelper.JsonToT(Of BaseLine)(GetBPValue_BaseLine(elem))
            ''底坑的相对高程
            Dim eleviation As Double = GetBPValueDbl(elem, StringTable.ElevationP) ''获取底坑的相对高程的值，这个参数来自要素类

            ' The fallback only runs when an exception is thrown. A missing or empty base line
            ' throws, so the fallback is used.
            If line IsNot Nothing AndAlso line.Data.Count > 0 Then
                ' Only the first base-line entry is used; any later entries are ignored.
                baseCurve = line.Data(0).GetCurve() '获取基线的曲线对象
                If eleviation <> 0 Then ''这个相对高程来自构件计算部分的
                    '找到矢量方向
                    Dim fx As Integer = 1 '矢量方向。1为线向左，-1为向右
                    ' The sign picks the side and the magnitude sets the distance. An elevation of
                    ' -0.5 gives fx = -1, so the Z-rotation helper gets -π/2 and the curve moves
                    ' 0.5 along the rotated direction.
                    If eleviation < 0 Then
                        fx = -1
                    Else
                        fx = 1
                    End If
                    ' Arcs and other non-line curves keep their position even when an elevation is
                    ' set.
                    If TypeOf baseCurve Is CxLine Then

                        Dim lineWl = DirectCast(baseCurve, CxLine)
                        Dim D As CXSolidClass.CxXYZ = lineWl.Direction '获取方向

                        '计算旋转后的法向量     '旋转矩阵
                        Dim offsetDir As CXSolidClass.CxXYZ = MeMatrix.MatrixRotationOnZ(D, Math.PI * fx / 2)

                        '使用旋转向量平移曲线--得到新的截面线
                        baseCurve = baseCurve.CreateTransformed(CxTransform.TranslateTranform(offsetDir * Math.Abs(eleviation)))
                    End If
                End If
                '线对象
                Me.Curve = New CptCurve(baseCurve) '将曲线的对象赋到这边线状构件上

            Else
                Throw New InvalidOperationException("Base line is empty.")
            End If
        Catch ex As Exception
            '如果没有基线，取实体轮廓线中边最长的一条
            Dim maxLength As Double = 0
            For Each f In solidGeom.Faces
                For Each clist In f.CurveLoops
                    For Each c In clist
                        If c.CalcDistance > maxLength Then
                            maxLength = c.CalcDistance
                            Me.Curve = New CptCurve(c)
                        End If
                    Next
                Next
            Next
        End Try

    End Sub

    ''' <summary>
    ''' Tries the base line, railing, border and cable-axis properties in that order and returns the
    ''' first non-empty text. When all are empty it returns String.Empty.
    ''' </summary>
    Protected Function GetBPValue_BaseLine(elem As BPObject) As String
        Dim res As String = BimBaseParameterClass.GetBPValueStr(elem, StringTable.BaseLine)


        If res = "" Then
            res = BimBaseParameterClass.GetBPValueStr(elem, StringTable.RailClosed) '栏杆
        End If
        If res = "" Then
            res = BimBaseParameterClass.GetBPValueStr(elem, StringTable.Border) '门窗
        End If

        If res = "" Then
            res = BimBaseParameterClass.GetBPValueStr(elem, StringTable.SupportingCableAxis)
        End If

        If res = "" Then
            Return String.Empty
        Else
            Return res
        End If

    End Function


    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()
        '得到楼层底部高程
        GetElementElevation() '调用楼层的标高信息
    End Sub
End Class
