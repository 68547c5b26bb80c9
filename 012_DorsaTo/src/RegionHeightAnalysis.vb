' Three external commands for clear-height analysis. The region and room commands share one flow:
' pass the LockClass check, make sure the active view is a floor plan or else show SelectFloorForm
' modally, then open a modeless RegionHeightAnalysisFrm whose IsRegionAnalysis flag tells the two
' modes apart. The report command skips the view check and opens EntityHeightSettingForm. It fills
' that form from ClearHightSet and hisRegionReportData, which are shared members of
' RegionHeightAnalysisFrm, or calls OpenReprot when no cached data exists.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports PeltaTia

<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class RegionHeightAnalysisForm
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' The command fails before touching the document when the first item of the check's result
        ' tuple is false.
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.IxreVik).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        Dim uiapp = commandData.Application
        Dim uidoc = uiapp.ActiveUIDocument
        Dim doc = uidoc.Document
        '楼层平面类
        Dim FloorPlan = TryCast(doc.ActiveView, ViewPlan)
        If FloorPlan Is Nothing Then
            Dim frm As New SelectFloorForm
            frm.init(commandData.Application)
            frm.ShowDialog()
            ' Closing the dialog without OK ends the command as Succeeded, so the analysis form is
            ' never opened.
            If frm.DialogResult <> System.Windows.Forms.DialogResult.OK Then
                Return Result.Succeeded
            End If
        Else
            '判断是否是楼层平面类
            Dim viewFamilyType As ViewFamilyType = TryCast(doc.GetElement(FloorPlan.GetTypeId()), ViewFamilyType)
            ' ViewPlan also covers other plan families, so the family is compared by name; a
            ' ceiling plan gives CeilingPlan, and the user is told to work in the matching floor
            ' plan.
            If viewFamilyType.ViewFamily.ToString <> "FloorPlan" Then
                MsgBox("请在对应的楼层平面中进行绘制。", , "提示：")
                Return Result.Succeeded
            End If
        End If

        Dim myfrm = New RegionHeightAnalysisFrm()
        ' True selects region mode; RoomHeightAnalysisForm opens the same form with False.
        myfrm.IsRegionAnalysis = True
        myfrm.doc = commandData.Application.ActiveUIDocument.Document
        myfrm.uidoc = commandData.Application.ActiveUIDocument
        ' Revit's main window becomes the owner of the modeless form, which keeps the form above
        ' Revit while it stays open.
        Dim RevitHwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        ' The form is shown only when CommonClass.IsFromOpen returns False for it.
        If (CommonClass.IsFromOpen(myfrm) = False) Then
            myfrm.Show(System.Windows.Forms.Control.FromHandle(RevitHwnd))
        End If
        Return Result.Succeeded
    End Function
End Class


<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class RoomHeightAnalysisForm
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.IxreVik).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        Dim uiapp = commandData.Application
        Dim uidoc = uiapp.ActiveUIDocument
        Dim doc = uidoc.Document
        '楼层平面类
        Dim FloorPlan = TryCast(doc.ActiveView, ViewPlan)
        If FloorPlan Is Nothing Then
            Dim frm As New SelectFloorForm
            frm.init(commandData.Application)
            frm.ShowDialog()
            If frm.DialogResult <> System.Windows.Forms.DialogResult.OK Then
                Return Result.Succeeded
            End If
        Else
            '判断是否是楼层平面类
            Dim viewFamilyType As ViewFamilyType = TryCast(doc.GetElement(FloorPlan.GetTypeId()), ViewFamilyType)
            If viewFamilyType.ViewFamily.ToString <> "FloorPlan" Then
                MsgBox("请在对应的楼层平面中进行绘制。", , "提示：")
                Return Result.Succeeded
            End If
        End If
        Dim myfrm = New RegionHeightAnalysisFrm()
        myfrm.IsRegionAnalysis = False
        myfrm.doc = commandData.Application.ActiveUIDocument.Document
        myfrm.uidoc = commandData.Application.ActiveUIDocument
        Dim RevitHwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        If (CommonClass.IsFromOpen(myfrm) = False) Then
            myfrm.Show(System.Windows.Forms.Control.FromHandle(RevitHwnd))
        End If
        Return Result.Succeeded
    End Function
End Class

<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class ClearHeightReport
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.IxreVik).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        Dim uiapp = commandData.Application
        Dim uidoc = uiapp.ActiveUIDocument
        Dim doc = uidoc.Document
        Dim frm = New EntityHeightSettingForm()
        frm.uidoc = uidoc
        frm.doc = doc
        frm.IsRegionAnalysis = True
        ' The report form receives the same ClearHightSet object that RegionHeightAnalysisFrm
        ' holds, so both forms work from shared settings.
        frm.ClearHightSet = RegionHeightAnalysisFrm.ClearHightSet
        '是否有缓存数据
        If RegionHeightAnalysisFrm.hisRegionReportData IsNot Nothing AndAlso RegionHeightAnalysisFrm.hisRegionReportData.Count > 0 Then
            frm.ReSetTable(RegionHeightAnalysisFrm.hisRegionReportData(0))
        Else
            frm.OpenReprot()
        End If
        Dim RevitHwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        If (CommonClass.IsFromOpen(frm) = False) Then
            frm.Show(System.Windows.Forms.Control.FromHandle(RevitHwnd))
        End If
        Return Result.Succeeded
    End Function
End Class
