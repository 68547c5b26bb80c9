' Shows the layer tree for the floor numbered one below a given floor, so that floor's layers can
' be switched on or off. Init must supply the CAD object, the database and the floor text before
' the form is shown, because Load reads them to build a range string. Load then fills TreeLayer
' through a LayerClass instance, and later checkbox changes are routed to that same instance.
Imports Func

Public Class PreFloorNumVisible

    Private layerObj As LayerClass = Nothing
    Private CadObj As CadLib.CadCore = Nothing
    Private db As SqlDB.DbClass = Nothing

    Private floorstr As String = ""

    Public Sub New()
        MyBase.New()

        '此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

#Region " 启用/禁用窗口上的按钮 "

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

    Public Sub Init(ByVal CadObj As CadLib.CadCore, ByVal db As SqlDB.DbClass, ByVal floorstr As String)
        Me.CadObj = CadObj
        Me.db = db
        Me.floorstr = floorstr

    End Sub

    Private Sub PreFloorNumVisible_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim temp1 As Integer = PaperClass.Getlayerfrom(Me.floorstr)
        Dim minLay As Integer = PaperClass.GetMinLay
        ' When Getlayerfrom returns -100, Load returns early. The tree stays empty and layerObj
        ' stays Nothing.
        If temp1 = -100 Then
            Exit Sub
        End If
        Dim str As String = ""
        ' At the lowest floor, the fixed 基础层 range string is used. Otherwise floor 3 gives "2~2":
        ' the same floor at both ends of the range.
        If temp1 = minLay Then
            str = "基础层~基础层"
        Else
            str = CStr(temp1 - 1) + "~" + CStr(temp1 - 1)
        End If
        layerObj = New LayerClass
        layerObj.CadObj = CadObj
        layerObj.dbData = db
        layerObj.LayerLoad1(Me.TreeLayer, str)

    End Sub

    Private Sub TreeLayer_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeLayer.AfterCheck
        ' The checked node goes to the LayerClass created in Load, which applies the change.
        Me.layerObj.TreeLayer_AfterCheck(e.Node)
    End Sub


End Class
