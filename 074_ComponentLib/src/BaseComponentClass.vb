' Opens a PoleForm on Init and routes mouse and key events to it according to the staType mode,
' resetting the cursor, selection and tips when a mode finishes. Right clicks end modes 1, 2 and
' 4, and in mode 3 they pair with a preceding left click. Leave closes the form and repaints. The
' remaining classes are plain records for drawing table entries.
Imports CadLib
Imports CadLib.CadGeometry
Imports Cad3DLib

Public Class ZuChangleClass
    Inherits BaseComponet
    ''' <summary>
    ''' Mode selector for both click handlers; at 0 no case matches, so clicks do nothing. It is
    ''' public and this class only sets it back to 0.
    ''' </summary>
    Public staType As Integer = 0
    Public form As PoleForm
    ''' <summary>
    ''' In mode 3 a left click sets this to 1, so the next right click calls ChuanKouChangle and
    ''' sets 2; a further right click then resets to mode 0.
    ''' </summary>
    Public num As Integer
    Public Overrides Sub Init()
        '设置初始化状态
        SetInitState()
        '打开窗体
        form = New PoleForm
        form.Init(CadObj, ReckonObj, Me)
        form.Show()
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        '右键时:1.组塔段裁剪2.直接结束3.重新设置导线4.删除
        Select Case staType
            ' In modes 1 and 4 the form acts first, then the state resets to mode 0; mode 2 only
            ' resets.
            Case 1
                form.RightClickTiqu()
                '设置初始化状态
                SetInitState()
                staType = 0
            Case 2
                '设置初始化状态
                SetInitState()
                staType = 0
            Case 3
                If num = 1 Then
                    num = 2
                    form.ChuanKouChangle()
                Else
                    '设置初始化状态
                    SetInitState()
                    staType = 0
                End If
            Case 4
                form.RightClickDelete()
                '设置初始化状态
                SetInitState()
                staType = 0
        End Select
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' 27 is the Escape key code.
        If key = 27 Then '取消操作
            Me.ResetState()
        End If
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        '单击鼠标左键:1.组塔段裁剪2.划导地线针3.串口偏移量
        Select Case staType
            Case 1 '组塔段裁剪
                form.LeftClickTiqu()
            Case 2 '划导地线针
                If Not CadObj.TraceReal Is Nothing Then
                    ' An empty trace means no point yet, so the click is ignored; otherwise the
                    ' last traced point goes to the form.
                    If CadObj.TraceReal.Length = 0 Then Exit Sub
                    form.PointChangle(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
                End If
            Case 3 '串口偏移量
                num = 1
        End Select
    End Sub

    Public Overrides Sub Leave()
        ' Form is Nothing if Leave runs before Init.
        If form IsNot Nothing Then form.Close()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    '设置初始化状态
    Private Sub SetInitState()
        '设置鼠标形状为普通状态
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.CROSS)
        CadObj.SetTipInfo(TipType.UserDefine, "", "")
        CadObj.SetStatusTip("")
    End Sub
    '设置初始化状态
    Private Sub SetInitStateByNone()
        '设置鼠标形状为普通状态
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.CROSS)
        CadObj.SetTipInfo(TipType.UserDefine, "", "")
        CadObj.SetStatusTip("")
    End Sub

End Class
#Region "表属性类"
Public Class BlockClass
    Public blockName As String '块名
    Public layerName As String '图层名
    Public x, y As Double '坐标
    ''' <summary>
    ''' Each block starts with its own empty collection, so entities can be added without a null
    ''' check.
    ''' </summary>
    Public entityCol As Collection = New Collection() '块中包含的实体
    Public id As Integer ' 自增ID
End Class
Public Class DimstyleClass
    Public DimstyleName As String
    Public DIMEXO As String
    Public DIMDLI As String
    Public DIMTIH As String
    Public DIMTXT As String
    Public DIMGAP As String

End Class
Public Class LayerClass
    Public layerName As String
    Public color As String
    Public ltypeName As String
    Public penWidth As String
    Public R As Integer
    Public G As Integer
    Public B As Integer
    Public objWidth As Integer
End Class
Public Class LtypeClase
    Public ltypeName As String
    Public itemCount As Integer
    Public length As Double
End Class
Public Class StyleClass
    Public StyleName As String
    Public TextHight As String
    Public TextWight As String
    Public Angle As String
End Class
#End Region
