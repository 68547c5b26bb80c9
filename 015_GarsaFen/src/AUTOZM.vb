' Places brick-mould walls on base elements as a Revit external event. Execute first gets a wall
' type whose thickness comes from ZmForm.ComboBox1 and stores it in ZmForm.m_Type. It then
' collects bases, either by interactive picking or from the selected node names, and passes each
' base with that type to BaseDraw.NewZM_ForBase. Problems gathered in LogList along the way are
' shown afterwards in a MisplacementForm tree.
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports Autodesk.Revit.DB
Imports System.Collections.Generic
Imports RevitLibIxreVik.RevitDBOClass
Imports CadLib
Imports GraphicsMathLib
Imports System.Linq

Public Class AutoZM
    Implements IExternalEventHandler
    Public ZmForm As BaseZMForm
    Public m_activeDoc As Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
        m_activeDoc = app.ActiveUIDocument.Document
        m_app = app.Application

        ZmForm.m_Type = NewTypeForWith(m_activeDoc)
        If ZmForm.m_Type Is Nothing Then
            MsgBox("类型创建失败", , "异常")
            Return
        End If
        Dim LogList As New List(Of CheckResult)
        Dim Bases = New List(Of Element)
        If ZmForm.m_bPickObject Then
            ' The form is minimized while picking so the user can click in the Revit view, then
            ' restored.
            ZmForm.WindowState = FormWindowState.Minimized
            Bases = BaseDraw.GetPickBases2(app, m_activeDoc, ZmForm.m_selectNodeNames, "砖模", LogList)
            ZmForm.WindowState = FormWindowState.Normal
        Else
            Bases = BaseDraw.GetBases2(m_activeDoc, ZmForm.m_selectNodeNames, "")
        End If
        ' When no base is found, any entries the picking step logged are still shown before
        ' leaving.
        If Bases Is Nothing OrElse Bases.Count = 0 Then
            If LogList.Count <> 0 Then
                Dim Form = New MisplacementForm
                Form.InitTreeView(app.ActiveUIDocument, LogList)
                Form.Show(Control.FromHandle(Process.GetCurrentProcess.MainWindowHandle))
            End If
            Exit Sub
        End If
        Dim pickedLs = New List(Of Element)
        For Each RbElement As Element In Bases
            BaseDraw.NewZM_ForBase(m_app, m_activeDoc, RbElement, ZmForm.m_Type, "砖模", LogList)
        Next
        If LogList.Count <> 0 Then
            Dim Form = New MisplacementForm
            Form.InitTreeView(app.ActiveUIDocument, LogList)
            Form.Show(Control.FromHandle(Process.GetCurrentProcess.MainWindowHandle))
        End If
    End Sub
    Private Function NewTypeForWith(doc As Document) As WallType
        Dim gyType As WallType = Nothing
        Dim pkWallTpB As WallType = Nothing
        ' ComboBox1 holds a thickness in millimetres, and dividing by 304.8 gives Revit's internal
        ' feet: "240" gives about 0.787 ft and the type name "ZM-240".
        Dim dbWidth As Double = CInt(ZmForm.ComboBox1.Text) / 304.8
        Dim TypeName As String = "ZM-" + ZmForm.ComboBox1.Text
        ' The transaction is committed in Finally whatever happens inside it. If NewWallType
        ' throws, Nothing is returned and Execute reports failure.
        Dim NewTypeTran As New Transaction(m_activeDoc, "New WallType")
        NewTypeTran.Start()
        Try
            If pkWallTpB Is Nothing Then
                pkWallTpB = GeometryClass.NewWallType(m_activeDoc, TypeName, dbWidth, False)
                If pkWallTpB IsNot Nothing Then
                    Dim pEntity As Autodesk.Revit.DB.ExtensibleStorage.Entity = Nothing
                    pEntity = GetPropertyEntity(pkWallTpB)
                    ' The property entity is added only when the type has none yet, so a type that
                    ' already carries one keeps it.
                    If pEntity Is Nothing Then
                        AddProperty(pkWallTpB, GetEntity("砖模", doc, Nothing, ""))
                    End If
                End If
            End If
        Catch ex As Exception
        Finally
            NewTypeTran.Commit()
        End Try
        Return pkWallTpB
    End Function
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "zm"
    End Function
End Class
