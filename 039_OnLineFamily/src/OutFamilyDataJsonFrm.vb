' Form that exports the parameters of chosen family files to JSON. Init must supply a document
' before exporting. Files come from a multi-select dialog or a drop onto panel1, and each choice
' replaces the earlier one. Export finds or loads each family inside a transaction that is always
' rolled back, writes the first type's parameters as a JSON list named after the file, and reports
' the paths that could not be loaded.
Imports Autodesk.Revit.DB
Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel
Imports NPOI.SS.Util
Imports Newtonsoft.Json

Public Class OutFamilyDataJsonFrm
    Dim mFileList As New List(Of String)
    Private m_Doc As Document
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim opendialog As New OpenFileDialog
        opendialog.Multiselect = True
        opendialog.Filter = "rfa族文件|*.rfa"
        Dim dialogresult As DialogResult = opendialog.ShowDialog()
        ' The list is cleared even when the dialog is cancelled, so cancelling empties the
        ' selection.
        mFileList.Clear()
        If dialogresult = DialogResult.OK Then
            Dim files As String() = opendialog.FileNames
            For Each f In files
                If Not mFileList.Contains(f) Then
                    mFileList.Add(f)
                End If
            Next
        End If
    End Sub

    Private Sub btnExprot_Click(sender As Object, e As EventArgs) Handles btnExprot.Click
        Dim fdialog As New FolderBrowserDialog
        If (fdialog.ShowDialog() = DialogResult.OK) Then
            Dim folderPath = fdialog.SelectedPath
            Dim fInfos As New List(Of String)
            ' Loading families needs an open transaction; rolling it back in Finally leaves the
            ' model unchanged once the parameters have been read.
            Dim tr2 As Transaction = New Transaction(m_Doc, "GetFamily")
            tr2.Start()
            Try
                For Each f In mFileList
                    Dim famName As String = Path.GetFileNameWithoutExtension(f)
                    Dim jsonPath = Path.Combine(folderPath, famName & ".json")
                    Dim fm As Family = Nothing
                    If GetFamily(fm, f) Then
                        Dim familyIDs = fm.GetFamilySymbolIds()
                        ' A family with no FamilySymbol writes no file but is not listed as a
                        ' failure.
                        For Each id In familyIDs
                            Dim sym As FamilySymbol = TryCast(m_Doc.GetElement(id), FamilySymbol)
                            If Not sym Is Nothing Then
                                ' Only the first FamilySymbol is written; Nothing means no group
                                ' filter, so every parameter is exported.
                                Dim akList As List(Of PropertyData) = GetParameterGroup(sym, Nothing)
                                Dim json As String = JsonConvert.SerializeObject(akList)
                                IO.File.WriteAllText(jsonPath, json)
                                Exit For
                            End If
                        Next
                    Else
                        fInfos.Add(f)
                    End If
                Next
            Finally
                tr2.RollBack()
            End Try
            If fInfos.Count = 0 Then
                MsgBox("全部导出成功！", , "提示")
            Else
                MsgBox(String.Format("以下文件导出失败:{0}{1}", vbCrLf, String.Join(vbCrLf, fInfos)), , "提示")
            End If
        End If

    End Sub

    Private Sub panel1_DragDrop(sender As Object, e As DragEventArgs) Handles panel1.DragDrop
        ' Only paths ending in ".rfa" (case-sensitive) are kept, and duplicates are dropped.
        Dim ys As String() = e.Data.GetData(DataFormats.FileDrop)
        mFileList.Clear()
        For Each item As String In ys
            If item.EndsWith(".rfa") Then
                If Not mFileList.Contains(item) Then
                    mFileList.Add(item)
                End If
            End If
        Next
    End Sub

    Private Sub panel1_DragEnter(sender As Object, e As DragEventArgs) Handles panel1.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then '  指示文件可以拖中
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Walks every parameter of elem, keeping only those whose group is in listParameterGroup
    ''' unless it is Nothing or empty, and records the name, the text value and the group object
    ''' from ParameterGroupZH.
    ''' </summary>
    Public Shared Function GetParameterGroup(elem As Element, listParameterGroup As List(Of BuiltInParameterGroup)) As List(Of PropertyData)
        Dim dataList As New List(Of PropertyData)
        Dim paramIter As ParameterMapIterator = elem.ParametersMap.ForwardIterator()
        While (paramIter.MoveNext())
            ' A parameter that throws while being read, such as a current item that is not a
            ' Parameter, is skipped without notice.
            Try
                Dim paramData As Parameter = TryCast(paramIter.Current, Parameter)
                If Not listParameterGroup Is Nothing AndAlso listParameterGroup.Count > 0 Then
                    If Not listParameterGroup.Contains(paramData.Definition.ParameterGroup) Then
                        Continue While
                    End If
                End If
                Dim obj = ParameterGroupZH.GetPamrameterGroupZH(paramData.Definition.ParameterGroup)
                Dim attrName As String = paramData.Definition.Name
                Dim attrValue As String = ""
                ' String parameters give their raw text; others give Revit's formatted value,
                ' which can include units such as "900 mm".
                If paramData.StorageType = StorageType.String Then
                    attrValue = paramData.AsString()
                Else
                    attrValue = paramData.AsValueString()
                End If
                dataList.Add(New PropertyData(attrName, attrValue, obj))
            Catch ex As Exception
            End Try
        End While
        Return dataList
    End Function

    Friend Sub Init(doc As Document)
        m_Doc = doc
    End Sub


    ''' <summary>
    ''' Looks for a family whose name equals the file name without extension. If there is none and
    ''' the file exists, it loads the file with DefaultFamilyLoadOptions and returns LoadFamily's
    ''' result, filling foundFamily through ByRef.
    ''' </summary>
    Private Function GetFamily(ByRef foundFamily As Family, familyPath As String) As Boolean
        Dim famName As String = Path.GetFileNameWithoutExtension(familyPath)
        Dim fmCollector As New FilteredElementCollector(m_Doc)
        fmCollector.OfClass(GetType(Family))
        Dim fis As IList(Of Element) = fmCollector.ToElements()
        If fis IsNot Nothing AndAlso fis.Count <> 0 Then
            For Each dfm As Family In fis
                If dfm.Name = famName Then
                    foundFamily = dfm
                    Exit For
                End If
            Next
        End If
        If foundFamily Is Nothing Then '如果检索到 直接返回  没有检索到 进行载入
            Dim fmName As String = familyPath
            ' A missing file shows a message and returns False, so the caller lists it as a
            ' failure.
            If Dir(fmName) = "" Then
                MsgBox("模型中没有该族:" & famName & ".rfa", , "提示")
                Return False
            Else
                Dim op As New DefaultFamilyLoadOptions()
                Return m_Doc.LoadFamily(fmName, op, foundFamily)
            End If
        Else
            Return True
        End If
    End Function
End Class
