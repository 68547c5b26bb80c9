' Lets the user pick an electrical, plumbing or HVAC project system from one of three trees and
' then draw its loop in Revit. Each tab's tree gets its data from the system manager assigned
' through the matching property. The Draw button gathers the chosen system's attributes into a
' string dictionary and copies them onto the shared ExternalEvent handler. It then raises the
' event, so the drawing runs later inside Revit's API context rather than on this form's click.
' Switching tabs re-marks the tab image keys so that only the active tab carries the selection
' marker.
Imports Autodesk.Revit.DB

Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList

Imports System.IO
Imports System.Windows.Forms
Imports System.Collections.Generic

Imports RaldaZa.AzCommon2D
Imports RaldaZa.AzCommon3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D

Public Class SpecialtySystemDrawFrm

#Region "Param"
    ''' <summary>
    ''' The one handler instance that is shared by every Draw click. Its properties are overwritten
    ''' before each Raise, so the handler reads whatever values were set last when Revit runs it.
    ''' </summary>
    Dim mEveDrawSysLoop As ExecuteEventDrawSystemLoop
    Dim mExEvent As Autodesk.Revit.UI.ExternalEvent

    Public Property ElecSystemManager() As AzSystemManager
        Get
            Return _elecSystemManager
        End Get
        Set
            ' The backing field and the electrical tree stay pointing at the same manager only
            ' when the value is assigned through this property.
            _elecSystemManager = Value
            tvElectr.SystemManager = Value
        End Set
    End Property
    Private _elecSystemManager As AzSystemManager

    Public Property PlumbingSystemManager() As AzSystemManager
        Get
            Return _plumbingSystemManager
        End Get
        Set
            _plumbingSystemManager = Value
            tvPlumbing.SystemManager = Value
        End Set
    End Property
    Private _plumbingSystemManager As AzSystemManager

    Public Property HvacSystemManager() As AzSystemManager
        Get
            Return _hvacSystemManager
        End Get
        Set
            _hvacSystemManager = Value
            tvHvac.SystemManager = Value
        End Set
    End Property
    Private _hvacSystemManager As AzSystemManager
#End Region

#Region "Constructor"
    Public Sub New(ByVal eveSetSysLoop As ExecuteEventDrawSystemLoop)

        ' 此调用是设计器所必需的。
        InitializeComponent()
        mEveDrawSysLoop = eveSetSysLoop
        ' Created once per form. Revit only allows ExternalEvent.Create inside an API context, so
        ' this form must be constructed while a command or event handler is running.
        mExEvent = Autodesk.Revit.UI.ExternalEvent.Create(mEveDrawSysLoop)

        tvElectr.ShowAddSystemMenu = True
        tvElectr.ShowProjectSystem = True
        tvPlumbing.ShowAddSystemMenu = True
        tvPlumbing.ShowProjectSystem = True
        tvHvac.ShowAddSystemMenu = True
        tvHvac.ShowProjectSystem = True

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        cmbElectr.SelectedIndex = 0
    End Sub
#End Region

#Region "Event"
    Private Sub btnDraw_Click(sender As Object, e As EventArgs) Handles btnDraw.Click
        Dim selectTab As TabPage = tcSystemLoop.SelectedTab

        Dim iElecId As Integer = 0
        Dim sPipeTypeName As String = ""
        Dim sNewSystemName As String = ""
        Dim sysLoopDic As New Dictionary(Of String, String)

        ' The branch is chosen by the tab's Name string. A tab with any other name falls to Case
        ' Else, leaves iElecId at 0 and ends in the reminder below.
        Select Case selectTab.Name
            Case "tpElectr"
                mEveDrawSysLoop.ProjSystemName = ConstDrawElecSystemLoopName

                ' The pipe type name comes from the combo only for electrical systems. Plumbing
                ' uses a fixed name, and HVAC starts from a fixed name that can be switched
                ' further down.
                sPipeTypeName = cmbElectr.Text

                If TypeOf tvElectr.ActiveSystem Is ElectricProjectSystem Then
                    Dim electricSystem As ElectricProjectSystem = DirectCast(tvElectr.ActiveSystem, ElectricProjectSystem)

                    '设置添加系统的系统环路限制参数值
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsSpecialityType, [Enum].GetName(GetType(AzSpecialityType), electricSystem.SpecialityType))
                    ' Dictionary.Add throws ArgumentException on a duplicate key, so the lan key
                    ' constants used in each branch must all differ.
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsPipeSeries, electricSystem.PipeModel)
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsLayType, electricSystem.LayType)
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsWiringType, [Enum].GetName(GetType(WiringType), electricSystem.WiringType))
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsWireModel1, electricSystem.WiringModel1)
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsWiringCount1, CStr(electricSystem.WiringCount1))
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsWireModel2, electricSystem.WiringModel2)
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsWiringCount2, CStr(electricSystem.WiringCount2))
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsSystemType, [Enum].GetName(GetType(AzSystemType), electricSystem.SystemType))
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsSystemName, CStr(electricSystem.ID))

                    iElecId = electricSystem.ID
                    ' For example, a system whose SpecialityType is 通风 and whose Name is "A"
                    ' yields "通风 A系统".
                    sNewSystemName = String.Format("{0} {1}系统", [Enum].GetName(GetType(AzSpecialityType), electricSystem.SpecialityType), electricSystem.Name)
                End If
            Case "tpPlumbing"
                mEveDrawSysLoop.ProjSystemName = ConstDrawPlumSystemLoopName
                sPipeTypeName = "暖通"

                If TypeOf tvPlumbing.ActiveSystem Is PlumbingProjectSystem Then
                    Dim plumbingSystem As PlumbingProjectSystem = DirectCast(tvPlumbing.ActiveSystem, PlumbingProjectSystem)

                    '设置添加系统的系统环路限制参数值
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsSpecialityType, [Enum].GetName(GetType(AzSpecialityType), plumbingSystem.SpecialityType))
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsPipeMaterial, plumbingSystem.Material)
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsJunctionType, plumbingSystem.JunctionType)
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsSystemType, [Enum].GetName(GetType(AzSystemType), plumbingSystem.SystemType))
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsSystemName, CStr(plumbingSystem.ID))

                    iElecId = plumbingSystem.ID
                    sNewSystemName = String.Format("{0} {1}系统", [Enum].GetName(GetType(AzSpecialityType), plumbingSystem.SpecialityType), plumbingSystem.Name)
                End If
            Case "tpHvac"
                mEveDrawSysLoop.ProjSystemName = ConstDrawHvacSystemLoopName
                sPipeTypeName = "通风"

                If TypeOf tvHvac.ActiveSystem Is HvacProjectSystem Then
                    Dim hvacSystem As HvacProjectSystem = DirectCast(tvHvac.ActiveSystem, HvacProjectSystem)

                    '设置添加系统的系统环路限制参数值
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsSpecialityType, [Enum].GetName(GetType(AzSpecialityType), hvacSystem.SpecialityType))
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsPipeMaterial, hvacSystem.Material)
                    ' Several HVAC keys are literal strings. The booleans become 是 or 否 through
                    ' IIf, which returns Object; the Object is converted to String when it is
                    ' passed to Add.
                    sysLoopDic.Add("风管等级", [Enum].GetName(GetType(AirDuctPressureLevel), hvacSystem.PressureLevel))
                    sysLoopDic.Add("是否刷漆", IIf(hvacSystem.IsPaint, "是", "否"))
                    sysLoopDic.Add("是否保温", IIf(hvacSystem.IsInsulate, "是", "否"))
                    sysLoopDic.Add("是否支架", IIf(hvacSystem.IsHanger, "是", "否"))
                    sysLoopDic.Add("系统分类", [Enum].GetName(GetType(AzSystemType), hvacSystem.SystemType))
                    sysLoopDic.Add(AlgorithmStaticLib.lan.gsSystemName, CStr(hvacSystem.ID))

                    iElecId = hvacSystem.ID
                    sNewSystemName = String.Format("{0} {1}系统", [Enum].GetName(GetType(AzSpecialityType), hvacSystem.SpecialityType), hvacSystem.Name)
                    ' The HVAC pipe type defaults to 通风 and changes only when the system's
                    ' speciality is 暖通.
                    If hvacSystem.SpecialityType = AzSpecialityType.暖通 Then
                        sPipeTypeName = "暖通"
                    End If
                End If
            Case Else

        End Select

        ' An ID of 0 means that no system of the tab's type was active. It would also block a real
        ' system whose ID is 0.
        If iElecId = 0 Then
            MessageBox.Show(String.Format("请选中你要连接的{0}", mEveDrawSysLoop.ProjSystemName), "提醒")
            Exit Sub
        End If

        mEveDrawSysLoop.ElecId = iElecId
        mEveDrawSysLoop.PipeTypeName = sPipeTypeName
        mEveDrawSysLoop.SystemLoopDic = sysLoopDic
        mEveDrawSysLoop.NewSystemName = sNewSystemName
        ' Raise only queues the request and returns at once. Revit calls the handler afterwards,
        ' so the values set above must not be changed until that call has run.
        mExEvent.Raise()

    End Sub

    Private Sub SpecialtySystemSetFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmbHvac.SelectedIndex = 0
        ' Marks the tab that is selected when the form opens, which keeps the image keys
        ' consistent before any tab change occurs.
        TagSelectImgKey(tcSystemLoop.SelectedTab.ImageKey)
    End Sub

    ''' <summary>
    ''' Tabs are matched by image key value, so two tabs sharing a key would both be marked. Any
    ''' suffix starting at the last ① is kept after the marker. Example: "elec①x" when selected
    ''' becomes "elec" &amp; "②" &amp; "①x" = "elec②①x". When it is later deselected, the text
    ''' before ① is "elec②", the ② is removed, and the key returns to "elec①x".
    ''' </summary>
    Private Sub TagSelectImgKey(selectImgKey As String)
        Dim imgKey As String = "", tmpStr As String = ""

        For Each tp As TabPage In tcSystemLoop.TabPages
            imgKey = tp.ImageKey
            tmpStr = ""
            ' The check is > 0, not >= 0, so a ① at index 0 is not split off. Such a key is
            ' treated as having no suffix.
            If imgKey.LastIndexOf("①") > 0 Then
                imgKey = imgKey.Substring(0, imgKey.LastIndexOf("①"))
                tmpStr = tp.ImageKey.Substring(tp.ImageKey.LastIndexOf("①"))
            End If

            If tp.ImageKey = selectImgKey Then
                tp.ImageKey = imgKey & "②" & tmpStr
            Else
                tp.ImageKey = imgKey.Replace("②", "") & tmpStr
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each dictionary key becomes a root node whose children are that key's list. Adding a
    ''' TreeNode that already belongs to another tree throws ArgumentException.
    ''' </summary>
    Private Sub LoadTree(tree As System.Windows.Forms.TreeView, treeNodeDic As Dictionary(Of String, List(Of TreeNode)))
        If treeNodeDic Is Nothing Then Exit Sub

        Dim nodeRoot As TreeNode = Nothing
        For Each kvp As KeyValuePair(Of String, List(Of TreeNode)) In treeNodeDic
            nodeRoot = New TreeNode(kvp.Key)
            For Each tNode As TreeNode In kvp.Value
                nodeRoot.Nodes.Add(tNode)
            Next
            tree.Nodes.Add(nodeRoot)
        Next
        tree.ExpandAll()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        PeltaTia.SimulateKeyboard.SendESC()
        Me.Close()
    End Sub

    Private Sub tcSystemLoop_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tcSystemLoop.SelectedIndexChanged
        TagSelectImgKey(tcSystemLoop.SelectedTab.ImageKey)
    End Sub

#End Region

#Region "Control Event"
    Private Sub tvHvac_NodeClick(sender As Object, e As EventArgs) Handles tvHvac.NodeClick
        ' Keeps cmbHvac in step with the clicked node. The 通风 speciality selects "通风", and every
        ' other speciality selects "暖通". A click that leaves no active system changes nothing.
        Dim azSysSelect As AzSystemBase = tvHvac.ActiveSystem
        If Not azSysSelect Is Nothing Then
            If azSysSelect.SpecialityType = AzSpecialityType.通风 Then
                cmbHvac.SelectedItem = "通风"
            Else
                cmbHvac.SelectedItem = "暖通"
            End If
        End If
    End Sub
#End Region

End Class
