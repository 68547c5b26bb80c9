' Two Revit external event handlers that each run one transaction to write circuit-related
' parameters on model elements. The clear handler finds the specialty named by the "专业" entry of
' SystemLoopDic and collects its elements for each configured parameter type in that specialty's
' classification list. It then blanks "回路编号" and "备注" on all of those elements, or only on the
' ones whose "备注" equals ElecId. The set handler walks the selected PipeSystemModel entries,
' builds a parameter dictionary for each one, and writes it to each element whose "备注" names one
' of the specialty's component types, then reports the counts. Callers fill the properties before
' raising the event, because Execute reads them when Revit invokes it.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports RaldaZa.Az3D.Base
Imports RaldaZa.AzBase3D

Public Class ExecuteEventClearSystemLoop
    Implements IExternalEventHandler
    ''' <summary>
    ''' 管道实体ID
    ''' </summary>
    ''' <returns></returns>
    Public Property ElecId As Integer = 0

    ''' <summary>
    ''' 管道类型名称
    ''' </summary>
    ''' <returns></returns>
    Public Property PipeTypeName As String = ""

    ''' <summary>
    ''' 项目系统名称（回路名称）
    ''' </summary>
    ''' <returns></returns>
    Public Property ProjSystemName As String = ""

    ''' <summary>
    ''' 新的系统名称（回路名称）
    ''' </summary>
    ''' <returns></returns>
    Public Property NewSystemName As String = ""

    ''' <summary>
    ''' 管道编号
    ''' </summary>
    ''' <returns></returns>
    Public Property SystemLoopDic As Dictionary(Of String, String)

    ''' <summary>
    ''' 是否清除专业系统
    ''' </summary>
    ''' <returns></returns>
    Public Property IsClearSpec As Boolean = False

    '窗体对象，主要用于事件完毕后，关闭窗体
    Private Shared m_CurrentFrm As SpecialtySystemClearFrm

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        Dim doc As Document = app.ActiveUIDocument.Document
        Dim uiDoc As UIDocument = app.ActiveUIDocument

        If ElecId = 0 Then Exit Sub
        Dim remarkVal As String = ""
        Dim eName As String = ""
        ' The comparison is plain text, so ElecId 1234 matches only a "备注" value of exactly
        ' "1234".
        remarkVal = CStr(ElecId)

        ' SystemLoopDic must contain the "专业" key, because the Dictionary indexer throws
        ' KeyNotFoundException on a missing key.
        Dim speEName As String = SystemLoopDic("专业")

        Dim elIds As IList(Of Element)
        'Get Spec
        Dim spe As SpecialtyItem = AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList.FirstOrDefault(Function(x) x.Name = speEName)
        ' These classification names limit the loop below to the matching parameter types in
        ' CptTypeModel.
        Dim names As List(Of String) = spe.ClassificationItemList.Select(Function(x) x.Name).ToList
        ' Both keys map to empty strings, so writing this dictionary with SetCoverPropertyValue
        ' overwrites the circuit number and the remark with blanks.
        Dim DryValueDic As New Dictionary(Of String, String)
        DryValueDic.Add("回路编号", "")
        DryValueDic.Add("备注", "")

        '启动事务
        Using tran As New Transaction(doc, "清空回路属性")
            tran.Start()

            Dim valueRemark As String = ""
            For Each param In AZCommInit.CommInit.AzXmlConfig3D.CptTypeModel.ParamTypeList.Where(Function(x) names.Contains(x.Name))
                'Get Type Spe
                '过滤出管道和管道附件
                elIds = AZCommInit.CommInit.PropertyOperate.GetElementListWhereByTypeName(speEName, param.Name)
                For Each eleId As Element In elIds
                    ' In specialty-clear mode, every collected element is blanked whatever its
                    ' remark, and the remark check is skipped.
                    If IsClearSpec Then
                        'Note： 清除专业
                        AZCommInit.CommInit.PropertyOperate.SetCoverPropertyValue(eleId, DryValueDic)
                        Continue For
                    End If
                    '这个值是元素ID的值
                    valueRemark = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(eleId, "备注")

                    If valueRemark = remarkVal Then
                        AZCommInit.CommInit.PropertyOperate.SetCoverPropertyValue(eleId, DryValueDic)
                    End If

                Next
            Next
            MsgBox("已清除完毕！", , "提示")
            tran.Commit()
        End Using

        ElecId = 0
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "ExecuteEventClearSystemLoop"
    End Function
End Class

Public Class ExecuteEventnPickRevitSetSystemLoop
    Implements IExternalEventHandler

    ''' <summary>
    ''' Only entries with IsSelect set and at least one element id are processed.
    ''' </summary>
    Public Property pipeSystemModelList As New List(Of PipeSystemModel)

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        Dim doc As Document = app.ActiveUIDocument.Document
        Dim uiDoc As UIDocument = app.ActiveUIDocument


        If pipeSystemModelList.Count = 0 Then Exit Sub
        Dim writeCount As Integer = 0
        Dim selectElementCount As Integer = 0

        Dim status As TransactionStatus
        '启动事务
        Using tran As New Transaction(doc, "设置回路")
            tran.Start()

            Dim speDic As Dictionary(Of String, String)
            Dim valueRemark As String = ""
            Dim cptypeList As List(Of String)
            For Each systemModel In pipeSystemModelList.Where(Function(u) u.IsSelect AndAlso u.ElemIds.Count > 0)
                ' A fresh dictionary is needed for each model, because Add throws on a key that
                ' already exists and the keys vary by category.
                speDic = New Dictionary(Of String, String)

                Debug.WriteLine(systemModel.SystemId)
                '管道 阀门----------------对应不同的系统类型的具体类别(电气设备， 电气设备自带配电箱，
                '照明设备，电气设备或消火栓系统用户手提式灭火器，桥架，电线，电缆)
                speDic.Add("专业", systemModel.SpecialityType.ToString)
                speDic.Add("系统类型", systemModel.SystemType.ToString)
                speDic.Add("管道材质", systemModel.SectionMaterial)
                '------------------- 照明系统(管道， 管线)----------------
                If systemModel.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                    '设置专业 回路编号 系统类型
                    speDic.Add("回路类型", systemModel.JunctionType)
                    ' A SystemId of 12 gives "AZ12"; categories other than the two handled here
                    ' get no circuit number.
                    speDic.Add("回路编号", String.Format("AZ{0}", systemModel.SystemId))

                ElseIf systemModel.SpecialityCategory = AzSpecialityCategory.水暖工程 Then

                    '设置专业 回路编号
                    speDic.Add("回路编号", String.Format("AZ{0}", systemModel.SystemId))
                End If

                '根据专业...类型获取对应的类型列表集合
                cptypeList = AZCommInit.CommInit.AzXmlConfig3D.GetCPTTypeListBySpecialityName(speDic("专业"))

                For Each elemId In systemModel.ElemIds

                    Dim prop As Element = doc.GetElement(elemId)
                    valueRemark = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(prop, "备注")
                    '判断当前是否是本回路系统
                    If cptypeList.Contains(valueRemark) = False Then
                        Continue For
                    End If
                    AZCommInit.CommInit.PropertyOperate.SetCoverPropertyValue(prop, speDic) '设置回路编号
                    writeCount += 1
                Next
                ' Skipped elements are counted too, so 10 selected ids with 7 matching types
                ' report 10 selected and 7 assigned.
                selectElementCount += systemModel.ElemIds.Count
                speDic = Nothing

            Next
            status = tran.Commit()
        End Using

        ' The commit status decides which message appears: the counts on success, or a prompt to
        ' rerun the command on failure.
        If status = TransactionStatus.Committed Then
            MessageBox.Show(String.Format("共选择了族实例-{0}个，已赋值{1}个", selectElementCount, writeCount))
        Else
            MessageBox.Show("赋值失败，请重新运行命令。")
        End If

    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "ExecuteEventnPickRevitSetSystemLoop"
    End Function
End Class
