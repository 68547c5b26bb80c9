' Registers a set of Revit external commands, each of which opens a modeless decoration dialog set
' up for one element category, identified by a class id held on Decorate. Every command runs the
' same sequence: a licence check in some commands, Decorate.Init with the category's class id, a
' GeometryClass.IsFromOpen guard, handing the new form to PubModule.m_Handler, form.Init with the
' shared Decorate.m_activeDoc, per-command button changes, and Show. Show does not block, so
' Execute returns before the user works in the form, and any model change happens later through
' the form and handler rather than inside this call. The commands differ only in class id, form
' type, licence check and which buttons are shown or relabelled.
Imports System.Data.SqlClient
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports Newtonsoft.Json
Imports ComponentFunctionLib
Imports FuncIxreVik
''' <summary>
''' Opens the decoration form for the category keyed by Decorate.tpClassid. The Manual transaction
''' attribute means Revit starts no transaction for this command, so any model edits must open their
''' own transaction later.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateTP
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' IsCheckMajor returns a tuple for the 建筑 product. Only its first item, the pass flag, is
        ' read here.
        Dim IsCheck As Boolean = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.建筑).Item1
        ' When the check fails, a notice reports that no dongle was detected and the command
        ' returns Failed. Decorate.Init is never called and no form is created.
        If IsCheck = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        ' Decorate.Init receives the UI application, the active UI document and this command's
        ' class id. When it returns False, the command ends with Succeeded rather than Failed, so
        ' Revit reports no error and no form is built.
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.tpClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        ' IsFromOpen receives the new form before it is shown. When it returns True, the command
        ' drops that form and returns without touching the shared handler.
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        ' The shared handler holds a single form reference, so this assignment replaces any form
        ' an earlier command registered. It is set before form.Init and Show, so the handler
        ' already points at this form by the time the user can act in it.
        PubModule.m_Handler.m_Form = form
        ' form.Init reads the shared Decorate.m_activeDoc together with the same class id given to
        ' Decorate.Init. This keeps the form on the category that Decorate was initialised for.
        form.Init(Decorate.m_activeDoc, Decorate.tpClassid)
        ' Revit's main window is used as the owner so the form is tied to the host window.
        ' Show is modeless. Execute returns Succeeded while the form stays open, so the form's
        ' work happens after the command has ended.
        form.Show(New PeltaTia.WindowsHandler())
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Same flow as DecorateTP but with Decorate.ldmClassid. The owner window passed to Show is looked
''' up from the current process's main window handle instead of through PeltaTia.WindowsHandler.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateLDM
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim IsCheck As Boolean = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.建筑).Item1
        If IsCheck = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.ldmClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.ldmClassid)
        ' Control.FromHandle looks up the WinForms control for the host process's main window
        ' handle. That control is passed to Show as the owner, so the form is parented to the host
        ' window without blocking Execute.
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Runs the licence check and opens the form for Decorate.tjxClassid. It makes no button changes,
''' so the form opens with whatever layout form.Init leaves.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateTJX
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim IsCheck As Boolean = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.建筑).Item1
        If IsCheck = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.tjxClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.tjxClassid)
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Opens the form for Decorate.nqmClassid after the same licence check. It reads the active
''' document directly from the command data before Decorate.Init is called.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateNQM
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim IsCheck As Boolean = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.建筑).Item1
        If IsCheck = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.nqmClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.nqmClassid)
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Opens the form for Decorate.qqClassid after the licence check, with no button changes after
''' form.Init.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateQQ
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim IsCheck As Boolean = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.建筑).Item1
        If IsCheck = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.qqClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.qqClassid)
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Opens the form for Decorate.wqmClassid after the licence check and then swaps which action
''' buttons are visible.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateWQM
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim IsCheck As Boolean = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.建筑).Item1
        If IsCheck = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.wqmClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.wqmClassid)
        ' Button2 and Button3 are hidden and Button10 is shown after form.Init and before Show, so
        ' the form first appears with this button set.
        form.Button2.Visible = False
        form.Button3.Visible = False
        form.Button10.Visible = True
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Opens the form for Decorate.dlzmClassid. Unlike the commands above it, this command has no
''' licence check, so Decorate.Init is the first step.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateZM
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.dlzmClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.dlzmClassid)
        ' Gives Button2 a select-columns placement caption for this category. Only the text
        ' changes, so Button2 keeps whatever click handling the form assigns it.
        form.Button2.Text = "选柱布置"
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Same as DecorateZM but keyed by Decorate.zbwClassid, including the Button2 caption and the
''' absence of a licence check.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateZBW
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.zbwClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.zbwClassid)
        form.Button2.Text = "选柱布置"
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Opens the form for Decorate.wmClassid without a licence check and makes Button4 visible before
''' Show.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateWM
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.wmClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        ' Decorate.m_activeDoc is reassigned from the active UI document after Decorate.Init and
        ' before form.Init. The form therefore receives the document that is active when this
        ' command runs, whatever Init left in that field.
        Decorate.m_activeDoc = commandData.Application.ActiveUIDocument.Document
        form.Init(Decorate.m_activeDoc, Decorate.wmClassid)
        form.Button4.Visible = True
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Opens the form for Decorate.lczsClassid without a licence check and hides Button2 before the
''' form is shown.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateLCZS
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.lczsClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.lczsClassid)
        form.Button2.Visible = False
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Same button layout as DecorateLCZS, differing only in the class id, Decorate.lbwClassid.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateLBW
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.lbwClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.lbwClassid)
        form.Button2.Visible = False
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Opens BaoWenForm instead of DecorateForm. Decorate.bwClassid is passed to Decorate.Init only.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateQBW
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.bwClassid) Then
            Return Result.Succeeded
        End If
        Dim form As BaoWenForm = New BaoWenForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        ' BaoWenForm.Init receives 0 as its second argument instead of a class id, while still
        ' taking the shared Decorate.m_activeDoc.
        form.Init(Decorate.m_activeDoc, 0)

        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Opens the form for Decorate.wqfsClassid without a licence check and makes Button3 visible,
''' leaving Button2 as form.Init sets it.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateWQFS
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.wqfsClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.wqfsClassid)
        form.Button3.Visible = True
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateJZMJ
    Implements IExternalCommand
    ''' <summary>
    ''' Holds the UIApplication from the latest Execute call on this instance. It is assigned before
    ''' Decorate.Init, so it is set even when Init returns False or IsFromOpen stops the command.
    ''' </summary>
    Public m_app As UIApplication = Nothing
    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_app = commandData.Application
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.jzmjClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.jzmjClassid)
        ' Hides Button2 and shows Button3, the same layout DecorateJSJ uses.
        form.Button2.Visible = False
        form.Button3.Visible = True
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function


End Class
''' <summary>
''' Opens the form for Decorate.jsjClassid without a licence check, using the layout with Button2
''' hidden and Button3 shown.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateJSJ
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.jsjClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.jsjClassid)
        form.Button2.Visible = False
        form.Button3.Visible = True
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
''' <summary>
''' Opens the form for Decorate.dtjbClassid with no licence check and no button changes after
''' form.Init.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateDTJB
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.dtjbClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.dtjbClassid)

        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class


''' <summary>
''' Opens the form for Decorate.wmqjClassid. It shows Button4 as DecorateWM does and also gives it a
''' select-roof placement caption.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DecorateWMQJ
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                                      ByRef message As String,
                                      ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.wmqjClassid) Then
            Return Result.Succeeded
        End If
        Dim form As DecorateForm = New DecorateForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        PubModule.m_Handler.m_Form = form
        form.Init(Decorate.m_activeDoc, Decorate.wmqjClassid)
        form.Button4.Visible = True
        form.Button4.Text = "选屋面布置"
        Dim revitProcess As Process = Process.GetCurrentProcess()
        Dim handle As IntPtr = revitProcess.MainWindowHandle
        form.Show(Control.FromHandle(handle))
        Return Result.Succeeded
    End Function

End Class
