' Two Revit external commands that each open a modeless form over a new AssemblyInstanceBLL for
' the active document. Each first initialises RevitDevHelper data from the command data and
' registers its external event handler. It then looks up an open form by Name, so repeated runs
' reuse one window instead of stacking copies. The numbering command places a new window relative
' to Revit's main window and runs ExecuteCreate on whichever form ends up in use. The rename
' command only shows or focuses its report form.
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' 构件编号
''' </summary>
<Transaction(TransactionMode.Manual)> _
Public Class AssemblyInstanceExecute
    Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument

    Dim bll As AssemblyInstanceBLL
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument

        '初始化
        RevitDevHelper.RevitData.Revit.InitData(commandData)
        '注册事件
        RevitDevHelper.ExterEventHandler.Register()

        bll = New AssemblyInstanceBLL(doc)

        Dim frmview As AssemblyInstanceForm = New AssemblyInstanceForm(bll)
        Dim forms = System.Windows.Forms.Application.OpenForms

        ' OpenForms returns Nothing when no open form has this name, which sends control to the
        ' Else branch that shows the new instance.
        Dim expectedform = forms(frmview.Name)

        Dim parentHwnd = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        Dim upRect As AnalogButton.RECT
        Dim isGetRect = AnalogButton.AnalogButton.GetWindowRect(parentHwnd, upRect)

        ' With a matching form already open, the freshly built instance is closed and the existing
        ' one is activated and adopted, so ExecuteCreate below acts on the visible window.
        If expectedform IsNot Nothing AndAlso TypeOf expectedform Is AssemblyInstanceForm Then
            frmview.Close()
            expectedform.Activate()
            frmview = expectedform
        Else
            ' Manual start position is required, or WinForms ignores the Location set next.
            frmview.StartPosition = FormStartPosition.Manual
            ' Offset from the main window's top-left corner; e.g. a window at (100, 50) puts the
            ' form at (410, 225).
            frmview.Location = New Drawing.Point(upRect.Left + 310, upRect.Top + 175)
            frmview.Show(New PeltaTia.WindowsHandler())
        End If


        frmview.ExecuteCreate()
        Return Result.Succeeded
    End Function
End Class
''' <summary>
''' 构件编号重命名
''' </summary>
<Transaction(TransactionMode.Manual)> _
Public Class AssemblyRenameExecute
    Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Dim bll As AssemblyInstanceBLL
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument

        '初始化
        RevitDevHelper.RevitData.Revit.InitData(commandData)
        '注册事件
        RevitDevHelper.ExterEventHandler.Register()

        bll = New AssemblyInstanceBLL(doc)

        Dim frmview As AssemblyReportForm = New AssemblyReportForm(bll)
        Dim forms = System.Windows.Forms.Application.OpenForms

        Dim expectedform = forms(frmview.Name)

        Dim parentHwnd = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        Dim upRect As AnalogButton.RECT
        Dim isGetRect = AnalogButton.AnalogButton.GetWindowRect(parentHwnd, upRect)

        ' Same single-window reuse as the numbering command, but with no positioning and no
        ' ExecuteCreate call afterwards.
        If expectedform IsNot Nothing AndAlso TypeOf expectedform Is AssemblyReportForm Then
            frmview.Close()
            expectedform.Activate()
            frmview = expectedform
        Else
            frmview.Show(New PeltaTia.WindowsHandler())
        End If

        Return Result.Succeeded

    End Function


End Class
