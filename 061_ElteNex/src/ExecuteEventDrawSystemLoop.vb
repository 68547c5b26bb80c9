' When ElecId is set, this external event handler looks up a conduit, pipe or duct type named
' NewSystemName, chosen by ProjSystemName and PipeTypeName. It fills the properties of the
' configured ParamType named PipeTypeName from SystemLoopDic and reapplies them to that type
' inside one transaction. Afterwards it asks Revit to start placing an instance of that type.
' Along the way it refills the shared ExecuteAddPropertyHandler.SystemLoopPropertyDic and sets
' IsDrawSystemLoop, so that handler can see the values chosen here.
Imports System.Reflection.Emit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports AZCommInit
Imports PeltaTia
Imports RaldaZa.Az3D.Base

Public Class ExecuteEventDrawSystemLoop
    Implements IExternalEventHandler
    Public Property ElecId As Integer = 0
    Public Property PipeTypeName As String = ""
    Public Property ProjSystemName As String = ""
    Public Property NewSystemName As String = ""
    Public Property SystemLoopDic As Dictionary(Of String, String)
    Private Shared m_CurrentFrm As SpecialtySystemDrawFrm

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc = app.ActiveUIDocument.Document
        Dim uiDoc = app.ActiveUIDocument
        ' A zero ElecId means no request is pending, so the handler leaves before opening any
        ' transaction.
        If ElecId = 0 Then Exit Sub
        Dim elecPipeline As ElementType = Nothing
        Dim strElecComment As String = ""
        Dim sysName As String = ""
        Using trans As New Transaction(doc, "创建系统回路线")
            trans.Start()
            ' Every branch builds the same "ElemId" string from ElecId and differs only in which
            ' type lookup is used.
            Select Case Me.ProjSystemName
                Case "照明"

                    strElecComment = String.Format("ElemId{0}", ElecId)
                    elecPipeline = FamilyClass.GetConduitTypeElementType(doc, Me.NewSystemName)
                Case "给排水"

                    strElecComment = String.Format("ElemId{0}", ElecId)
                    elecPipeline = FamilyClass.GetPipeTypeElementType(doc, Me.NewSystemName)
                Case "暖通"
                    strElecComment = String.Format("ElemId{0}", ElecId)
                    ' Only in this branch does PipeTypeName choose between a duct type and a pipe
                    ' type.
                    If PipeTypeName = "风管" Then
                        elecPipeline = FamilyClass.GetDuctTypeElementType(doc, Me.NewSystemName)
                    Else
                        elecPipeline = FamilyClass.GetPipeTypeElementType(doc, Me.NewSystemName)
                    End If
            End Select
            Dim pt As ParamType = CommInit.AzXmlConfig3D().CptTypeModel.ParamTypeList.FirstOrDefault(Function(u) u.Name = Me.PipeTypeName)
            ' The existing shared dictionary is cleared rather than replaced, so any holder of the
            ' same instance sees the new contents.
            If ExecuteAddPropertyHandler.SystemLoopPropertyDic Is Nothing Then
                ExecuteAddPropertyHandler.SystemLoopPropertyDic = New Dictionary(Of String, String)()
            Else
                ExecuteAddPropertyHandler.SystemLoopPropertyDic.Clear()
            End If

            ExecuteAddPropertyHandler.IsDrawSystemLoop = True
            Dim sysModfiy = {ConfigCore.Sys_Group_Name, ConfigCore.Sys_SpecialtyCode, ConfigCore.Sys_SpecialtySystemName, "系统名称", "参照楼层", "连接系统组", "预留孔大小", "高程基准标高"}
            Dim PropertyHides = {"是否开启编辑功能", "计算项", "编辑计算式", "是否包含重力"}
            ' Properties listed in PropertyHides are blanked. Properties found in SystemLoopDic
            ' take its value, except the specialty system name, which takes the "ElemId" string
            ' (ElecId 1234 gives "ElemId1234"). Names also in sysModfiy are copied to the shared
            ' dictionary, where Add throws if a name appears twice.
            For Each pro In pt.ParamPropertyList
                If PropertyHides.Contains(pro.Name) Then pro.Value = String.Empty
                If SystemLoopDic.ContainsKey(pro.Name) Then
                    If pro.Name = ConfigCore.Sys_SpecialtySystemName Then
                        pro.Value = strElecComment
                    Else
                        pro.Value = SystemLoopDic(pro.Name)
                    End If
                    If sysModfiy.Contains(pro.Name) Then
                        ExecuteAddPropertyHandler.SystemLoopPropertyDic.Add(pro.Name, pro.Value)
                    End If
                End If
            Next
            CommInit.PropertyOperate.AgainAddProperty(elecPipeline, pt)
            trans.Commit()
        End Using
        ' Resetting ElecId means a second raise with no new id stops at the zero check.
        ElecId = 0
        Try
            ' The placement request is posted only after the transaction has committed. When no
            ' type was found, a message is shown instead.
            If elecPipeline IsNot Nothing Then
                uiDoc.PostRequestForElementTypePlacement(elecPipeline)
            Else
                MsgBox("风管系统组下不存在该系统名称" & vbCrLf & "请先添加风管系统名称后再进行设置", vbOKOnly)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly)
        End Try
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "系统回路设置"
    End Function
End Class
