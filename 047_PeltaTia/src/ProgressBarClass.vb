Imports System.Windows
Imports System.Windows.Threading
Imports System.Threading
Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>
''' 进度条类
''' </summary>
Public Class ProgressBarClass
    Dim frmTxt As String = ""
    Dim ZhuThrer As Thread = Nothing
    Dim stopwatch As New Stopwatch()
    Dim mpfrm As New MarqueeProgressFrm()
    Dim IsExec As Boolean = False
    Dim upProgVal As Integer = 0
    Dim downProgVal As Integer = 0
    Dim upProgTxt As String = "0"
    Dim downProgTxt As String = "0"

    ''' <summary>
    ''' 启动进度条
    ''' </summary>
    Public Sub StartProgressBar(txt As String)
        frmTxt = txt
        IsExec = True
        ' Set before the thread starts, so that the refresh loop does not copy back a False left
        ' from an earlier run and stop after one pass.
        mpfrm.IsExec = IsExec
        ZhuThrer = New Thread(New ThreadStart(AddressOf ThreadFun))
        ' A background thread does not keep the process alive if the host exits mid-run.
        ZhuThrer.IsBackground = True
        ZhuThrer.Start()
        Dim stopwatch As New Stopwatch
        stopwatch.Start()

    End Sub

    ''' <summary>
    ''' 运行函数
    ''' </summary>
    Public Sub ThreadFun()
        mpfrm.SetFrmName(frmTxt)


        ' Updates from the setters are not pushed; the loop picks them up on its next pass,
        ' roughly every 100 ms.
        Do While IsExec
            mpfrm.SetProgBarUp(upProgVal, CStr(upProgTxt))
            mpfrm.SetProgBarDown(downProgVal, CStr(downProgTxt))
            mpfrm.ProgBarAfterTime()

            ' The loop also ends when the form clears its own flag.
            If Not mpfrm.IsExec Then IsExec = False

            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>
    ''' 设置上下进度条的百分比值
    ''' </summary>
    ''' <param name="upVal">公式    进度值/总数值*100  </param>
    ''' <param name="downVal">公式  次序值/总数值*100  </param>
    Public Sub SetProgVal(upVal As Integer, downVal As Integer)
        ' Values are percentages, e.g. 250 of 1000 items gives 25.
        upProgVal = upVal
        downProgVal = downVal
    End Sub
    ''' <summary>
    ''' 上进度条
    ''' </summary>
    ''' <param name="val"> 百分比值</param>
    ''' <param name="txt">进度条右侧的文本  一般是填入处理的内容说明或进度条次数，如1/1000</param>
    Public Sub SetUpProg(val As Integer, txt As String)
        upProgVal = val
        ' txt is stored as given, so it may be any text such as 1/1000.
        upProgTxt = txt
    End Sub
    ''' <summary>
    ''' 下进度条
    ''' </summary>
    ''' <param name="val">类似到上进度条</param>
    ''' <param name="txt">类似到上进度条</param>
    Public Sub SetDownProg(val As Integer, txt As String)
        downProgVal = val
        downProgTxt = txt
    End Sub

    Public Sub SetUpProgVal(val As Integer)
        upProgVal = val
    End Sub
    Public Sub SetUpProgTxt(txt As Integer)
        upProgTxt = txt
    End Sub
    Public Sub SetDownProgVal(val As Integer)
        downProgVal = val
    End Sub
    Public Sub SetDownProgTxt(txt As Integer)
        downProgTxt = txt
    End Sub


    ''' <summary>
    ''' 结束进度条
    ''' </summary>
    Public Sub EndProgressBar()
        IsExec = False
        ZhuThrer.DisableComObjectEagerCleanup()
    End Sub
End Class
