' The rest of Command.vb, moved here unchanged: the commands of the concrete wall table, the check list, the parking, lane
' and area forms and the room conversion. The structure conversions stand in Command.Pile/Door/Girder/Pole/Wall.vb.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms

Imports DevExpress.XtraEditors
Imports FuncIxreVik

''' <summary>
''' Opens the concrete wall table rebar conversion form after a pick step. Unlike the other
''' converters it does not call Form.Init and creates no data store.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class ConcreteWallTableCmd
    Implements IExternalCommand
    Dim Form As ConcreteWallTableFrm
    Dim t As Timers.Timer

    Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        If RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As Autodesk.Revit.UI.UIApplication = commandData.Application
        If CheckViewPlan(uiapp, m_Doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        Call LogTextClass.WriteLogText("砼墙表钢筋转化")

        InitTableForm()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
    ''' <summary>
    ''' Always returns True, and Execute ignores the result, so this command reports Succeeded even
    ''' when the form is never shown.
    ''' </summary>
    Private Function InitTableForm() As Boolean
        ' The collections filled here are emptied straight afterwards, so this form starts without
        ' the text and layer lists the other converters receive.
        RevitDwgClass.InitData(commandData)
        Form = New ConcreteWallTableFrm
        RevitDwgClass.ZFCol.Clear()
        RevitDwgClass.ZLCol.Clear()
        RevitDwgClass.AllLayerCol.Clear()


        Dim h As IntPtr
        h = Process.GetCurrentProcess.MainWindowHandle

        ' The handler is pointed at this form before PickBox runs. When chooseAlow is False the
        ' method returns without showing the form, and m_Handler lets it go.
        m_Handler.m_FormType = FormType.ButtonForConcreteWallTable
        m_Handler.m_Form = Form
        Form.PickBox(False)
        ' chooseAlow is shared and is read right after PickBox, so it reflects the pick just made.
        If ConcreteWallTableFrm.chooseAlow = False Then
            m_Handler.m_Form = Nothing
            Return True
        End If
        Form.Show(System.Windows.Forms.Control.FromHandle(h))

        Return True

    End Function

End Class
''' <summary>
''' Opens the check list. It writes no cache key and creates no data store.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class InspectFormCmd
    Implements IExternalCommand

    Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        If RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As Autodesk.Revit.UI.UIApplication = commandData.Application
        If CheckViewPlan(uiapp, m_Doc) = False Then Return Autodesk.Revit.UI.Result.Failed
        FuncIxreVik.LogTextClass.WriteLogText("核查列表")
        RevitDwgClass.InitData(commandData)
        Dim Form As New InspectForm
        ' Only the form is recorded. m_FormType keeps the value left by whichever command ran
        ' before.
        m_Handler.m_Form = Form
        Dim H As IntPtr
        H = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        Form.Show(System.Windows.Forms.Control.FromHandle(H))
        Return Autodesk.Revit.UI.Result.Succeeded

    End Function
End Class
''' <summary>
''' Parking space conversion. It goes through AZRevitInit instead of RevitInit and creates no data
''' store. The active UI document is handed to the form instead.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class ParkingChangleCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        If AZRevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As Autodesk.Revit.UI.UIApplication = commandData.Application
        If CheckViewPlan(uiapp, m_Doc) = False Then Return Autodesk.Revit.UI.Result.Failed
        Call LogTextClass.WriteLogText("车位转化")
        RevitDwgClass.InitData(commandData)
        Dim Form As New ParkingChange
        Cache.SetCacheData("车位")
        Form.Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol)
        ' Set after Init and before Show, so the form already has the document when the user first
        ' interacts with it.
        Form.uidoc = commandData.Application.ActiveUIDocument
        Dim h As IntPtr
        h = Process.GetCurrentProcess.MainWindowHandle
        Form.Show(System.Windows.Forms.Control.FromHandle(h))
        ' Parking, lane and all three area commands record the same form type as wall conversion.
        m_Handler.m_FormType = FormType.WallChange
        m_Handler.m_Form = Form
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
''' <summary>
''' Lane conversion. It follows the same steps as parking conversion, with its own cache key.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class LaneChangleCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        If AZRevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As Autodesk.Revit.UI.UIApplication = commandData.Application
        If CheckViewPlan(uiapp, m_Doc) = False Then Return Autodesk.Revit.UI.Result.Failed
        Call LogTextClass.WriteLogText("车道转化")
        RevitDwgClass.InitData(commandData)
        Dim Form As New LaneChange
        Cache.SetCacheData("车道")
        Form.Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol)
        Form.uidoc = commandData.Application.ActiveUIDocument
        Dim h As IntPtr
        h = Process.GetCurrentProcess.MainWindowHandle
        Form.Show(System.Windows.Forms.Control.FromHandle(h))
        m_Handler.m_FormType = FormType.WallChange
        m_Handler.m_Form = Form
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class

''' <summary>
''' Draws areas. There is no Form.Init call, so this form gets none of the CAD text or layer
''' collections.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class AreaDrawCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        If AZRevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As Autodesk.Revit.UI.UIApplication = commandData.Application
        If CheckViewPlan(uiapp, m_Doc) = False Then Return Autodesk.Revit.UI.Result.Failed
        Call LogTextClass.WriteLogText("绘制区域")
        RevitDwgClass.InitData(commandData)
        Dim Form As New AreaDraw
        Cache.SetCacheData("区域")

        Form.uidoc = commandData.Application.ActiveUIDocument
        Dim h As IntPtr
        h = Process.GetCurrentProcess.MainWindowHandle
        Form.Show(System.Windows.Forms.Control.FromHandle(h))
        m_Handler.m_FormType = FormType.WallChange
        m_Handler.m_Form = Form
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
''' <summary>
''' Splits areas. It has the same steps and the same cache key as area drawing.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class LaneCutCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        If AZRevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As Autodesk.Revit.UI.UIApplication = commandData.Application
        If CheckViewPlan(uiapp, m_Doc) = False Then Return Autodesk.Revit.UI.Result.Failed
        Call LogTextClass.WriteLogText("分割区域")
        RevitDwgClass.InitData(commandData)
        Dim Form As New LaneCut
        Cache.SetCacheData("区域")

        Form.uidoc = commandData.Application.ActiveUIDocument
        Dim h As IntPtr
        h = Process.GetCurrentProcess.MainWindowHandle
        Form.Show(System.Windows.Forms.Control.FromHandle(h))
        m_Handler.m_FormType = FormType.WallChange
        m_Handler.m_Form = Form
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
''' <summary>
''' Merges areas. It has the same steps and the same cache key as area drawing.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class AreaMergeCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        If AZRevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As Autodesk.Revit.UI.UIApplication = commandData.Application
        If CheckViewPlan(uiapp, m_Doc) = False Then Return Autodesk.Revit.UI.Result.Failed
        Call LogTextClass.WriteLogText("合并区域")
        RevitDwgClass.InitData(commandData)
        Dim Form As New AreaMerge
        Cache.SetCacheData("区域")
        Form.uidoc = commandData.Application.ActiveUIDocument
        Dim h As IntPtr
        h = Process.GetCurrentProcess.MainWindowHandle
        Form.Show(System.Windows.Forms.Control.FromHandle(h))
        m_Handler.m_FormType = FormType.WallChange
        m_Handler.m_Form = Form
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
''' <summary>
''' 房间转化
''' </summary>
''' <remarks></remarks>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class RoomChangleCmd
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Shared EventType As Integer = -1  '1 选择
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        If RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As Autodesk.Revit.UI.UIApplication = commandData.Application
        If CheckViewPlan(uiapp, m_Doc) = False Then Return Autodesk.Revit.UI.Result.Failed
        Call LogTextClass.WriteLogText("房间转化")
        RevitDwgClass.InitData(commandData)
        Dim Form As New RoomChange
        Cache.SetCacheData("房间")
        ' Wall, room, parking and lane forms also receive GJCol. The other converters get only the
        ' three text and layer collections.
        Form.Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol)
        '生成数据存储处理方法
        Call CreatDataSaveClass(Form)

        ' Captured once after the plan-view check. If the user switches views while the form is
        ' open, this name is not updated.
        Form.ViewName = m_Doc.ActiveView.Name
        Dim h As IntPtr
        h = Process.GetCurrentProcess.MainWindowHandle
        Form.Show(System.Windows.Forms.Control.FromHandle(h))
        m_Handler.m_FormType = FormType.RoomSet
        m_Handler.m_Form = Form
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
    Sub CreatDataSaveClass(ByVal Form As RoomChange)
        Dim t1 As New Transaction(m_Doc, "生成数据集")
        Try
            t1.Start()
            Form.DataSaveClass = New RevitLibIxreVik.DataSaveInDataStorage(m_Doc)
            t1.Commit()
        Catch ex As Exception
            t1.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
    End Sub
End Class
