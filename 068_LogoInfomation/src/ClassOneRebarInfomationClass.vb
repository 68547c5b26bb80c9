' Defines the Revit external commands behind the rebar cutting-list and tagging buttons. Every
' command except LogoFloorClass first checks WELSAVIOLockClass.GJCheckDog and stops when it is
' False. Three commands open a cutting-list window (RebarTable or rebartablej) as a modeless form.
' Those forms get the document, UI document and command data through public fields, and a static
' IsOpen reference keeps each form to one instance. The tagging commands build a list of
' BuiltInCategory values as Integers and a Chinese type label, then hand both to BasePublicClass
' or PublicClass helpers. The floor and "other" commands instead select elements, read a view
' configuration, and call PublicClass.CreateIntag themselves.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports BaseControlLib.Progress
Imports Func
Imports LockClass
Imports RevitLib
'''<summary>
'''打开钢筋下料表
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class LogoRebarInfomationPClass1
    Implements IExternalCommand
    ''' <summary>
    ''' Opens the full cutting list: an open RebarTable is restored, otherwise a new one is filled
    ''' with the Revit context and shown modelessly while a marquee progress indicator is displayed.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' When the lock check is False the command returns -1, which Revit reads as Result.Failed,
        ' and nothing is opened; every command here except LogoFloorClass starts with this gate.
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        ' IsOpen holds the form that is already shown; restoring its WindowState and returning
        ' avoids a second table, so repeated clicks only bring back a minimized window.
        If RebarTable.IsOpen IsNot Nothing Then
            RebarTable.IsOpen.WindowState = FormWindowState.Normal
            Return Result.Succeeded
        End If
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument

        ' The form gets its Revit context through public fields, which are all assigned here
        ' before Show is called.
        Dim frmm As New RebarTable()
        frmm.doc = doc
        frmm.uidoc = uidoc
        frmm.commandData = commandData
        Dim t = New Transaction(doc, "EvenThing")
        ' The handle of Revit's main window is wrapped by Control.FromHandle and passed as the
        ' owner argument of Show.
        Dim ptr = Process.GetCurrentProcess().MainWindowHandle
        Try
            ' The marquee is started before Show and closed on both the success path and the Catch
            ' path, so an exception during Show does not leave it on screen.
            BaseControlLib.Progress.MarqueeProgress.Start()
            BaseControlLib.Progress.MarqueeProgress.SetTipInfo("正在进行操作，请稍等。")
            frmm.Show(Control.FromHandle(ptr))
            BaseControlLib.Progress.MarqueeProgress.close()
        Catch ex As Exception
            BaseControlLib.Progress.MarqueeProgress.close()
            ' The error box shows ex.Source, the name of the object or assembly that threw, rather
            ' than the exception message.
            MsgBox("打开下料表出错" & vbCrLf & ex.Source, , "提示")
        End Try
        Return Result.Succeeded
    End Function
End Class


'''<summary>
'''打开所选构件的钢筋下料表
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class LogoRebarInfomationPClass2
    Implements IExternalCommand
    ''' <summary>
    ''' Opens the rebartablej cutting list limited to the current selection, with rebar elements
    ''' themselves left out of the set it receives.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        ' rebartablej has its own IsOpen, separate from RebarTable's, so this window and the full
        ' table can be open at the same time.
        If rebartablej.IsOpen IsNot Nothing Then
            rebartablej.IsOpen.WindowState = FormWindowState.Normal
            Return Result.Succeeded
        End If

        '选择对象转换
        Dim selectedObjects As New HashSet(Of ElementId)
        ' Rebar elements are skipped and the HashSet drops repeated ids; for example, a selection
        ' of one column and two of its bars yields a set with only the column's id.
        For Each elemid In RevitVersionClass.GetSelectElemIds(commandData.Application.ActiveUIDocument)
            Dim elem = doc.GetElement(elemid)
            If TypeOf elem Is Rebar Then
                Continue For
            End If
            selectedObjects.Add(elemid)
        Next

        ' An empty set (nothing selected, or only rebar) shows a prompt and returns 1, which Revit
        ' reads as Result.Cancelled.
        If selectedObjects.Count = 0 Then
            MsgBox("请先选择构件", , "提示")
            Return 1
        End If
        Dim frmm As New rebartablej()
        frmm.doc = doc
        frmm.uidoc = uidoc
        ' The type label is always "柱" here, whatever categories the selected elements belong to.
        frmm.getTypeName = "柱"
        frmm.selectEleId = selectedObjects
        frmm.IsSelect = True
        frmm.commandData = commandData
        Dim t = New Transaction(doc, "EvenThing")
        Dim ptr = Process.GetCurrentProcess().MainWindowHandle
        Try
            frmm.Show(Control.FromHandle(ptr))
        Catch ex As Exception
            MsgBox("打开下料表出错", , "提示")
        End Try
        Return Result.Succeeded
    End Function
End Class


'''<summary>
'''打开区域下料表
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class LogoRebarInfomationSelectClass
    Implements IExternalCommand
    ''' <summary>
    ''' Opens RebarTable as a "region" table for the selected elements, with the type label and
    ''' level name taken from one selected element.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        If RebarTable.IsOpen IsNot Nothing Then
            RebarTable.IsOpen.WindowState = FormWindowState.Normal
            Return Result.Succeeded
        End If

        ' IsSelectOpen is a separate Boolean; when it is set the command returns Succeeded without
        ' restoring any window.
        If RebarTable.IsSelectOpen Then
            Return Result.Succeeded
        End If
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument

        '选择对象转换
        Dim selectedObjects As New HashSet(Of ElementId)
        ' Grids are excluded from the set so that selecting grid lines along with components does
        ' not affect the type or level lookup.
        For Each elemid In RevitVersionClass.GetSelectElemIds(commandData.Application.ActiveUIDocument)
            Dim elem = doc.GetElement(elemid)
            If TypeOf elem Is Grid Then
                Continue For
            End If
            selectedObjects.Add(elemid)
        Next
        If selectedObjects.Count = 0 Then
            MsgBox("请先选择构件", , "提示")
            Return 1
        End If
        Dim getTypeName As String = Nothing
        ' Only the first element the set yields decides the type label and level; if that element
        ' is a View the command ends with Succeeded and shows nothing.
        Dim elem1 = doc.GetElement(selectedObjects.First)
        If TypeOf elem1 Is View Then
            Return Result.Succeeded
        End If
        ' The category's integer id chooses the label; two ids both give "柱", and any id not
        ' listed gives "其它". For example, an element whose category id is -2000011 is labelled
        ' "墙".
        Select Case elem1.Category.Id.IntegerValue
            Case -2001330, -2001300
                getTypeName = "柱"
            Case -2000011
                getTypeName = "墙"
            Case -2001320
                getTypeName = "梁"
            Case -2000032
                getTypeName = "板"
            Case Else
                getTypeName = "其它"
        End Select
        ' The level name is looked up in order: the element's LevelId, then a "参照标高" parameter
        ' holding an element id, then a "标高" parameter. The first lookup that succeeds wins.
        Dim getLevelName As String = ""
        If doc.GetElement(elem1.LevelId) IsNot Nothing Then
            getLevelName = doc.GetElement(elem1.LevelId).Name
        ElseIf elem1.GetParameters("参照标高").Count <> 0 AndAlso doc.GetElement(elem1.GetParameters("参照标高").Item(0).AsElementId()) IsNot Nothing Then
            getLevelName = doc.GetElement(elem1.GetParameters("参照标高").Item(0).AsElementId()).Name
        ElseIf elem1.GetParameters("标高").Count <> 0 Then
            getLevelName = doc.GetElement(elem1.GetParameters("标高").Item(0).AsElementId()).Name
        End If
        ' With no level name found, the command returns -1 (Result.Failed) and the region table is
        ' not opened.
        If getLevelName = "" Then
            Return -1
        End If
        ' Unlike the full table, this instance gets the caption "区域下料表", IsSelect True, the
        ' filtered id set and the level name.
        Dim frmm As New RebarTable()
        frmm.doc = doc
        frmm.uidoc = uidoc
        frmm.commandData = commandData
        frmm.Text = "区域下料表"
        frmm.IsSelect = True
        frmm.selectEleId = selectedObjects
        frmm.getLevelName = getLevelName

        Dim ptr = Process.GetCurrentProcess().MainWindowHandle
        Try
            ' Collects every Rebar in the document and builds a list of distinct host ids;
            ' List.Contains makes this quadratic in the number of bars.
            Dim rebarList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).ToElements()
            Dim idList As List(Of ElementId) = New List(Of ElementId)
            For i As Integer = 0 To rebarList.Count - 1 Step 1
                Dim rebarElem As Rebar = CType(rebarList(i), Rebar)
                If Not (idList.Contains(rebarElem.GetHostId())) Then
                    idList.Add(rebarElem.GetHostId())
                End If

            Next
            frmm.Show(Control.FromHandle(ptr))
            ' The type label chosen above is set as the combo box selection after the form has
            ' been shown.
            frmm.ComboBoxClass.SelectedItem = getTypeName
        Catch ex As Exception
            MsgBox("打开下料表出错", , "提示")
        End Try
        Return Result.Succeeded
    End Function
End Class


'''<summary>
'''生成楼层标志
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class LogoFloorClass
    Implements IExternalCommand
    ''' <summary>
    ''' Has no lock check and simply hands the document and UI document to PublicClass.CreateLogo.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        PublicClass.CreateLogo(doc, commandData.Application.ActiveUIDocument)
        Return Result.Succeeded
    End Function
End Class

'''<summary>
'''打开标注绘制窗体
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class LogoDrawClass
    Implements IExternalCommand
    ''' <summary>
    ''' DrawTagFrm is shown with ShowDialog, so Execute returns only after the user closes it; the
    ''' form receives only the document.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document

        Dim frm As New DrawTagFrm()
        frm.doc = doc
        frm.ShowDialog()
        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''标注柱
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TagPoleClass
    Implements IExternalCommand
    ''' <summary>
    ''' Tags columns one at a time: structural and architectural column categories go to
    ''' BasePublicClass.PoleTag as Integers together with the label "柱".
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim bc As New List(Of Integer)()
        bc.Add(BuiltInCategory.OST_StructuralColumns)
        bc.Add(BuiltInCategory.OST_Columns) ''建筑柱处理
        BasePublicClass.PoleTag(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, bc, "柱")
        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''批量标注柱
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TagPoleBathClass
    Implements IExternalCommand
    ''' <summary>
    ''' The batch variant passes the same two column categories and label to
    ''' BasePublicClass.BathLogo instead of PoleTag.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim bc As New List(Of Integer)()
        bc.Add(BuiltInCategory.OST_StructuralColumns)
        bc.Add(BuiltInCategory.OST_Columns) ''建筑柱处理
        BasePublicClass.BathLogo(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, bc, "柱")
        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''标注墙
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TagWallClass
    Implements IExternalCommand
    ''' <summary>
    ''' Same pattern as column tagging, but with the wall category alone and the label "墙".
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim bc As New List(Of Integer)()
        bc.Add(BuiltInCategory.OST_Walls)
        BasePublicClass.PoleTag(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, bc, "墙")
        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''批量标注墙
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TagBathWallClass
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim bc As New List(Of Integer)()
        bc.Add(BuiltInCategory.OST_Walls)
        BasePublicClass.BathLogo(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, bc, "墙")
        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''标注梁
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TagBeamClass
    Implements IExternalCommand
    ''' <summary>
    ''' Beams are identified only by the structural framing category and labelled "梁".
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim bc As New List(Of Integer)()
        bc.Add(BuiltInCategory.OST_StructuralFraming)
        BasePublicClass.PoleTag(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, bc, "梁")
        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''批量标注梁
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TagBathBeamClass
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim bc As New List(Of Integer)()
        bc.Add(BuiltInCategory.OST_StructuralFraming)
        BasePublicClass.BathLogo(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, bc, "梁")
        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''标注板
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TagFloorClass
    Implements IExternalCommand
    ''' <summary>
    ''' Tags the selected floors directly instead of going through BasePublicClass: it selects,
    ''' reads the "板" view configuration, then calls CreateIntag.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim bc As New List(Of Integer)()
        bc.Add(BuiltInCategory.OST_Floors)
        Dim viewName As String = ""
        Dim defaultEl As Boolean = False
        Dim selectedObjects As List(Of ElementId) = PublicClass.GetSelectIdList(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, bc)
        ' A Nothing or empty selection ends the command with Succeeded, so cancelling the pick is
        ' not reported as an error.
        If selectedObjects Is Nothing OrElse selectedObjects.Count = 0 Then
            Return Result.Succeeded
        End If
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        PublicClass.GetViewConfigure(commandData.Application.ActiveUIDocument.Document, "板", viewName, defaultEl)
        ' viewName is passed to GetViewConfigure and checked afterwards; if it is still empty the
        ' command stops before any tag is created.
        If viewName = "" Then
            Return Result.Succeeded
        End If
        Dim lst As New List(Of Element)
        For Each elemId In selectedObjects
            lst.Add(doc.GetElement(elemId))
        Next
        ' CreateIntag receives the selected ids, the configured view name and defaultEl, plus an
        ' empty string and 0 as its last two arguments.
        PublicClass.CreateIntag(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, selectedObjects, viewName, defaultEl, "", 0)
        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''批量标注板
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TagBathFloorClass
    Implements IExternalCommand
    ''' <summary>
    ''' Batch floor tagging uses PublicClass.BathLogo, while the column, wall and beam batch
    ''' commands use BasePublicClass.BathLogo.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim bc As New List(Of Integer)()
        bc.Add(BuiltInCategory.OST_Floors)
        PublicClass.BathLogo(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, bc, "板")
        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''其它
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TagotherClass
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        ' Foundations, generic models and structural connections together form the "其它" group.
        Dim bc As New List(Of Integer)()
        bc.Add(BuiltInCategory.OST_StructuralFoundation)
        bc.Add(BuiltInCategory.OST_GenericModel)
        bc.Add(BuiltInCategory.OST_StructConnections)

        Dim viewName As String = ""
        Dim defaultEl As Boolean = False
        Dim selectedObjects As List(Of ElementId) = PublicClass.GetSelectIdList(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, bc)
        If selectedObjects Is Nothing OrElse selectedObjects.Count = 0 Then
            Return Result.Succeeded
        End If
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        PublicClass.GetViewConfigure(commandData.Application.ActiveUIDocument.Document, "其它", viewName, defaultEl)
        If viewName = "" Then
            Return Result.Succeeded
        End If
        Dim lst As New List(Of Element)
        For Each elemId In selectedObjects
            lst.Add(doc.GetElement(elemId))
        Next
        ' Only this command hands the element objects, not the ids, to GetRebarData together with
        ' the shared PublicClass.ThreeDViewData before tagging; the floor command has no such
        ' step.
        PublicClass.GetRebarData(lst, PublicClass.ThreeDViewData)
        PublicClass.CreateIntag(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, selectedObjects, viewName, defaultEl, "", 0)
        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''其它
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TagBathotherClass
    Implements IExternalCommand
    ''' <summary>
    ''' Batch tagging for the same three "其它" categories, delegated to PublicClass.BathLogo.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return -1
        End If
        Dim bc As New List(Of Integer)()
        bc.Add(BuiltInCategory.OST_StructuralFoundation)
        bc.Add(BuiltInCategory.OST_GenericModel)
        bc.Add(BuiltInCategory.OST_StructConnections)
        PublicClass.BathLogo(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, bc, "其它")
        Return Result.Succeeded
    End Function
End Class
