' A Revit external command that opens the custom rebar tool panel for a single structural element.
' Execute first runs GJCheckDog and checks that no panel is already open. It then takes the
' element from the current selection, or from SingleSelection, and runs IsGJElement,
' ElementVerification and IsValidHost in that order, stopping with a message at the first failure.
' An element that passes becomes a CInstance through the shared calculation document, and its
' CalCustom is handed to a CustomToolDocument that is then shown. The doc and ele fields carry
' state between the methods, so SingleSelection and Copy3DView need Execute to have set doc first.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.[Structure]
Imports Autodesk.Revit.UI
Imports MxDrawFunction
Imports NewUserControlProject
Imports RebarFunc
Imports RebarFunc.DB
Imports RevitCXConversionLib
Imports RevitLib


<Transaction(TransactionMode.Manual),
Regeneration(RegenerationOption.Manual),
Journaling(JournalingMode.UsingCommandData)>
Public Class RebarToolCmd
    Implements IExternalCommand
    ''' <summary>
    ''' doc is set by Execute and read by SingleSelection and Copy3DView; ele receives the element
    ''' chosen for rebar editing.
    ''' </summary>
    Public doc As Document = Nothing
    Public app As Application = Nothing
    Public ele As Element = Nothing
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' When this check returns False, the command fails before it touches the document.
        If LockClass.WELSAVIOLockClass.GJCheckDog() = False Then
            Return Result.Failed
        End If
        ' Only one panel may exist at a time; a second launch just reports this and returns
        ' Succeeded.
        If CustomToolMainForm.IsShow Then
            MsgBox("工具面板已存在，请勿重复打开。", MsgBoxStyle.Information, "提示")
            Return Result.Succeeded
        End If
        doc = commandData.Application.ActiveUIDocument.Document
        app = commandData.Application.Application
        ' The selected ids are resolved to elements so that their count can decide the path below.
        Dim selElems As New ElementSet
        If commandData.Application.ActiveUIDocument.Selection IsNot Nothing Then
            For Each objId In commandData.Application.ActiveUIDocument.Selection.GetElementIds
                selElems.Insert(commandData.Application.ActiveUIDocument.Document.GetElement(objId))
            Next
        End If


        ' With nothing selected the user picks an element; with more than one, a notice is shown
        ' and the user picks again; with exactly one, the loop assigns it to ele.
        If selElems Is Nothing OrElse selElems.Size = 0 Then
            '单一选择
            SingleSelection(commandData)
        Else
            If selElems.Size > 1 Then
                MsgBox("仅需要选择一个设备。", MsgBoxStyle.Information, "提示")
                SingleSelection(commandData)
            Else
                For Each selElem As Element In selElems
                    ele = selElem
                Next
            End If
        End If


        ' ele stays Nothing when the pick in SingleSelection is cancelled.
        If ele Is Nothing Then Return Result.Failed
        If Not FilterElementClass.IsGJElement(ele) Then
            MsgBox("请选择正确的构件。", MsgBoxStyle.Information, "提示")
            Return Result.Failed
        End If
        Dim ErrorNum As Integer = 0
        '检测构件是否有标高
        If Not ElementVerification(doc, ele, ErrorNum) Then
            Select Case ErrorNum
                Case 1
                    MsgBox("不支持编辑模型组中的构件。", MsgBoxStyle.Information, "提示")
                Case 2
                    PromptWindow.ComponentTip(doc, "请检查构件是否设置标点")
                Case 3
                    PromptWindow.FloorTips(doc, "构件未规划到具体的平法楼层中，请规划楼层后再次进行配筋。")
            End Select
            Return Result.Succeeded

        End If

        If Not RebarHostData.IsValidHost(ele) Then
            MsgBox("选中构件不是常规承重构件，请确定构件类型后再执行配筋。", MsgBoxStyle.Information, "提示")
            Return Result.Failed
        End If
        Dim curDoc As Document = doc

        Dim iMainFormHwnd = Process.GetCurrentProcess.MainWindowHandle

        ' The element's integer id is passed to the shared calculation document to build the
        ' calculation instance.
        Dim CInst As CInstance = CType(RebarEngine.PubModule.CalDoc, CalculateDocument).CreateCInstance(ele.Id.IntegerValue, False)
        Dim cCal As RebarEngine.Calculate.CalCustom = CInst.GetCalCustom()
        ' When the element has this built-in parameter, its value string becomes the CalCustom's
        ' FamilyTypeName before the tool document is initialised.
        If Not CInst.Elem.Parameter(CType(-1140362, BuiltInParameter)) Is Nothing Then '建模套图名称设置
            Dim typeName = CInst.Elem.Parameter(CType(-1140362, BuiltInParameter)).AsValueString
            cCal.FamilyTypeName = typeName
        End If

        Dim ToolDoc = New CustomToolDocument()
        ToolDoc.commandData = commandData
        ' InitAllData must succeed before Show; if it fails, its error text is shown and the
        ' command still returns Succeeded.
        If ToolDoc.InitAllData(cCal) = False Then
            '提示信息
            MsgBox(ToolDoc.GetErrorMsg, MsgBoxStyle.Information, "提示")
            Return Result.Succeeded
        End If

        ToolDoc.Show(RaldaZa.MxBase.Win32WindowIntPtr.CreateCurrentProcess)

        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Returns True only for a non-Group element that has a floor level, found directly or through
    ''' a FamilyInstance host, with a non-empty gradeName property and a non-empty 标点 value;
    ''' otherwise ErrorStyle is set to 1, 3 or 2.
    ''' </summary>
    Public Shared Function ElementVerification(doc As Document, ele As Element, Optional ByRef ErrorStyle As Integer = 0) As Boolean
        If TypeOf ele Is Group Then
            ErrorStyle = 1
            Return False
        End If
        Dim gradeName As String
        Dim BanBendingJoint As String
        Dim fh As Element = RevitFloorClass.GetElemFloorLevel(doc, ele)


        ' An element with no named floor level falls back, when it is a hosted FamilyInstance, to
        ' its host's level; sucess = False means that fallback found one, and checking continues
        ' with the host's level.
        If fh Is Nothing OrElse fh.Name.ToString.Length <= 0 Then
            Dim sucess As Boolean = True
            If TypeOf ele Is FamilyInstance AndAlso DirectCast(ele, FamilyInstance).Host IsNot Nothing Then
                fh = RevitFloorClass.GetElemFloorLevel(doc, DirectCast(ele, FamilyInstance).Host)
                If fh IsNot Nothing AndAlso fh.Name.ToString.Length > 0 Then sucess = False
            End If
            If sucess Then
                ErrorStyle = 3
                Return False
            End If

        End If

        ' NameOf(gradeName) passes the literal text "gradeName" as the property name.
        gradeName = RevitDBOClass.GetPropertyValue(fh, NameOf(gradeName), PubModule.m_doc)
        If gradeName = "" Then
            ErrorStyle = 3
            Return False
        End If

        BanBendingJoint = RevitDBOClass.GetProperValue(ele, doc, "标点")
        If BanBendingJoint Is Nothing OrElse BanBendingJoint.Length <= 0 Then
            ErrorStyle = 2
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Prompts the user to pick one element; if the pick is cancelled or fails, ele is left
    ''' unchanged.
    ''' </summary>
    Public Sub SingleSelection(commandData As ExternalCommandData)
        Dim objRef As Reference = Nothing
        Try
            objRef = commandData.Application.ActiveUIDocument.Selection.PickObject(Autodesk.Revit.UI.Selection.ObjectType.Element, "选择要生成钢筋的构件")
        Catch ex As Exception

        End Try
        If objRef Is Nothing Then Return
        ele = doc.GetElement(objRef.ElementId)
    End Sub

    ''' <summary>
    ''' 获取视图并设置视图属性
    ''' </summary>
    Public Sub Copy3DView(ByRef v3d As View3D)
        ' An existing 3D view named 钢筋三维 is returned through v3d; only when none exists is the
        ' incoming v3d duplicated, so it must then refer to a View3D.
        Dim col As New FilteredElementCollector(doc)
        Dim views As IList(Of Element) = col.OfClass(GetType(View3D)).ToElements()
        '查找名称为"钢筋三维"的3D视图
        '如果有就返回该3D视图
        For Each view As Element In views
            If view.Name = "钢筋三维" Then
                v3d = CType(view, View3D)
                Exit Sub
            End If
        Next
        '没有就创建
        Dim tr As New Transaction(doc, "钢筋三维")
        tr.Start()
        Try
            Dim ElementId = v3d.Duplicate(ViewDuplicateOption.Duplicate)
            v3d = CType(doc.GetElement(ElementId), View3D)
            v3d.Parameter(CType(-1005113, BuiltInParameter)).Set(0)
            v3d.Name = "钢筋三维"
        Catch ex As Exception
            MessageBox.Show(ex.Message + "复制三维视图失败")
        Finally
            tr.Commit()
        End Try
    End Sub


End Class
