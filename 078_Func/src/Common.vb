Imports CadLib

''' <summary>
''' 流动标记进度
''' </summary>
Public Class MarqueeProgressClass
    Private tipInfo As String
    Private run As Boolean = False
    Private IsHide As Boolean = False
    Private _thread As Threading.Thread
    ''' <summary>
    ''' Runs on its own thread, which has no message loop, so it creates and owns the form and pumps
    ''' messages itself; all access to _frm must stay on this thread.
    ''' </summary>
    Private Sub ProgressThread()
        Dim _frm As New MarqueeProgress()
        _frm.Show()
        ' Polls the shared flags every 100 ms, so a hide, show, new text or stop takes effect
        ' within about one pass.
        While run
            If IsHide Then
                _frm.Hide()
            Else
                _frm.Show()
            End If
            _frm.labelTip.Text = tipInfo
            System.Threading.Thread.Sleep(100)
            ' Lets the form paint and the marquee animate, since Application.Run is never called
            ' on this thread.
            System.Windows.Forms.Application.DoEvents()
        End While
        ' Windows destroys a thread's windows when the thread ends; Mono leaves the form on screen, so it is closed here.
        _frm.Close()
    End Sub
    ''' <summary>
    ''' Each call starts a new thread; calling it twice without EndProgress runs two loops that
    ''' share the same flags.
    ''' </summary>
    Public Sub StartProgress(ByVal tipInfo As String)
        Me.tipInfo = tipInfo
        run = True
        _thread = New Threading.Thread(New Threading.ThreadStart(AddressOf ProgressThread))
        _thread.Start()
    End Sub
    Public Sub EndProgress()
        ' Clears the flag and waits for the loop to leave after its current sleep, so a
        ' following StartProgress cannot set the flag back before the old loop sees it.
        run = False
        If _thread IsNot Nothing Then _thread.Join()
    End Sub
    Public Sub StopProgress()
        ' Hides the form without ending the thread; ContinProgress shows it again.
        IsHide = True
    End Sub
    Public Sub ContinProgress()
        IsHide = False
    End Sub
End Class
''' <summary>
''' 进度
''' </summary>
Public Class ProgressFormClass
    Private tipInfo As String
    Private curVal As Double
    Private frm As ProgressForm

    ''' <summary>
    ''' 开始进度
    ''' </summary>
    Public Sub StartProgress(ByVal tipInfo As String)
        Me.tipInfo = tipInfo
        curVal = 0
        ' The form lives on the caller's thread; frm is Nothing until this runs, so StartProgress
        ' must come before SetProgress and EndProgress.
        frm = New ProgressForm()
        frm.prgTip.Minimum = 0
        frm.prgTip.Maximum = 100
        frm.prgTip.Value = 1
        frm.Show()
    End Sub

    ''' <summary>
    ''' 结束进度
    ''' </summary>
    Public Sub EndProgress()
        ' frm still refers to the disposed form afterwards, so call StartProgress again before the
        ' next SetProgress.
        frm.Close()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' 设置进度值
    ''' </summary>
    Public Sub SetProgress(ByVal tipInfo As String, ByVal val As Double)
        Me.tipInfo = tipInfo
        ' Only the upper bound is clamped; a value below 0 reaches prgTip.Value, which raises
        ' ArgumentOutOfRangeException under its Minimum of 0.
        If val > 100 Then
            val = 100
        End If
        ' curVal keeps the clamped Double, not the rounded bar value: 42.7 stores 42.7 and shows
        ' 43, while 150 stores and shows 100.
        curVal = val
        ' CInt rounds half to even, so 42.5 shows 42 and 43.5 shows 44.
        Dim c As Integer = CInt(val)
        frm.prgTip.Value = c
        frm.labelTip.Text = tipInfo
        ' The caller's thread is busy with its own work and not pumping messages, so Refresh
        ' forces the repaint now.
        frm.Refresh()
    End Sub

    ''' <summary>
    ''' 获取当前进度
    ''' </summary>
    Public Function GetCurProgress() As Double
        ' Returns 0 right after StartProgress, otherwise the last clamped value passed to
        ' SetProgress.
        Return curVal
    End Function

End Class

''' <summary>
''' 设备明细量
''' </summary>
Public Class pub_cpt_detail

    ''' <summary>
    ''' 明细量ID
    ''' </summary>
    Public id As Integer = 0
    ''' <summary>
    ''' 父ID
    ''' </summary>
    Public pid As Integer = 0

    Public parentid As String = ""

    ''' <summary>
    ''' 清单编号
    ''' </summary>
    Public qdno As String = ""
    ''' <summary>
    ''' 清单名称
    ''' </summary>
    Public qdna As String = ""
    ''' <summary>
    ''' 单位
    ''' </summary>
    Public dw As String = ""
    ''' <summary>
    ''' 工程量计算项目
    ''' </summary>
    Public countitem As String = ""
    ''' <summary>
    ''' 改进标识
    ''' </summary>
    Public pro As String = ""
    ''' <summary>
    ''' 附加说明
    ''' </summary>
    Public addstr As String = ""
    ''' <summary>
    ''' 计算规则
    ''' </summary>
    Public calcrule As String = ""
    ''' <summary>
    ''' 计算公式
    ''' </summary>
    Public express As String = ""
End Class

''' <summary>
''' 设备类型
''' </summary>
Public Class pub_cpt_type

    ''' <summary>
    ''' 字ID
    ''' </summary>
    Public id As Integer
    ''' <summary>
    ''' 配电
    ''' </summary>
    Public cpttype As String

    ''' <summary>
    ''' 提供的材料类型 1：提供单位工程量。2：提供总量。3:需二次扩大
    ''' </summary>
    Public offerstuff As Integer
End Class

''' <summary>
''' 设备分类
''' </summary>
Public Class pub_cpt_class

    ''' <summary>
    ''' 设备类型id
    ''' </summary>
    Public pid As Integer
    ''' <summary>
    ''' 自id
    ''' </summary>
    Public id As Integer

    ''' <summary>
    ''' 名称
    ''' </summary>
    Public typename As String

    ''' <summary>
    ''' 缩写
    ''' </summary>
    Public prename As String

    ''' <summary>
    ''' 描述
    ''' </summary>
    Public descript As String
End Class

''' <summary>
''' 设备项目
''' </summary>
Public Class pub_cpt_item

    ''' <summary>
    ''' 设备分类ID
    ''' </summary>
    Public pid As Integer
    ''' <summary>
    ''' 自id
    ''' </summary>
    Public id As Integer

    ''' <summary>
    ''' 项目名称
    ''' </summary>
    Public name As String

    ''' <summary>
    ''' 描述
    ''' </summary>
    Public descript As String

    ''' <summary>
    ''' 对应的图元分类 1：正常的 2：默认没有图元 -1没有定义（有效 的图元从1开始）
    ''' </summary>
    Public graphytype As Integer

    ''' <summary>
    ''' 序号
    ''' </summary>
    Public orderid As Integer
End Class

''' <summary>
''' 设备布置项目对应的图元（广西规定只能用pub_cpt_item的id）
''' </summary>
Public Class pub_cpt_graphy

    ''' <summary>
    ''' 设备布置项目对应的id
    ''' </summary>
    Public pid As Integer
    ''' <summary>
    ''' 自id
    ''' </summary>
    Public id As Integer

    ''' <summary>
    ''' 图元文件中的名称（不用扩展名）
    ''' </summary>
    Public name As String
End Class

''' <summary>
''' pub_cpt_item的参数（是否隶属于哪个参数）
''' </summary>
Public Class pub_cpt_item_param

    ''' <summary>
    ''' 父ID
    ''' </summary>
    Public pid As Integer
    ''' <summary>
    ''' 自id
    ''' </summary>
    Public id As Integer
    ''' <summary>
    ''' 参数值（即高度值）
    ''' </summary>
    Public value As Single
End Class

''' <summary>
''' 用户布置信息
''' </summary>
Public Class ins_cpt_item

    ''' <summary>
    ''' 自id，从1开始，自动生成
    ''' </summary>
    Public id As Integer

    ''' <summary>
    ''' 设备类型ID
    ''' </summary>
    Public pid As Integer

    ''' <summary>
    ''' PUB_CPT_ITEM的ID
    ''' </summary>
    Public pub_id As Integer
End Class

''' <summary>
''' 用户布置的属性,必须先有属性，编辑的时候，根据属性给变上的byAPPID设置，属性值变了则byAPPID+1
''' </summary>
Public Class ins_cpt_item_property

    ''' <summary>
    ''' 父ID
    ''' </summary>
    Public pid As Integer
    ''' <summary>
    ''' 自id
    ''' </summary>
    Public id As Integer
    ''' <summary>
    ''' 属性名称
    ''' </summary>
    Public name As String
    ''' <summary>
    ''' 属性值
    ''' </summary>
    Public value As String
End Class

''' <summary>
''' 属性（用于设备结构说明图），只通过自ID来关联
''' </summary>
Public Class pub_cpt_item_property

    ''' <summary>
    ''' 父ID
    ''' </summary>
    Public pid As Integer

    ''' <summary>
    ''' 自id
    ''' </summary>
    Public id As Integer

    ''' <summary>
    ''' 属性名称
    ''' </summary>
    Public name As String

    ''' <summary>
    ''' 属性值
    ''' </summary>
    Public value As String
    ''' <summary>
    ''' 图元的ID（可能有双位或者多位置）
    ''' </summary>
    Public Reid As String
End Class

''' <summary>
''' 杆塔布置(pub_cpt_item 的id和图元的id)
''' </summary>
Public Class Lay_cpt_item

    ''' <summary>
    ''' 用户布置的自id，和线的布置关联
    ''' </summary>
    Public pid As Integer
    ''' <summary>
    ''' 此ID表示与线路的对应
    ''' </summary>
    Public id1 As Integer

    ''' <summary>
    ''' PUB_cpt_ITEM的的id
    ''' </summary>
    Public id2 As Integer

    ''' <summary>
    ''' 图元（即设计图中的图元，）
    ''' </summary>
    Public id3 As Integer

    ''' <summary>
    ''' 属性的id
    ''' </summary>
    Public id4 As Integer
End Class

''' <summary>
''' 杆塔布置参数
''' </summary>
Public Class lay_pole_Param
    ''' <summary>
    ''' rotate is in radians while JxAng is in degrees counterclockwise, so convert before combining
    ''' them: 90 degrees is π/2, about 1.5708 radians.
    ''' </summary>
    Public pid As Integer
    Public ptX As Double
    Public ptY As Double
    ''' <summary>
    ''' 弧度
    ''' </summary>
    Public rotate As Double
    ''' <summary>
    ''' 角度单位，逆时针方向
    ''' </summary>
    Public JxAng As Double
End Class

''' <summary>
''' 设备布置的属性(测绘规定，先规定属性值，通过属性给表结构变量赋值，然后给变量的
''' byAPPID对应属性的值，修改属性值的时候，byAPPID也要加1，保存后，再设置相应
''' byAPPID对应属性的值（保证面板上修改一个一定写到变量里）)
''' </summary>
Public Class lay_cpt_property
    ''' <summary>
    ''' ins_layoutpole的自id(自动生成，和线路关联)
    ''' </summary>
    Public pid As Integer
    ''' <summary>
    ''' 第一断面起点坐标
    ''' </summary>
    Public pt1x As Double
    Public pt1y As Double
    ''' <summary>
    ''' 第一断面起点上拉高
    ''' </summary>
    Public UpHeight1 As String


    Public pt2x As Double
    Public pt2y As Double
    ''' <summary>
    ''' 第一断面终点上拉高
    ''' </summary>
    Public UpHeight2 As String
    ''' <summary>
    ''' 下拉高（第一断面和第二断面下拉高相同）
    ''' </summary>
    Public DownHeight As String
    ''' <summary>
    ''' 地脚螺栓是否是正齐
    ''' </summary>
    Public IsProper As Integer
    ''' <summary>
    ''' 架设高度
    ''' </summary>
    Public zcHeight As String
End Class
''' <summary>
''' 标示牌的两端点坐标和角度(杆塔布置里的)
''' </summary>
Public Class lay_tipBoard_param
    Public pid As Integer
    Public x1 As Double
    Public y1 As Double
    Public x2 As Double
    Public y2 As Double
    ''' <summary>
    ''' 标示牌的旋转角度(x1-x2的连线的角度)，弧度
    ''' </summary>
    Public angle As Double
    ''' <summary>
    ''' 相对于开口方向中心柱旋转角，弧度表示
    ''' </summary>
    Public height As Double

End Class
Public Class prj_layer_sub
    ''' <summary>
    ''' 自id
    ''' </summary>
    Public id As Integer
    ''' <summary>
    ''' 名称
    ''' </summary>
    Public name As String

    ''' <summary>
    ''' 临时设置，选择几何体的笔类型
    ''' </summary>
    Public pencode As Integer

    ''' <summary>
    ''' 临时设置，选择几何体的图层
    ''' </summary>
    Public layername As String
End Class

''' <summary>
''' 线路、路灯布置时使用的参数
''' </summary>
Public Class Lay_param

    ''' <summary>
    ''' 父id
    ''' </summary>
    Public pid As Integer

    ''' <summary>
    ''' 名称
    ''' </summary>
    Public name As String

    ''' <summary>
    ''' 属性值
    ''' </summary>
    Public value As String

    Public IsProper As Integer

End Class
