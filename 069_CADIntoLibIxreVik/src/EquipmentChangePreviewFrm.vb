Imports FuncIxreVik
Imports RebarChange

Public Class EquipmentChangePreviewFrm
    Implements IModelChangeUpdata
    Dim form As BlockChangeMainForm
    Dim BoundingBoxClassList As List(Of BoundingBoxClass)

    Dim symbol As Autodesk.Revit.DB.FamilySymbol
    Sub ChangeModel(ByVal obj As Object) Implements IModelChangeUpdata.ChangeModel
        Dim progress As New MarqueeProgressClass
        progress.StartProgress("正在转化，请稍等。")    '构件创建开始时，开始进度条
        Dim dtimeStart As DateTime = DateTime.Now
        Dim fiList As New List(Of Autodesk.Revit.DB.FamilyInstance)
        Dim meplist As New List(Of Autodesk.Revit.DB.MEPCurve)
        Dim t As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(m_doc, "Create Instance")
        Try
            t.Start()
            AddSharedParameter()
        Catch ex As Exception
            If t.GetStatus() = Autodesk.Revit.DB.TransactionStatus.Started Then t.RollBack()
            progress.EndProgress()
            MessageBox.Show("添加共享参数失败：" & ex.Message, "提示")
            Exit Sub
        Finally
            If t.GetStatus() = Autodesk.Revit.DB.TransactionStatus.Started Then t.Commit()
        End Try


        Try
        For i As Integer = 0 To dgvChange.Rows.Count - 1
            Dim arry As List(Of String) = dgvChange.Rows(i).Cells("id").Value.ToString.Split(",").ToList
            For j As Integer = 0 To BoundingBoxClassList.Count - 1
                If arry.Contains(BoundingBoxClassList(j).Id.ToString) Then
                    If dgvChange.Rows(i).Cells("number").Value IsNot Nothing Then
                        BoundingBoxClassList(j).Number = dgvChange.Rows(i).Cells("number").Value.ToString
                    Else
                        BoundingBoxClassList(j).Number = Nothing
                    End If
                End If
            Next
        Next

        Dim bc As New BlackChange
        bc.Init(form.FormName, form.cmbDependOn.Text, form.txbOffset.Text, symbol, BoundingBoxClassList)
        fiList = bc.CreateFamilyInstance(Nothing)

        Try 'Revit2022联接会新建几何实体,获取ID会报错
            t.Start()
            AZFMRevit.FMPublicBLL.ConnectFamilyInstance(m_doc, fiList)
        Catch ex As Exception

        Finally
            t.Commit()
        End Try
        If fiList.Count > 0 Then
            form.SaveData(fiList)
        End If
        Finally
            progress.EndProgress()
        End Try
        Dim dtimeEnd As DateTime = DateTime.Now
        Dim ts As TimeSpan = dtimeEnd.Subtract(dtimeStart)
        If fiList.Count = BoundingBoxClassList.Count Then
            MessageBox.Show("转化成功,共生成" & fiList.Count.ToString & "个图块实例" & vbCrLf & "时间：" & ts.Hours & "时" & ts.Minutes & "分" & ts.Seconds & "秒", "提示")
        Else
            MessageBox.Show("转化成功,共生成" & fiList.Count.ToString & "个图块实例" & vbCrLf & "时间：" & ts.Hours & "时" & ts.Minutes & "分" & ts.Seconds & "秒" & vbCrLf & "转化失败" & (BoundingBoxClassList.Count - fiList.Count).ToString & "个图块实例， 请确认对应位置是否有可依附的构件。", "提示")
        End If
        Close()
    End Sub

    Sub Init(ByVal BoundingBoxClasstList As List(Of BoundingBoxClass), ByVal form As BlockChangeMainForm, ByVal symbol As Autodesk.Revit.DB.FamilySymbol)
        Me.symbol = symbol
        Me.form = form
        BoundingBoxClassList = BoundingBoxClasstList
        For i As Integer = 0 To BoundingBoxClasstList.Count - 1
            Dim ifIsContain As Boolean = False
            If dgvChange.Rows IsNot Nothing AndAlso dgvChange.Rows.Count > 0 Then
                For j As Integer = 0 To dgvChange.Rows.Count - 1
                    If dgvChange.Rows(j).Cells("layername").Value Is Nothing Then Continue For
                    If dgvChange.Rows(j).Cells("layername").Value.ToString = BoundingBoxClasstList(i).LayerName Then
                        If dgvChange.Rows(j).Cells("number").Value Is Nothing AndAlso BoundingBoxClasstList(i).Number Is Nothing Then
                            dgvChange.Rows(j).Cells("quantity").Value = CInt(dgvChange.Rows(j).Cells("quantity").Value) + 1
                            dgvChange.Rows(j).Cells("id").Value = dgvChange.Rows(j).Cells("id").Value.ToString & "," & BoundingBoxClasstList(i).Id
                            ifIsContain = True
                            Exit For
                        ElseIf dgvChange.Rows(j).Cells("number").Value IsNot Nothing AndAlso dgvChange.Rows(j).Cells("number").Value.ToString.Equals(BoundingBoxClasstList(i).Number) Then
                            dgvChange.Rows(j).Cells("quantity").Value = CInt(dgvChange.Rows(j).Cells("quantity").Value) + 1
                            dgvChange.Rows(j).Cells("id").Value = dgvChange.Rows(j).Cells("id").Value.ToString & "," & BoundingBoxClasstList(i).Id
                            ifIsContain = True
                            Exit For
                        End If

                    End If
                Next
            End If
            If Not ifIsContain Then
                Dim rowIdx = dgvChange.Rows.Count
                Me.dgvChange.Rows.Insert(rowIdx)
                dgvChange.Rows(rowIdx).Cells("layername").Value = BoundingBoxClasstList(i).LayerName
                dgvChange.Rows(rowIdx).Cells("number").Value = BoundingBoxClasstList(i).Number
                dgvChange.Rows(rowIdx).Cells("quantity").Value = 1
                dgvChange.Rows(rowIdx).Cells("id").Value = BoundingBoxClasstList(i).Id
            End If
        Next
    End Sub

    Private Sub EquipmentChangePreviewFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnBlack_Click(sender As Object, e As EventArgs) Handles btnBlack.Click
        Me.Visible = False
        form.Visible = True
    End Sub

    Private Sub btnChange_Click(sender As Object, e As EventArgs) Handles btnChange.Click
        AnalogButton.AnalogButton.SetOk()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        For i = 0 To dgvChange.RowCount - 1
            dgvChange.Rows(i).Selected = True
        Next
    End Sub

    Private Sub btnNonSelect_Click(sender As Object, e As EventArgs) Handles btnNonSelect.Click
        For i = 0 To dgvChange.RowCount - 1
            dgvChange.Rows(i).Selected = False
        Next
    End Sub
    ''' <summary>
    ''' 编号修改
    ''' </summary>
    Private Sub btnChangeText_Click(sender As Object, e As EventArgs) Handles btnChangeText.Click
        If dgvChange.ColumnCount <= 0 Or dgvChange.RowCount <= 0 Then Exit Sub
        Dim selectRowIndexArry As Int32() = Nothing
        For i As Integer = 0 To dgvChange.Rows.Count - 1
            If dgvChange.Rows(i).Selected Then
                If selectRowIndexArry Is Nothing Then ReDim selectRowIndexArry(0) Else ReDim Preserve selectRowIndexArry(selectRowIndexArry.Length)
                selectRowIndexArry(selectRowIndexArry.Length - 1) = i
            End If
        Next
        If selectRowIndexArry IsNot Nothing Then
            Dim numberForm As New ComponentFunctionLib.NumberChangeForm
            If numberForm.ShowDialog() = DialogResult.OK Then
                For Each index As Int32 In selectRowIndexArry
                    Dim v = dgvChange.Rows(index).Cells("number").Value
                    If v IsNot Nothing Then
                        dgvChange.Rows(index).Cells("number").Value = numberForm.prefixStr + v.ToString + numberForm.suffixStr
                    Else
                        dgvChange.Rows(index).Cells("number").Value = numberForm.prefixStr + numberForm.suffixStr
                    End If
                Next

            End If
        Else
            MessageBox.Show("请选择需要修改的行。")
        End If
    End Sub

    ''' <summary>
    ''' 文本替换
    ''' </summary>
    Private Sub btnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click

        Dim replaceForm As New ComponentFunctionLib.ReplaceTextForm
        replaceForm.init(False)
        If replaceForm.ShowDialog() = DialogResult.OK Then
            For i As Integer = 0 To dgvChange.RowCount - 1
                Dim v = dgvChange.Rows(i).Cells("number").Value
                If Not String.IsNullOrEmpty(replaceForm.Content) Then
                    If v IsNot Nothing AndAlso v.ToString.Contains(replaceForm.Content) Then
                        dgvChange.Rows(i).Cells("number").Value = v.ToString.Replace(replaceForm.Content, replaceForm.Replace)
                    End If
                End If
            Next
        End If

    End Sub

    Sub AddSharedParameter()
        Dim pset = symbol.Parameters
        For Each para As Autodesk.Revit.DB.Parameter In pset
            Dim paraName = para.Definition.Name
            If paraName = "设备编号" Then
                Exit Sub
            End If
        Next
        Dim app = m_doc.Application
        '保存自己设定的共享参数文件的路径，以便读完信息后设定回去
        Dim sharedParameterFile As String = app.SharedParametersFilename
        ' Get the shared parameters file.
        Dim defFile As Autodesk.Revit.DB.DefinitionFile = GetSharedParameterFile(m_app)

        Dim defGroup = defFile.Groups.Item("ScheduleParamsGroup")

        If defGroup Is Nothing Then
            defGroup = defFile.Groups.Create("ScheduleParamsGroup")
        End If

        Dim definition = defGroup.Definitions.Item("设备编号")

        If definition Is Nothing Then
            Dim para As Autodesk.Revit.DB.ExternalDefinitionCreationOptions = RevitLibIxreVik.RevitVersionClass.ExternalDefinitionCreationOptions("设备编号")
            definition = defGroup.Definitions.Create(para)
        End If


        Dim paramMap As Autodesk.Revit.DB.BindingMap = m_doc.ParameterBindings
        Dim binding As Autodesk.Revit.DB.Binding = paramMap.Item(definition)
        Dim builtInCategory As Autodesk.Revit.DB.BuiltInCategory = symbol.Category.Id.IntegerValue
        Dim cat As Autodesk.Revit.DB.Category = m_doc.Settings.Categories.Item(builtInCategory)

        If TypeOf binding Is Autodesk.Revit.DB.InstanceBinding Then
            If Not CType(binding, Autodesk.Revit.DB.InstanceBinding).Categories.Contains(cat) Then
                Dim instancebinding = TryCast(binding, Autodesk.Revit.DB.InstanceBinding)
                instancebinding.Categories.Insert(cat)
                paramMap.ReInsert(definition, instancebinding, Autodesk.Revit.DB.BuiltInParameterGroup.PG_DATA)
            End If
        Else
            'Creating a new instance binding then add it to the parameter binding map
            Dim catset As Autodesk.Revit.DB.CategorySet = New Autodesk.Revit.DB.CategorySet()
            catset.Insert(cat)
            Dim NewBind As Autodesk.Revit.DB.Binding = New Autodesk.Revit.DB.InstanceBinding(catset)
            If binding Is Nothing Then
                m_doc.ParameterBindings.Insert(definition, NewBind, Autodesk.Revit.DB.BuiltInParameterGroup.PG_DATA)
            End If
        End If

        '将触动过的共享文件的FileName改回原来的
        app.SharedParametersFilename = sharedParameterFile

    End Sub

    ' 获得参数定义文件
    ''' <summary>
    ''' 获得参数定义文件
    ''' </summary>
    ''' <param name="m_app"></param>
    ''' <returns></returns>
    Private Function GetSharedParameterFile(ByVal m_app As Autodesk.Revit.ApplicationServices.Application) As Autodesk.Revit.DB.DefinitionFile

        Dim file As Autodesk.Revit.DB.DefinitionFile = Nothing

        For I = 0 To 99

            ' 假如无法接入共享参数文件，则返回空值

            file = m_app.OpenSharedParameterFile()

            ' 如果获取失败，生成新的参数文件。
            If file Is Nothing Then

                ' 新建参数文件内容
                Dim path = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\\MultiplanarParameterFiles.txt"

                Dim contents = New System.Text.StringBuilder()

                contents.AppendLine("# This is a Revit shared parameter file.")
                contents.AppendLine("# Do not edit manually.")
                contents.AppendLine("*META" & vbTab & "VERSION" & vbTab & "MINVERSION")
                contents.AppendLine("META" & vbTab & "2" & vbTab & "1")
                contents.AppendLine("*GROUP" & vbTab & "ID" & vbTab & "NAME")
                contents.AppendLine("*PARAM" & vbTab & "GUID" & vbTab & "NAME" & vbTab & "DATATYPE" & vbTab & "DATACATEGORY" & vbTab & "GROUP" & vbTab & "VISIBLE")

                ' 创建空白参数文件
                System.IO.File.WriteAllText(path, contents.ToString())

                ' 选择定义的参数文件
                m_app.SharedParametersFilename = path

                ' 转到读取参数文件的语句
            Else
                Exit For
            End If
        Next

        Return file

    End Function

    Private Sub EquipmentChangePreviewFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        AnalogButton.AnalogButton.SetOk()
        m_Handler.EventRaise(11)
        form.isClose = True
    End Sub
End Class
