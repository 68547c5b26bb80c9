' Handles an external event that creates bedding layers under base elements chosen on DcForm.
' Execute first gets a floor type from NewTypeForWith, then collects bases either by interactive
' picking or from the node names selected on the form. It unjoins the bases' geometry in one
' transaction, then creates a layer for each base in a second transaction. Any CheckResult entries
' gathered along the way are shown in a MisplacementForm owned by the host's main window.
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.ApplicationServices
Imports LockClassGJ
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Public Class AutoDC
    Implements IExternalEventHandler
    Public m_activeDoc As Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    ''' <summary>
    ''' Must be assigned before the event is raised, because Execute reads its pick mode and node
    ''' selection and stores the created type in m_Type.
    ''' </summary>
    Public DcForm As BaseDCForm
    Public Sub Execute(ByVal app As UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        m_activeDoc = app.ActiveUIDocument.Document

        m_app = app.Application
        DcForm.m_Type = NewTypeForWith(m_activeDoc)
        If DcForm.m_Type Is Nothing Then
            MsgBox("类型创建失败", , "异常")
            Exit Sub
        End If
        Dim pickBases As List(Of Element)
        Dim results As New List(Of CheckResult)
        If (DcForm.m_bPickObject) Then
            ' The form is minimised during picking so it does not cover the view, then restored.
            DcForm.WindowState = FormWindowState.Minimized
            pickBases = BaseDraw.GetPickBases2(app, m_activeDoc, DcForm.m_selectNodeNames, "垫层", results)
            DcForm.WindowState = FormWindowState.Normal
        Else
            pickBases = BaseDraw.GetBases2(m_activeDoc, DcForm.m_selectNodeNames, "垫层")
        End If
        ' With no bases the run stops, but results gathered while picking are still shown.
        If pickBases Is Nothing OrElse pickBases.Count = 0 Then
            If results.Count <> 0 Then

                Dim FormMisplacement = New MisplacementForm
                FormMisplacement.InitTreeView(app.ActiveUIDocument, results)

                Dim hwnd As New System.IntPtr

                hwnd = Process.GetCurrentProcess.MainWindowHandle
                FormMisplacement.Show(System.Windows.Forms.Control.FromHandle(hwnd))
                Exit Sub
            Else
                Exit Sub
            End If
        End If

        Dim commands As List(Of Element) = New List(Of Element)
        Dim LineBaseType As FloorType = DcForm.m_Type
        Dim types As List(Of String) = New List(Of String)
        Dim sourceBasr As ExtensibleStorage.Entity = Nothing
        ' The entity is read once from the type and passed to every creation call.
        sourceBasr = RevitDBOClass.GetPropertyEntity(LineBaseType)
        Dim fp As New FormProgress
        fp.StartProgress("开始布置，请稍等...")
        Dim ss = pickBases.Count
        Dim si = 0
        ' Unjoining is committed on its own, so a rollback of the creation step does not undo it.
        Dim tUnjoin = New Transaction(m_activeDoc, "unjoin")
        tUnjoin.Start()
        For Each item In pickBases
            If (Not item.IsValidObject) Then
                Continue For
            End If
            Try
                Call RevitVersionClass.UnjoinGeometry(doc, item, False)
            Catch ex As Exception
            End Try
        Next
        tUnjoin.Commit()
        Dim tCreatedc = New Transaction(m_activeDoc, "CreateDc")
        Try
            tCreatedc.Start()
            For Each item In pickBases
                ' Percent is (si+1)/ss*100; with 4 bases the steps are 25, 50, 75 and 100.
                fp.SetProgressCPT("正在布置:构件ID:" + item.Id.IntegerValue.ToString + "构件名称:" + item.Name, (si + 1) / ss * 100)
                si = 1 + si
                commands = BaseDraw.NewDC_ForBase(m_app, m_activeDoc, item, LineBaseType, sourceBasr, "垫层", results)
            Next
            tCreatedc.Commit()
        Catch ex As Exception
            ' One failing base rolls back the layers for all bases in this run.
            tCreatedc.RollBack()
            MsgBox(ex.Message, , "异常")
        End Try
        If fp IsNot Nothing Then
            fp.EndProgress()
        End If
        If results.Count <> 0 Then

            Dim FormMisplacement = New MisplacementForm
            FormMisplacement.InitTreeView(app.ActiveUIDocument, results)

            Dim hwnd As New IntPtr

            hwnd = Process.GetCurrentProcess.MainWindowHandle
            FormMisplacement.Show(System.Windows.Forms.Control.FromHandle(hwnd))
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Creates or obtains the floor type whose thickness and name come from BaseDCForm's width, and
    ''' tags it with the "垫层" property entity if it has none yet.
    ''' </summary>
    Private Function NewTypeForWith(ByVal doc As Document) As FloorType

        Dim newStrucType As FloorType = Nothing
        Dim neewtype1 As FloorType = Nothing
        ' Converts millimetres to Revit's internal feet; a width of 100 gives about 0.328 ft and
        ' the name "DC-100".
        Dim widthtoF As Double = BaseDCForm.m_Width / 304.8

        Dim nametoPre As String = "DC-" & BaseDCForm.m_Width
        Dim ts As New Transaction(m_activeDoc, "New FloorType")
        ts.Start()
        Try
            If neewtype1 Is Nothing Then
                neewtype1 = GeometryClass.NewFloorType(m_activeDoc, widthtoF, nametoPre, False)
                If neewtype1 IsNot Nothing Then
                    Dim eee As ExtensibleStorage.Entity = Nothing
                    eee = RevitDBOClass.GetPropertyEntity(neewtype1)
                    ' Only a type without an entity gets the property and its "伸出宽度" value, taken
                    ' from m_OutL as text.
                    If eee Is Nothing Then
                        RevitDBOClass.AddProperty(neewtype1, RevitDBOClass.GetEntity("垫层", doc))
                        RevitDBOClass.SetPropertyValue(neewtype1, "伸出宽度", CStr(BaseDCForm.m_OutL), doc)
                    End If
                End If
            End If

        Catch ex As Exception

        Finally
            ' The transaction is committed even when creation threw, so the method returns
            ' whatever type was obtained before the exception, possibly Nothing.
            ts.Commit()

        End Try
        newStrucType = neewtype1
        Return newStrucType
    End Function

    ''' <summary>
    ''' Names this handler to Revit when the external event runs.
    ''' </summary>
    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "dc"
    End Function

End Class
