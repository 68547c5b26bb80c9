' Sets the "强度" value on a group of elements as one Revit command. Execute uses the preselection
' or, when that is empty, lets the user pick several elements. It then asks ChangeTQDFrm for the
' new value and writes it, in a single transaction, to each element that haveTQD accepts. haveTQD
' looks in the element's extensible storage for a string dictionary containing a "强度" key. A
' closing message reports how many elements were changed and how many were not.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes

Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows

Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitVersionClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class ChangeTQD
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim str_QD() As String = {"框架柱", "墙柱", "砼内墙", "砼外墙", "框架梁", "次梁", "独立梁", "连梁", "暗梁",
                                    "楼梯梁",
                                  "现浇板", "楼梯", "梯段", "地沟", "散水", "台阶", "挑檐天沟", "腰线", "坡道",
                                    "设备基础", "垫层", "基础梁"}
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim elems = GetSelectElems(commandData.Application.ActiveUIDocument)
        Dim num As Integer = elems.Count

        Dim et As Element
        ' ischosee stays True only when nothing was preselected. It later decides whether elems or
        ' refs are walked.
        Dim ischosee As Boolean = True
        Dim b = True
        Dim refs As IList(Of Reference) = Nothing
        If num <> 0 Then
            ischosee = False
        Else
            ' PickObjects throws on cancel, which ends the command. An empty pick asks whether to
            ' keep selecting, and answering No also returns Succeeded.
            While b
                Try
                    refs = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New TJSelectFilter(), "选择构件")
                Catch ex As Exception
                    Return Result.Succeeded
                End Try
                If IsNothing(refs) OrElse refs.Count = 0 Then
                    Dim ss As MsgBoxResult = MsgBox("当前选择构件个数为0，是否继续选择构件。", MsgBoxStyle.YesNo, "请选择")
                    If ss = MsgBoxResult.No Then
                        b = False
                        Return Result.Succeeded
                    End If
                Else
                    b = False
                End If
            End While
            num = refs.Count
        End If


        ' On OK this is replaced by fm.selectTQD, and on any other result the command returns, so
        ' this initial value is never written to an element.
        Dim str_TQD As String = "C25"

        Using fm As New ChangeTQDFrm
            fm.init(num)
            fm.ShowDialog()
            If fm.DialogResult = Forms.DialogResult.OK Then
                str_TQD = fm.selectTQD
            Else
                '点击取消按钮
                Return Result.Succeeded
            End If
        End Using

        Dim c = 0
        Dim ts As New Transaction(m_activeDoc, "ChangeTQDLevel")
        ts.Start()
        ' Choosing "随工程设置" stores that text as "强度" and sets "强度随工程" to "是". Any other choice is
        ' stored with "否".
        If str_TQD = "随工程设置" Then
            If ischosee = False Then
                For Each ee1 In elems
                    et = m_activeDoc.GetElement(ee1.Id)
                    If et Is Nothing Then

                        Continue For
                    End If
                    If haveTQD(et) = False Then Continue For
                    ' SetPropertyValue runs inside the transaction started above, and all writes
                    ' are committed together after the loops.
                    RevitDBOClass.SetPropertyValue(et, "强度", str_TQD, m_activeDoc)
                    RevitDBOClass.SetPropertyValue(et, "强度随工程", "是", m_activeDoc)
                    ' c counts only the elements actually written, which feeds the changed and
                    ' unchanged figures below.
                    c += 1
                Next
            Else
                For Each ref In refs
                    et = m_activeDoc.GetElement(ref.ElementId)
                    If et Is Nothing Then Continue For
                    If haveTQD(et) = False Then Continue For
                    RevitDBOClass.SetPropertyValue(et, "强度", str_TQD, m_activeDoc)
                    RevitDBOClass.SetPropertyValue(et, "强度随工程", "是", m_activeDoc)
                    c += 1
                Next
            End If
        Else

            If ischosee = False Then
                For Each ee1 In elems
                    et = m_activeDoc.GetElement(ee1.Id)
                    If haveTQD(et) = False Then Continue For
                    RevitDBOClass.SetPropertyValue(et, "强度", str_TQD, m_activeDoc)
                    RevitDBOClass.SetPropertyValue(et, "强度随工程", "否", m_activeDoc)
                    c += 1
                Next
            Else
                For Each ref In refs
                    et = m_activeDoc.GetElement(ref.ElementId)
                    If haveTQD(et) = False Then Continue For
                    RevitDBOClass.SetPropertyValue(et, "强度", str_TQD, m_activeDoc)
                    RevitDBOClass.SetPropertyValue(et, "强度随工程", "否", m_activeDoc)
                    c += 1
                Next
            End If
        End If

        ts.Commit()
        ' The unchanged count is num minus c. For example, with 5 elements selected and 3 holding
        ' a "强度" key, the message shows 3 changed and 2 unchanged.
        MsgBox("成功修改个数：" & c.ToString & vbCrLf &
               "未修改个数：" & (num - c).ToString & vbCrLf &
               "支持工程设置结构说明所列全部构件类型（除砖基础）修改砼强度，请核实构件类型后重新修改。" & vbCrLf &
               "说明： 构件类型和修改后的砼强度等级可用【属性查看】进行查看，可用【构件分类】或【选图分类】进行查改。" _
               , MsgBoxStyle.OkOnly, "提示")
        Return Result.Succeeded
    End Function


    ''' <summary>
    ''' Returns True only when the element carries extensible storage whose "数据集合" dictionary has a
    ''' "强度" key. An element with no schema GUIDs returns False at once.
    ''' </summary>
    Private Function haveTQD(elem As Element) As Boolean

        If elem.GetEntitySchemaGuids.Count > 0 Then
            ' GetCXEntitySG selects one GUID from the element's schemas. When it equals
            ' RevitDBOClass.m_DfGuid, the element counts as having no strength data.
            Dim EntitySchemaGuid As Guid = RevitDBOClass.GetCXEntitySG(elem.GetEntitySchemaGuids)
            If EntitySchemaGuid.Equals(RevitDBOClass.m_DfGuid) Then
                Return False
            End If
            Dim entitySchema As Schema = Schema.Lookup(EntitySchemaGuid)
            Dim elemEntity As Entity = elem.GetEntity(entitySchema)
            ' A missing entity or schema for that GUID means there is nothing to read, so the
            ' element is rejected.
            If elemEntity Is Nothing OrElse elemEntity.Schema Is Nothing Then
                Return False
            End If

            Dim dataField As Field = entitySchema.GetField("数据集合")
            If dataField Is Nothing Then
                Return False
            End If
            ' The field holds a string-to-string map. Only whether the "强度" key is present
            ' matters, not its stored value.
            Dim dic As IDictionary(Of String, String) = elemEntity.Get(Of IDictionary(Of String, String))(dataField)
            If dic.ContainsKey("强度") Then
                Return True
            End If
        Else
            Return False
        End If

        Return False
    End Function


End Class
