' Copies decoration type settings and opening, column and beam rule data into the current model
' from a second source, and exports the current model's data for later import. init must build
' m_data, the storage accessor of PubModule.doc, before either button is used, because every
' import writes through it and every export reads from it. BtnTemp_Click picks a source path and
' screens .rvt models by the version text in their stored file info. Button1_Click dispatches each
' checked leaf node by its text, either to Get*Rule methods that open the source model and read
' its storage through GetNewDocData, or to text methods that read a JSON file parsed into a
' three-level string dictionary. Button3_Click builds that same dictionary from m_data with
' GetZSRuleText and the public Get*RuleText overloads and writes it as JSON, so a file it writes
' has the shape Button1_Click reads back.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports RevitLibIxreVik
Imports System.Windows.Forms
Imports FuncIxreVik
Imports System.IO.Packaging
Imports System.IO
Imports Newtonsoft.Json
Imports SqlDB
Imports ComponentFunctionLib

Public Class BeamDataCopy
    Public temp_db As New DbClass
    ''' <summary>
    ''' Storage accessor for the current model. init creates it, and it stays Nothing until then, so
    ''' every import writer and export reader in this form depends on init having run first.
    ''' </summary>
    Private m_data As DataSaveInDataStorage
    Public Shared lookRule As Boolean = False

    Private Sub BeamDataCopy_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only the root is expanded here. Button1_Click and Button3_Click read check states from
        ' the grandchildren of this root, so the selectable data kinds sit two levels below it.
        TreeView1.Nodes(0).Expand()
    End Sub

    ''' <summary>
    ''' Must run before either button is used, because every read and write of the current model's
    ''' settings goes through m_data. If construction fails, the transaction is rolled back and
    ''' the error is passed on to the caller.
    ''' </summary>
    Public Sub init()
        ' The accessor is built inside a transaction on the current document, the same way
        ' GetNewDocData builds one for a source model.
        Dim ts As New Transaction(PubModule.doc, "生成数据集")
        Try
            ts.Start()
            m_data = New DataSaveInDataStorage(PubModule.doc)
            ts.Commit()
        Catch ex As Exception
            ts.RollBack()
            Throw
        End Try
    End Sub

    Private Sub BtnTemp_Click(sender As Object, e As EventArgs) Handles BtnTemp.Click
        ' The filter accepts both source forms: a model to be opened through the API, or a JSON
        ' text file written by Button3_Click.
        Dim openFg = New OpenFileDialog()
        openFg.Filter = "导入文件(*.txt,*.rvt)|*.txt;*.rvt"
        If openFg.ShowDialog() = DialogResult.Cancel Then
            Return
        End If
        ' The kind of source is decided by the last three characters of the path, compared
        ' case-sensitively. Only a lowercase "rvt" ending takes the model checks below; every
        ' other choice is kept as a text file without further checks.
        Dim strPathName = openFg.FileName.Substring(openFg.FileName.Length - 3, 3)
        If strPathName = "rvt" Then
            ' Refuses the current model itself as a source, matching on the exact full path
            ' string.
            If openFg.FileName = doc.PathName Then
                MsgBox("无法导入路径与当前工程路径相同的工程。", vbInformation, "提示")
                Return
            End If
            ' isSameVersion reads the release year from the stored file info without loading the
            ' model into the session.
            Dim version = isSameVersion(openFg.FileName)
            ' Years after 2020 are turned away with a hint to use an exported txt file instead.
            ' For example, "2022" converts to 2022, which is greater than 2020, so the message
            ' shows and the path is not kept.
            If version <> Nothing AndAlso CType(version, Integer) > 2020 Then
                MsgBox("导入工程的Revit版本为：" & version & "，工程的版本过高，无法使用API打开文档，请导入使用导出数据功能生成的txt文件！", vbOKOnly, "提示")
                Return
            ElseIf version <> Nothing AndAlso Not doc.Application.VersionName.Contains(version) Then
                MsgBox("当前工程的Revit版本为：" & version & "，与当前版本不符！", vbOKOnly, "提示")
                Return
            End If
        End If
        ' Button1_Click takes its source path from this box, so the checks above apply to paths
        ' that arrive through this dialog.
        TextBox1.Text = openFg.FileName
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Only checked third-level nodes count. A category node's own check matters only through
        ' TreeView1_AfterCheck, which copies it down to its children.
        Dim m_chooseList As New List(Of TreeNode)
        For Each node As TreeNode In TreeView1.Nodes(0).Nodes
            For Each m_node As TreeNode In node.Nodes
                If m_node.Checked Then
                    m_chooseList.Add(m_node)
                End If
            Next
        Next
        '未选择数据类型，直接退出。
        If m_chooseList.Count = 0 Then
            MsgBox("请先选择需要导入数据的构件类型！", vbOKOnly, "提示")
            Return
        End If
        '未选择文件，直接退出。
        If TextBox1.Text = "" Then
            MsgBox("请选择数据文件！", vbOKOnly, "提示")
            Return
        End If

        ' listNo collects kinds whose importer reported no data, and listYes those that reported
        ' success. Their counts, compared with m_chooseList, choose the closing message.
        Dim listNo As New List(Of String)
        Dim listYes As New List(Of String)

        Dim filepath As String = TextBox1.Text
        '文件类型
        Dim strPathName = filepath.Substring(filepath.Length - 3, 3)
        ' One answer applies to every selected kind. It decides whether existing same-named
        ' decoration types are overwritten; in the text branch only the decoration importers
        ' receive it.
        Dim bCover As Boolean = False
        If MsgBox("是否覆盖原先已有数据", vbYesNo, "提示") = vbYes Then
            bCover = True
        End If
        If strPathName = "rvt" Then
            ' The source is opened while a transaction runs on the current document and
            ' RevitClass.IsOpenDoc is raised. Both are ended on the failure path and on the
            ' success path alike.
            Dim ts As New Transaction(doc, "openDoc")
            ts.Start()
            RevitClass.IsOpenDoc = True
            Dim newDoc As Document = Nothing
            Try
                newDoc = doc.Application.OpenDocumentFile(filepath)
            Catch ex As Exception
                ' A failed open ends the import quietly, with no message and no result lists.
                If newDoc Is Nothing Then
                    ts.Commit()
                    RevitClass.IsOpenDoc = False
                    Return
                End If
            End Try
            RevitClass.IsOpenDoc = False
            ts.Commit()

            ' Every importer below reads from newDoc, so the model stays open until the loop ends.
            Try
            For Each node As TreeNode In m_chooseList
                ' Node text picks the importer. Four floor-like kinds go to GetFloorRule and four
                ' wall-like kinds to GetWallRule, each with its class id; six rule kinds go to
                ' dedicated readers. A text that matches no case lands in neither list.
                Select Case node.Text
                    Case "楼板"
                        If Not GetFloorRule(newDoc, Decorate.floorClassid, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "底板"
                        If Not GetFloorRule(newDoc, Decorate.baseFloorClassid, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "天棚"
                        If Not GetFloorRule(newDoc, Decorate.tpClassid, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "楼地面"
                        If Not GetFloorRule(newDoc, Decorate.ldmClassid, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "踢脚"
                        If Not GetWallRule(newDoc, Decorate.tjxClassid, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "内墙面"
                        If Not GetWallRule(newDoc, Decorate.nqmClassid, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "墙裙"
                        If Not GetWallRule(newDoc, Decorate.qqClassid, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "楼面起卷"
                        If Not GetWallRule(newDoc, Decorate.ldmqjClassid, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "过梁规则"
                        If Not GetGlRule(newDoc, node, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "窗台规则"
                        If Not GetCtRule(newDoc, node, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "构造柱规则"
                        If Not GetGZZRule(newDoc, node, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "圈梁规则"
                        If Not GetQLRule(newDoc, node, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "反梁规则"
                        If Not GetFLRule(newDoc, node, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "暗梁规则"
                        If Not GetALRule(newDoc, node, bCover) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                End Select
            Next
            Finally
                ' Runs even when an importer throws. The source model is closed without saving and
                ' disposed, so anything written into it by GetNewDocData is discarded.
                newDoc.Close(False)
                newDoc.Dispose()
            End Try
        Else
            ' The text branch needs the whole file as one JSON object in the shape Button3_Click
            ' writes: a top key, then an entry name, then a field name mapped to a string value.
            Dim listData As String = File.ReadAllText(TextBox1.Text)
            Dim m_dicModel As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))
            ' An empty file, or one that fails to parse, leaves the initial empty dictionary in
            ' place. Each selected kind then reports no data instead of raising an error.
            Try
                If listData <> "" Then
                    m_dicModel = JsonConvert.DeserializeObject(Of Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String))))(listData)
                End If
            Catch ex As Exception

            End Try

            ' Same dispatch as the model branch, except that decoration kinds go to
            ' SetZSRuleFloorText or SetZSRuleWallText and rule kinds go to the Text readers, which
            ' read only from m_dicModel.
            For Each node As TreeNode In m_chooseList
                Select Case node.Text
                    Case "楼板"
                        If Not SetZSRuleFloorText(Decorate.floorClassid, bCover, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "底板"
                        If Not SetZSRuleFloorText(Decorate.baseFloorClassid, bCover, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "天棚"
                        If Not SetZSRuleFloorText(Decorate.tpClassid, bCover, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "楼地面"
                        If Not SetZSRuleFloorText(Decorate.ldmClassid, bCover, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "踢脚"
                        If Not SetZSRuleWallText(Decorate.tjxClassid, bCover, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "内墙面"
                        If Not SetZSRuleWallText(Decorate.nqmClassid, bCover, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "墙裙"
                        If Not SetZSRuleWallText(Decorate.qqClassid, bCover, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "楼面起卷"
                        If Not SetZSRuleWallText(Decorate.ldmqjClassid, bCover, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "过梁规则"
                        If Not GetGlRuleText(node, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "窗台规则"
                        If Not GetCtRuleText(node, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "构造柱规则"
                        If Not GetGZZRuleText(node, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "圈梁规则"
                        If Not GetQLRuleText(node, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "反梁规则"
                        If Not GetFLRuleText(node, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                    Case "暗梁规则"
                        If Not GetALRuleText(node, m_dicModel) Then
                            listNo.Add(node.Text)
                        Else
                            listYes.Add(node.Text)
                        End If
                End Select
            Next
        End If
        ' If nothing was recognised, the method returns without a message; if all kinds succeeded,
        ' the form closes; if all failed, the failures are listed; otherwise both lists are shown.
        ' For example, with 楼板 and 过梁规则 chosen and only 楼板 failing, listNo holds one of two
        ' entries, so the last branch reports 过梁规则 as imported and 楼板 as missing.
        If listNo.Count = 0 AndAlso listYes.Count = 0 Then
            Return
        ElseIf listNo.Count = 0 Then
            MsgBox("导入成功！", vbOKOnly, "提示")
            Me.Close()
        ElseIf listNo.Count = m_chooseList.Count Then
            ' Names are joined with "、" between them and none after the last, so ["楼板", "天棚"]
            ' becomes "楼板、天棚".
            Dim strNo As String = ""
            For i = 0 To listNo.Count - 1
                If i = listNo.Count - 1 Then
                    strNo &= listNo(i)
                Else
                    strNo &= listNo(i) & "、"
                End If
            Next
            MsgBox("数据源中没有相关数据：" & strNo, vbOKOnly, "提示")
        Else
            Dim strNo As String = ""
            Dim strYes As String = ""
            For i = 0 To listNo.Count - 1
                If i = listNo.Count - 1 Then
                    strNo &= listNo(i)
                Else
                    strNo &= listNo(i) & "、"
                End If
            Next
            For i = 0 To listYes.Count - 1
                If i = listYes.Count - 1 Then
                    strYes &= listYes(i)
                Else
                    strYes &= listYes(i) & "、"
                End If
            Next
            MsgBox("导入成功：" & strYes & vbCrLf & "数据源中没有相关数据：" & strNo, vbOKOnly, "提示")
        End If
    End Sub

    Private Function isSameVersion(FileName As String) As String
        ' Reads the "BasicFileInfo" stream from the model's compound storage, decodes it and hands
        ' the text to GetVersion. The year string it returns drives the checks in BtnTemp_Click.
        Dim storageObject As StorageInfo = InvokeStorageRootMethod(FileName)

        Dim streamInfo As StreamInfo = storageObject.GetStreamInfo("BasicFileInfo")
        Dim m_Stream = streamInfo.GetStream(FileMode.Open, FileAccess.Read)
        ' A VB array bound is the last index, so this buffer holds Length + 1 bytes. The read asks
        ' for the whole buffer, and the trailing byte stays zero when the stream has no more data.
        Dim bytes() As Byte = New Byte(m_Stream.Length) {}
        m_Stream.Read(bytes, 0, bytes.Length)
        m_Stream.Close()
        ' The storage root is closed through reflection with non-public binding, which releases
        ' the file once the stream has been read.
        storageObject.GetType().InvokeMember("Close", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.InvokeMethod, Nothing, storageObject, Nothing)

        Dim UTF8String As String
        ' Encoding.Unicode is UTF-16 little endian, so each pair of bytes becomes one character of
        ' the text that GetVersion searches.
        UTF8String = System.Text.Encoding.Unicode.GetString(bytes)

        Dim autoVersion = GetVersion(UTF8String)
        Return autoVersion
    End Function

    Public Function InvokeStorageRootMethod(ByVal filePath As String) As Object
        ' StorageRoot is not public in the assembly that defines StorageInfo, so it is looked up
        ' by name, with a load error thrown if it is absent. Its static Open is then called by
        ' reflection with read access and read sharing, which leaves the file open to other
        ' readers.
        Dim storageRootType As Type = GetType(StorageInfo).Assembly.GetType("System.IO.Packaging.StorageRoot", True, False)

        Dim paramList As List(Of Object) = New List(Of Object)()

        paramList.Add(filePath)
        paramList.Add(FileMode.Open)
        paramList.Add(FileAccess.Read)
        paramList.Add(FileShare.Read)

        Dim storageObject As Object = storageRootType.InvokeMember("Open", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, paramList.ToArray())

        Return storageObject
    End Function

    Private Function GetVersion(str As String) As String
        ' Markers are tried oldest first and the first match wins. 2014 to 2018 are found by a
        ' product string ending in the year, and 2019 to 2023 by the year followed by ChrW(18).
        ' For example, text containing "2021" & ChrW(18) yields "2021", which BtnTemp_Click then
        ' rejects as later than 2020.
        If str.Contains("Autodesk Revit 2014") Then
            Return "2014"
        ElseIf str.Contains("Autodesk Revit 2015") Then
            Return "2015"
        ElseIf str.Contains("Autodesk Revit 2016") Then
            Return "2016"
        ElseIf str.Contains("Autodesk Revit 2017") Then
            Return "2017"
        ElseIf str.Contains("Autodesk Revit 2018") Then
            Return "2018"
        ElseIf str.Contains("2019" & ChrW(18)) Then
            Return "2019"
        ElseIf str.Contains("2020" & ChrW(18)) Then
            Return "2020"
        ElseIf str.Contains("2021" & ChrW(18)) Then
            Return "2021"
        ElseIf str.Contains("2022" & ChrW(18)) Then
            Return "2022"
        ElseIf str.Contains("2023" & ChrW(18)) Then
            Return "2023"
        Else
            Return ""
        End If
    End Function

    '复制装饰构件数据
    '复制墙类装饰构件参数与类型数据
    Private Function GetWallRule(newDoc As Document, classid As Integer, bCover As Boolean) As Boolean
        ' Copies one wall-like decoration kind from the source model: first its rule settings,
        ' then its types. The rule settings are written into m_data as zsText + "规则", holding
        ' "bUseCoverWidth,bGraphMaterial,strModelName" (True, False and "A" give "True,False,A"),
        ' and as zsText + "关键字". The result is False only when the source has no types of this
        ' class, and by then the settings are already written.
        Dim zsText As String = DecorateForm.GetZSText(classid)

        Dim bUseCoverWidth As Boolean
        Dim bGraphMaterial As Boolean
        Dim strModelName As String
        Dim strKeyWord As String
        Dim p_Data As DataSaveInDataStorage
        ' If the source accessor cannot be built, GetNewDocData swallows the error and p_Data
        ' remains Nothing when it reaches GetZSRules.
        GetNewDocData(newDoc, p_Data)
        DecorateForm.GetZSRules(newDoc, zsText, p_Data, bUseCoverWidth, bGraphMaterial, strModelName, strKeyWord)

        Dim strRuleName As String = zsText + "规则"
        Dim strKeyWordName As String = zsText + "关键字"
        Dim strRuleValue As String = bUseCoverWidth & "," & bGraphMaterial & "," & strModelName
        ' One Transaction object on the current document is started and ended around each write
        ' below. Each type is therefore committed or rolled back on its own, and a failing type
        ' does not stop the loop.
        Dim ts As New Transaction(PubModule.doc, "zzz")
        Try
            ts.Start()
            m_data.SetPropertyValue(strRuleName, strRuleValue)
            m_data.SetPropertyValue(strKeyWordName, strKeyWord)
            ts.Commit()
        Catch ex As Exception
            ts.RollBack()
        End Try
        ' Source types come from Decorate.GetZsType on the source model; the current model's types
        ' below come from this class's GetZsType.
        Dim zsTypeList As List(Of Element) = Decorate.GetZsType(newDoc, classid)
        If zsTypeList Is Nothing OrElse zsTypeList.Count = 0 Then
            Return False
        End If
        Dim zsNewList As New List(Of Element)
        ' For a class id that GetZsType does not map, it returns Nothing and the list stays empty,
        ' so every source type is treated as new.
        Dim m_zsList = GetZsType(doc, classid)
        If m_zsList IsNot Nothing Then
            zsNewList = m_zsList
        End If

        ' Matching is by exact, case-sensitive name, and the first hit wins. With bCover, a
        ' matched type takes the source width and storage data; without it, a matched type is left
        ' alone. An unmatched type is created at the source width, renamed and filled.
        For Each type As Element In zsTypeList
            Dim bNew As Boolean = False
            Dim newType As WallType = Nothing
            ' The width is the type's total width in Revit internal units, passed on unchanged to
            ' the width change or to the new type.
            Dim width = CType(type, WallType).Width
            For Each newEle As Element In zsNewList
                If newEle.Name = type.Name Then
                    bNew = True
                    newType = newEle
                    Exit For
                End If
            Next

            If bNew Then
                If bCover Then
                    Try
                        ts.Start()
                        GeometryClass.ChangeWallTypeWidth(newType, width)
                        CopyElemEntity(type, newType)
                        ts.Commit()
                    Catch ex As Exception
                        ts.RollBack()
                    End Try
                End If
            Else
                ' The new type is made by Decorate.AddZsTypeByWidth and fetched by its id, then
                ' renamed to the source name inside the transaction so that later imports match it
                ' by name.
                Dim id As ElementId = Decorate.AddZsTypeByWidth(PubModule.doc, classid, width)
                Dim newWallType As WallType = PubModule.doc.GetElement(id)
                Try
                    ts.Start()
                    newWallType.Name = type.Name
                    CopyElemEntity(type, newWallType)
                    ts.Commit()
                Catch ex As Exception
                    ts.RollBack()
                End Try
            End If
        Next
        Return True
    End Function

    '复制墙类装饰构件类型数据到文件
    Private Function GetZSRuleText(classid As Integer, ByRef pDic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))) As Boolean
        ' Adds one decoration kind of the current model to the export dictionary. The rule value
        ' and the keyword each become a top-level key whose single inner map has one entry under
        ' the same name, so pDic("天棚规则")("天棚规则")("天棚规则") would hold a value such as
        ' "True,False,A". The text importers read these back with First.Value.First.Value. Types
        ' go under zsText, as type name mapped to GetElemEntity's field map.
        Dim zsText As String = DecorateForm.GetZSText(classid)

        Dim zsTypeList As List(Of Element) = Decorate.GetZsType(doc, classid)
        If zsText <> "楼板" OrElse zsText <> "底板" Then
            Dim bUseCoverWidth As Boolean
            Dim bGraphMaterial As Boolean
            Dim strModelName As String
            Dim strKeyWord As String
            DecorateForm.GetZSRules(doc, zsText, m_data, bUseCoverWidth, bGraphMaterial, strModelName, strKeyWord)

            Dim strRuleName As String = zsText + "规则"
            Dim strKeyWordName As String = zsText + "关键字"
            Dim strRuleValue As String = bUseCoverWidth & "," & bGraphMaterial & "," & strModelName
            Dim m_dic As New Dictionary(Of String, Dictionary(Of String, String))
            Dim m_dic2 As New Dictionary(Of String, String)
            m_dic.Add(strRuleName, m_dic2)
            m_dic2.Add(strRuleName, strRuleValue)
            ' Dictionary.Add throws on a key that is already present, so a kind must not be
            ' exported twice into the same pDic.
            pDic.Add(strRuleName, m_dic)

            Dim m_dic_2 As New Dictionary(Of String, Dictionary(Of String, String))
            Dim m_dic2_2 As New Dictionary(Of String, String)
            m_dic_2.Add(strKeyWordName, m_dic2_2)
            m_dic2_2.Add(strKeyWordName, strKeyWord)
            pDic.Add(strKeyWordName, m_dic_2)
        End If

        ' With no types, the rule and keyword entries remain in pDic, but the False result keeps
        ' the kind out of Button3_Click's success list.
        If zsTypeList Is Nothing OrElse zsTypeList.Count = 0 Then
            Return False
        End If
        Dim m_dicType As New Dictionary(Of String, Dictionary(Of String, String))
        For Each type As Element In zsTypeList
            '获取参数、数据集合
            Dim m_dic2 = GetElemEntity(type)
            m_dicType.Add(type.Name, m_dic2)
        Next
        pDic.Add(zsText, m_dicType)
        Return True
    End Function

    '复制楼板类装饰构件参数与类型数据
    Private Function GetFloorRule(newDoc As Document, classid As Integer, bCover As Boolean) As Boolean
        ' Same flow as GetWallRule for floor-like kinds, except that the width comes from the
        ' type's floor thickness parameter and is applied with ChangeFloorTypeWidth.
        Dim zsText As String = DecorateForm.GetZSText(classid)
        ' A single transaction object serves both the rule write and every per-type write below,
        ' each in its own start and commit.
        Dim ts As New Transaction(PubModule.doc, "zzz")
        If zsText <> "楼板" OrElse zsText <> "底板" Then
            Dim bUseCoverWidth As Boolean
            Dim bGraphMaterial As Boolean
            Dim strModelName As String
            Dim strKeyWord As String
            Dim p_Data As DataSaveInDataStorage
            GetNewDocData(newDoc, p_Data)
            DecorateForm.GetZSRules(newDoc, zsText, p_Data, bUseCoverWidth, bGraphMaterial, strModelName, strKeyWord)

            Dim strRuleName As String = zsText + "规则"
            Dim strKeyWordName As String = zsText + "关键字"
            Dim strRuleValue As String = bUseCoverWidth & "," & bGraphMaterial & "," & strModelName
            Try
                ts.Start()
                m_data.SetPropertyValue(strRuleName, strRuleValue)
                m_data.SetPropertyValue(strKeyWordName, strKeyWord)
                ts.Commit()
            Catch ex As Exception
                ts.RollBack()
            End Try
        End If
        Dim zsTypeList As List(Of Element) = Decorate.GetZsType(newDoc, classid)
        If zsTypeList Is Nothing OrElse zsTypeList.Count = 0 Then
            Return False
        End If

        Dim zsNewList As New List(Of Element)
        Dim m_zsList = GetZsType(doc, classid)
        If m_zsList IsNot Nothing Then
            zsNewList = m_zsList
        End If

        For Each type As Element In zsTypeList
            Dim bNew As Boolean = False
            Dim newType As FloorType = Nothing
            ' The thickness is read outside any Try, so each source type of the class must carry
            ' that parameter.
            Dim width = type.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble
            For Each newEle As Element In zsNewList
                If newEle.Name = type.Name Then
                    bNew = True
                    newType = newEle
                    Exit For
                End If
            Next

            If bNew Then
                If bCover Then
                    Try
                        ts.Start()
                        GeometryClass.ChangeFloorTypeWidth(newType, width)
                        CopyElemEntity(type, newType)
                        ts.Commit()
                    Catch ex As Exception
                        ts.RollBack()
                    End Try
                End If
            Else
                Dim id As ElementId = Decorate.AddZsTypeByWidth(PubModule.doc, classid, width)
                Dim newFloorType As FloorType = PubModule.doc.GetElement(id)
                Try
                    ts.Start()
                    newFloorType.Name = type.Name
                    CopyElemEntity(type, newFloorType)
                    ts.Commit()
                Catch ex As Exception
                    ts.RollBack()
                End Try
            End If
        Next
        Return True
    End Function


    '从文件复制楼板类装饰构件类型与参数数据
    Private Function SetZSRuleFloorText(classid As Integer, bCover As Boolean, dic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))) As Boolean
        ' Imports a floor-like kind from the parsed file. The kind's zsText key must be present,
        ' or the method returns False before writing anything. The rule and keyword keys are then
        ' looked up directly, so a file that has the types but lacks either key raises
        ' KeyNotFoundException out to Button1_Click.
        Dim zsText As String = DecorateForm.GetZSText(classid)
        If Not dic.ContainsKey(zsText) Then
            Return False
        End If
        Dim ts As New Transaction(PubModule.doc, "zzz")
        If zsText <> "楼板" OrElse zsText <> "底板" Then
            Dim strRuleName As String = zsText + "规则"
            Dim strKeyWordName As String = zsText + "关键字"
            Dim strRuleValue As String = dic(strRuleName).First.Value.First.Value
            Dim strKeyWord As String = dic(strKeyWordName).First.Value.First.Value
            Try
                ts.Start()
                m_data.SetPropertyValue(strRuleName, strRuleValue)
                m_data.SetPropertyValue(strKeyWordName, strKeyWord)
                ts.Commit()
            Catch ex As Exception
                ts.RollBack()
            End Try
        End If

        ' zsTypeDic maps each type name to the fields that GetElemEntity wrote for it.
        Dim zsTypeDic As Dictionary(Of String, Dictionary(Of String, String)) = dic(zsText)
        If zsTypeDic Is Nothing OrElse zsTypeDic.Count = 0 Then
            Return False
        End If
        Dim zsNewList As New List(Of Element)
        Dim m_zsList = GetZsType(doc, classid)
        If m_zsList IsNot Nothing Then
            zsNewList = m_zsList
        End If

        For Each keypair As KeyValuePair(Of String, Dictionary(Of String, String)) In zsTypeDic
            Dim bNew As Boolean = False
            Dim newType As FloorType = Nothing
            ' width is the string saved under "width"; a type entry without that key raises
            ' KeyNotFoundException here.
            Dim width = keypair.Value("width")
            For Each newEle As Element In zsNewList
                If newEle.Name = keypair.Key Then
                    bNew = True
                    newType = newEle
                    Exit For
                End If
            Next

            If bNew Then
                If bCover Then
                    Try
                        ts.Start()
                        GeometryClass.ChangeFloorTypeWidth(newType, width)
                        ' The dictionary overload of CopyElemEntity skips the first inner entry,
                        ' which is "width" in files written by GetElemEntity, and writes the rest
                        ' as properties.
                        CopyElemEntity(keypair, newType)
                        ts.Commit()
                    Catch ex As Exception
                        ts.RollBack()
                    End Try
                End If
            Else
                Dim id As ElementId = Decorate.AddZsTypeByWidth(PubModule.doc, classid, width)
                Dim newFloorType As FloorType = PubModule.doc.GetElement(id)
                Try
                    ts.Start()
                    newFloorType.Name = keypair.Key
                    CopyElemEntity(keypair, newFloorType)
                    ts.Commit()
                Catch ex As Exception
                    ts.RollBack()
                End Try
            End If
        Next
        Return True
    End Function

    '从文件复制墙类装饰构件类型与参数数据
    Private Function SetZSRuleWallText(classid As Integer, bCover As Boolean, dic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))) As Boolean
        ' Wall-like counterpart of SetZSRuleFloorText. Once the kind key is found, the rule and
        ' keyword are written; each file type is then matched by name against the current wall
        ' types and resized, filled or created as in GetWallRule.
        Dim zsText As String = DecorateForm.GetZSText(classid)
        If Not dic.ContainsKey(zsText) Then
            Return False
        End If
        Dim strRuleName As String = zsText + "规则"
        Dim strKeyWordName As String = zsText + "关键字"
        Dim strRuleValue As String = dic(strRuleName).First.Value.First.Value
        Dim strKeyWord As String = dic(strKeyWordName).First.Value.First.Value
        Dim ts As New Transaction(PubModule.doc, "zzz")
        Try
            ts.Start()
            m_data.SetPropertyValue(strRuleName, strRuleValue)
            m_data.SetPropertyValue(strKeyWordName, strKeyWord)
            ts.Commit()
        Catch ex As Exception
            ts.RollBack()
        End Try

        Dim zsTypeDic As Dictionary(Of String, Dictionary(Of String, String)) = dic(zsText)
        If zsTypeDic Is Nothing OrElse zsTypeDic.Count = 0 Then
            Return False
        End If
        Dim zsNewList As New List(Of Element)
        Dim m_zsList = GetZsType(doc, classid)
        If m_zsList IsNot Nothing Then
            zsNewList = m_zsList
        End If

        For Each keypair As KeyValuePair(Of String, Dictionary(Of String, String)) In zsTypeDic
            Dim bNew As Boolean = False
            Dim newType As WallType = Nothing
            Dim width = keypair.Value("width")
            For Each newEle As Element In zsNewList
                If newEle.Name = keypair.Key Then
                    bNew = True
                    newType = newEle
                    Exit For
                End If
            Next

            If bNew Then
                If bCover Then
                    Try
                        ts.Start()
                        GeometryClass.ChangeWallTypeWidth(newType, width)
                        CopyElemEntity(keypair, newType)
                        ts.Commit()
                    Catch ex As Exception
                        ts.RollBack()
                    End Try
                End If
            Else
                Dim id As ElementId = Decorate.AddZsTypeByWidth(PubModule.doc, classid, width)
                Dim newWallType As WallType = PubModule.doc.GetElement(id)
                Try
                    ts.Start()
                    newWallType.Name = keypair.Key
                    CopyElemEntity(keypair, newWallType)
                    ts.Commit()
                Catch ex As Exception
                    ts.RollBack()
                End Try
            End If
        Next
        Return True
    End Function

    Public Shared Function GetZsType(doc As Document, classid As Integer) As List(Of Element)
        ' Maps a decoration class id to the Revit type class that holds it and returns every
        ' element of that class in doc, not only those of the given kind. The callers' name
        ' matching therefore runs against all wall, floor, filled region or roof types; an
        ' unmapped id gives Nothing.
        Dim pType As Type = Nothing
        Select Case classid
            Case Decorate.tpClassid, Decorate.ldmClassid, Decorate.wmqjClassid, Decorate.floorClassid, Decorate.baseFloorClassid
                pType = GetType(FloorType)
            Case Decorate.tjxClassid, Decorate.nqmClassid, Decorate.qqClassid, Decorate.wqmClassid, Decorate.dlzmClassid, Decorate.lczsClassid, Decorate.dtjbClassid, Decorate.tqbwClassid,
                Decorate.zqbwClassid, Decorate.zbwClassid, Decorate.lbwClassid, Decorate.wqfsClassid, Decorate.ldmqjClassid, Decorate.jsjClassid
                pType = GetType(WallType)
            Case Decorate.jzmjClassid
                pType = GetType(FilledRegionType)
            Case Decorate.wmClassid
                pType = GetType(RoofType)
            Case Else
                Return Nothing
        End Select
        If pType IsNot Nothing Then
            ' OfClass with an element type class collects only element types of that class from
            ' the whole document.
            Dim fec As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(pType)
            Dim list As IList(Of Element) = fec.ToElements()
            Return list
        End If
        Return New List(Of Element)
    End Function

    Private Sub CopyElemEntity(copyElem As Element, elem As Element)
        ' Copies the storage entity of copyElem onto elem field by field through
        ' RevitDBOClass.SetPropertyValue against PubModule.doc, so callers invoke it while a
        ' transaction on the current model is open. The "数据集合" field holds a string map whose
        ' pairs are each written as their own property; every other field is read as a string and
        ' written under its field name.
        Dim ent As Entity = RevitDBOClass.GetPropertyEntity(copyElem)
        For i As Integer = 0 To ent.Schema.ListFields().Count - 1
            Dim strName As String = ent.Schema.ListFields()(i).FieldName
            If strName = "数据集合" Then
                Dim pField As Field = ent.Schema.GetField("数据集合")
                If pField IsNot Nothing Then
                    Dim m_dic As IDictionary(Of String, String) = ent.Get(Of IDictionary(Of String, String))(pField)
                    For Each keyvalue As KeyValuePair(Of String, String) In m_dic
                        RevitDBOClass.SetPropertyValue(elem, keyvalue.Key, keyvalue.Value, PubModule.doc)
                    Next
                End If
            Else
                Dim strValue As String = ent.Get(Of String)(ent.Schema.ListFields()(i))
                RevitDBOClass.SetPropertyValue(elem, strName, strValue, PubModule.doc)
            End If
        Next
    End Sub

    Private Sub CopyElemEntity(copyElem As KeyValuePair(Of String, Dictionary(Of String, String)), elem As Element)
        ' Imports one file type entry. The value map is walked in order and its first pair is
        ' skipped, because GetElemEntity puts "width" first and the width is applied separately;
        ' every other key is written as a property name with its value.
        Dim i As Integer = 0
        For Each keyValue As KeyValuePair(Of String, String) In copyElem.Value
            If i = 0 Then
                i += 1
                Continue For
            End If
            Dim strGuid As String = keyValue.Key
            Dim strValue As String = keyValue.Value
            RevitDBOClass.SetPropertyValue(elem, strGuid, strValue, PubModule.doc)
        Next
    End Sub

    Private Function GetElemEntity(copyElem As Element) As Dictionary(Of String, String)
        ' Flattens a type for export into one string map. "width" comes first, taken from
        ' WallType.Width for wall types and from the floor thickness parameter otherwise; then
        ' come the same entity fields that CopyElemEntity reads, with the "数据集合" pairs spread in
        ' at the top level. A type without the thickness parameter gets no "width" entry, and a
        ' key repeating an earlier one makes Add throw.
        Dim ent As Entity = RevitDBOClass.GetPropertyEntity(copyElem)
        Dim dic As New Dictionary(Of String, String)
        If TypeOf copyElem Is WallType Then
            Dim wid = CType(copyElem, WallType).Width
            ' The Double width is stored as a string through implicit conversion.
            dic.Add("width", wid)
        Else
            Try
                dic.Add("width", copyElem.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble)
            Catch ex As Exception

            End Try
        End If
        For i As Integer = 0 To ent.Schema.ListFields().Count - 1
            Dim strName As String = ent.Schema.ListFields()(i).FieldName
            If strName = "数据集合" Then
                Dim pField As Field = ent.Schema.GetField("数据集合")
                If pField IsNot Nothing Then
                    Dim m_dic As IDictionary(Of String, String) = ent.Get(Of IDictionary(Of String, String))(pField)
                    For Each keyvalue As KeyValuePair(Of String, String) In m_dic
                        dic.Add(keyvalue.Key, keyvalue.Value)
                    Next
                End If
            Else
                Dim strValue As String = ent.Get(Of String)(ent.Schema.ListFields()(i))
                dic.Add(strName, strValue)
            End If
        Next
        Return dic
    End Function

    '从工程复制过梁规则
    Private Function GetGlRule(newDoc As Document, node As TreeNode, bCover As Boolean) As Boolean
        ' Reads the 过梁 rules from the source storage into listRule and writes that list into
        ' m_data through AutoGLForm.SetGLRule. The write happens even when the list is empty; the
        ' result only reports whether any rule was found.
        Dim listRule As New List(Of BeamGLRuleData)
        Dim p_Data As DataSaveInDataStorage
        GetNewDocData(newDoc, p_Data)
        AutoGLForm.GetGlRule(p_Data, Nothing, listRule)
        AutoGLForm.SetGLRule(PubModule.doc, m_data, listRule)

        If listRule.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    '从工程复制构造柱规则
    Private Function GetGZZRule(newDoc As Document, node As TreeNode, bCover As Boolean) As Boolean
        ' Follows the same read-then-write pattern, but also copies the form settings read by
        ' GetFormSet and passes rules and settings together to SetGzzRule. Success depends on the
        ' rule list alone.
        Dim m_RuleDataList As New List(Of ColumnRuleData)
        Dim p_Data As DataSaveInDataStorage
        GetNewDocData(newDoc, p_Data)
        AutoColumnForm.GetRule(p_Data, m_RuleDataList)

        Dim m_ParaDataList As New Dictionary(Of String, Dictionary(Of String, String))
        AutoColumnForm.GetFormSet(p_Data, m_ParaDataList)
        AutoColumnForm.SetGzzRule(PubModule.doc, m_data, m_RuleDataList, m_ParaDataList)

        If m_RuleDataList.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    '从工程复制圈梁规则
    Private Function GetQLRule(newDoc As Document, node As TreeNode, bCover As Boolean) As Boolean
        Dim m_RuleDataList As New List(Of BeamQLRuleData)
        Dim p_Data As DataSaveInDataStorage
        GetNewDocData(newDoc, p_Data)
        Dim strRuleName As String = ""
        ' strRuleName is filled by AutoQLForm.GetRule from the source and handed on to SetRule for
        ' the current model.
        AutoQLForm.GetRule(p_Data, strRuleName, m_RuleDataList)

        AutoQLForm.SetRule(PubModule.doc, m_data, strRuleName, m_RuleDataList)
        If m_RuleDataList.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    '从工程复制反梁规则
    Private Function GetFLRule(newDoc As Document, node As TreeNode, bCover As Boolean) As Boolean
        ' The FL and AL variants both use BeamFLRuleData and differ only in the AutoFLForm reader
        ' and writer they call.
        Dim ListData As New List(Of BeamFLRuleData)
        Dim p_Data As DataSaveInDataStorage
        GetNewDocData(newDoc, p_Data)
        Dim name As String = ""
        AutoFLForm.GetFLRule(p_Data, Nothing, ListData)
        AutoFLForm.SetFLRuleDic(PubModule.doc, m_data, ListData)
        If ListData.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    '从工程复制暗梁规则
    Private Function GetALRule(newDoc As Document, node As TreeNode, bCover As Boolean) As Boolean
        Dim ListData As New List(Of BeamFLRuleData)
        Dim p_Data As DataSaveInDataStorage
        GetNewDocData(newDoc, p_Data)
        Dim name As String = ""
        AutoFLForm.GetALRule(p_Data, Nothing, ListData)
        AutoFLForm.SetALRuleDic(PubModule.doc, m_data, ListData)
        If ListData.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    '从文件复制过梁规则
    Private Function GetGlRuleText(node As TreeNode, dic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))) As Boolean
        ' Each entry under the node text carries its rule in the first inner value as
        ' "OpeningMin,OpeningMax,H,DTL". For example, "0,1000,120,250" gives OpeningMin 0,
        ' OpeningMax 1000, H 120 and DTL 250. Fewer than four parts, or a non-numeric part, throws
        ' out of the loop before SetGLRule runs. A present key returns True even with no entries,
        ' after an empty list has been written.
        Dim m_BeamRuleList As New List(Of BeamGLRuleData)
        If dic.ContainsKey(node.Text) Then
            For Each dicPair As KeyValuePair(Of String, Dictionary(Of String, String)) In dic(node.Text)
                Dim m_splitArr As String() = dicPair.Value.First.Value.Split(",")
                Dim glRule = New BeamGLRuleData()
                glRule.bCheck = True
                glRule.OpeningMin = CInt(m_splitArr(0).Trim)
                glRule.OpeningMax = CInt(m_splitArr(1).Trim)
                glRule.H = CInt(m_splitArr(2).Trim)
                glRule.DTL = CInt(m_splitArr(3).Trim)
                ' The text file carries no family, so the rule is stored without one.
                glRule.BeamFamily = Nothing
                m_BeamRuleList.Add(glRule)
            Next
            AutoGLForm.SetGLRule(PubModule.doc, m_data, m_BeamRuleList)
            Return True
        End If
        Return False
    End Function

    '从工程复制窗台规则
    Private Function GetCtRule(newDoc As Document, node As TreeNode, bCover As Boolean) As Boolean
        ' Same read-then-write pattern as GetGlRule, applied to the 窗台 rules through AutoCTForm.
        Dim m_BeamRuleList As New List(Of BeamCTRuleData)
        Dim p_Data As DataSaveInDataStorage
        GetNewDocData(newDoc, p_Data)
        AutoCTForm.GetCTRule(p_Data, m_BeamRuleList)
        AutoCTForm.SetCTRule(PubModule.doc, m_data, m_BeamRuleList)
        If m_BeamRuleList.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    '从文件复制窗台规则
    Private Function GetCtRuleText(node As TreeNode, dic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))) As Boolean
        ' Same four-part value layout as GetGlRuleText, with no family field to clear.
        Dim m_BeamRuleList As New List(Of BeamCTRuleData)
        If dic.ContainsKey(node.Text) Then
            For Each dicPair As KeyValuePair(Of String, Dictionary(Of String, String)) In dic(node.Text)
                Dim m_splitArr As String() = dicPair.Value.First.Value.Split(",")
                Dim ctRule = New BeamCTRuleData()
                ctRule.bCheck = True
                ctRule.OpeningMin = CInt(m_splitArr(0).Trim)
                ctRule.OpeningMax = CInt(m_splitArr(1).Trim)
                ctRule.H = CInt(m_splitArr(2).Trim)
                ctRule.DTL = CInt(m_splitArr(3).Trim)
                m_BeamRuleList.Add(ctRule)
            Next
            AutoCTForm.SetCTRule(PubModule.doc, m_data, m_BeamRuleList)
            Return True
        End If
        Return False
    End Function

    '从文件复制构造柱规则
    Private Function GetGZZRuleText(node As TreeNode, dic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))) As Boolean
        ' Entries whose key contains "构造柱规则" are settings groups, passed through whole to
        ' SetGzzRule. The rest are rules whose first inner value reads
        ' "WallWidthMin,WallWidthMax,B,H", so "0,240,240,240" gives a 0 to 240 wall width range
        ' with B 240 and H 240.
        Dim m_RuleDataList As New List(Of ColumnRuleData)
        Dim m_ParaDataList As New Dictionary(Of String, Dictionary(Of String, String))
        If dic.ContainsKey(node.Text) Then
            For Each dicPair As KeyValuePair(Of String, Dictionary(Of String, String)) In dic(node.Text)
                If dicPair.Key.Contains("构造柱规则") Then
                    m_ParaDataList.Add(dicPair.Key, dicPair.Value)
                Else
                    Dim m_splitArr As String() = dicPair.Value.First.Value.Split(",")
                    Dim newRule = New ColumnRuleData
                    newRule.bCheck = True
                    newRule.WallWidthMin = CInt(m_splitArr(0).Trim)
                    newRule.WallWidthMax = CInt(m_splitArr(1).Trim)
                    newRule.B = CInt(m_splitArr(2).Trim)
                    newRule.H = CInt(m_splitArr(3).Trim)
                    m_RuleDataList.Add(newRule)
                End If
            Next
            AutoColumnForm.SetGzzRule(PubModule.doc, m_data, m_RuleDataList, m_ParaDataList)
            Return True
        End If
        Return False
    End Function

    '从文件复制圈梁规则
    Private Function GetQLRuleText(node As TreeNode, dic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))) As Boolean
        ' Settings groups are keyed by names containing "圈梁规则". Rule entries hold six parts in the
        ' order WallWidthMin, WallWidthMax, H, B, DTL, FSIndex, so H comes before B here, while
        ' the column layout puts B first; "0,200,180,200,0,1" gives H 180 and B 200.
        Dim m_RuleDataList As New List(Of BeamQLRuleData)
        Dim m_ParaDataList As New Dictionary(Of String, Dictionary(Of String, String))
        If dic.ContainsKey(node.Text) Then
            For Each dicPair As KeyValuePair(Of String, Dictionary(Of String, String)) In dic(node.Text)
                If dicPair.Key.Contains("圈梁规则") Then
                    m_ParaDataList.Add(dicPair.Key, dicPair.Value)
                Else
                    Dim m_splitArr As String() = dicPair.Value.First.Value.Split(",")
                    Dim newRule = New BeamQLRuleData
                    newRule.bCheck = True
                    newRule.WallWidthMin = CInt(m_splitArr(0).Trim)
                    newRule.WallWidthMax = CInt(m_splitArr(1).Trim)
                    newRule.H = CInt(m_splitArr(2).Trim)
                    newRule.B = CInt(m_splitArr(3).Trim)
                    newRule.DTL = CInt(m_splitArr(4).Trim)
                    newRule.FSIndex = CInt(m_splitArr(5).Trim)
                    m_RuleDataList.Add(newRule)
                End If
            Next
            AutoQLForm.SetQlRule(PubModule.doc, m_data, m_RuleDataList, m_ParaDataList)
            Return True
        End If
        Return False
    End Function

    '从文件复制反梁规则
    Private Function GetFLRuleText(node As TreeNode, dic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))) As Boolean
        ' All rules sit in one string under the inner key "fl": records are split by "*" and
        ' fields by ",", as Name,B,H,Bottom. "L1,200,400,0*L2,250,500,0*" gives two rules, and the
        ' empty piece after the final "*" is skipped. A missing "fl" key throws; an empty string
        ' writes an empty list and still returns True.
        Dim m_RuleDataList As New List(Of BeamFLRuleData)
        If dic.ContainsKey(node.Text) Then
            Dim strRule As String = dic(node.Text)("fl").First.Value
            If strRule IsNot Nothing AndAlso strRule <> "" Then
                Dim array As String() = strRule.Split("*")
                For Each values As String In array
                    If values = "" Then
                        Continue For
                    End If
                    Dim m_newRule As New BeamFLRuleData
                    Dim s As String() = values.Split(",")
                    m_newRule.bCheck = True
                    m_newRule.Name = s(0)
                    m_newRule.B = CInt(s(1))
                    m_newRule.H = CInt(s(2))
                    m_newRule.Bottom = CInt(s(3))
                    m_newRule.BeamFamily = Nothing
                    m_RuleDataList.Add(m_newRule)
                Next
            End If
            AutoFLForm.SetFLRuleDic(PubModule.doc, m_data, m_RuleDataList)
            Return True
        End If
        Return False
    End Function

    '从文件复制暗梁规则
    Private Function GetALRuleText(node As TreeNode, dic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))) As Boolean
        ' Same layout as GetFLRuleText under the key "al", but each record has no name:
        ' "200,400,0" gives B 200, H 400 and Bottom 0.
        Dim m_RuleDataList As New List(Of BeamFLRuleData)
        If dic.ContainsKey(node.Text) Then
            Dim strRule As String = dic(node.Text)("al").First.Value
            If strRule IsNot Nothing AndAlso strRule <> "" Then
                Dim array As String() = strRule.Split("*")
                For Each values As String In array
                    If values = "" Then
                        Continue For
                    End If
                    Dim m_newRule As New BeamFLRuleData
                    Dim s As String() = values.Split(",")
                    m_newRule.bCheck = True
                    m_newRule.B = CInt(s(0))
                    m_newRule.H = CInt(s(1))
                    m_newRule.Bottom = CInt(s(2))
                    m_newRule.BeamFamily = Nothing
                    m_RuleDataList.Add(m_newRule)
                Next
            End If
            AutoFLForm.SetALRuleDic(PubModule.doc, m_data, m_RuleDataList)
            Return True
        End If
        Return False
    End Function

    '复制过梁规则数据到文件
    Public Function GetGlRuleText(ByRef m_BeamRuleList As Dictionary(Of String, Dictionary(Of String, String))) As Boolean
        ' Export counterpart. It fills the supplied map from m_data through the matching form's
        ' reader overload and reports whether anything was added; Button3_Click files the map
        ' under the node text only when this returns True.
        AutoGLForm.GetGlRule(m_data, m_BeamRuleList)
        If m_BeamRuleList.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function GetGZZRuleText(ByRef m_BeamRuleList As Dictionary(Of String, Dictionary(Of String, String))) As Boolean
        ' Reads the column rules of the current model into the supplied map for export, in
        ' whatever entry layout AutoColumnForm.GetRule produces for GetGZZRuleText to read back.
        AutoColumnForm.GetRule(m_data, m_BeamRuleList)
        If m_BeamRuleList.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function GetQLRuleText(ByRef m_BeamRuleList As Dictionary(Of String, Dictionary(Of String, String))) As Boolean
        AutoQLForm.GetRule(m_data, m_BeamRuleList)
        If m_BeamRuleList.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function GetFLRuleText(ByRef m_BeamRuleList As Dictionary(Of String, Dictionary(Of String, String))) As Boolean
        ' The FL and AL exports share the reader class, each calling its own AutoFLForm overload
        ' on m_data.
        AutoFLForm.GetFLRule(m_data, m_BeamRuleList)
        If m_BeamRuleList.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function GetALRuleText(ByRef m_BeamRuleList As Dictionary(Of String, Dictionary(Of String, String))) As Boolean
        AutoFLForm.GetALRule(m_data, m_BeamRuleList)
        If m_BeamRuleList.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    '复制窗台规则数据到文件
    Public Function GetCtRuleText(ByRef pBeamRuleList As Dictionary(Of String, Dictionary(Of String, String))) As Boolean
        AutoCTForm.GetCTRule(m_data, pBeamRuleList)
        If pBeamRuleList.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Sub GetNewDocData(newDoc As Document, ByRef p_data As DataSaveInDataStorage)
        ' Builds a storage accessor for another open document inside a transaction on that
        ' document. On failure the transaction is rolled back, the error is swallowed and p_data
        ' keeps its incoming value, which for every caller here is a fresh, unassigned local.
        Dim t As New Transaction(newDoc, "获取数据集")
        Try
            t.Start()
            p_data = New DataSaveInDataStorage(newDoc)
            t.Commit()
        Catch ex As Exception
            t.RollBack()
        End Try
    End Sub

    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        ' Setting Checked on a child raises AfterCheck for that child as well, so a check or
        ' uncheck spreads through every level below the clicked node.
        For Each node As TreeNode In e.Node.Nodes
            node.Checked = e.Node.Checked
        Next
    End Sub

    '导出数据到文件
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Exports the checked kinds of the current model into one JSON file that Button1_Click can
        ' import later.
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.Title = "导出数据传输文件"
        saveFileDialog1.FileName = "数据传输文件"
        saveFileDialog1.Filter = "数据传输文件(*.txt) |*.txt"

        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim m_chooseList As New List(Of TreeNode)
            For Each node As TreeNode In TreeView1.Nodes(0).Nodes
                For Each m_node As TreeNode In node.Nodes
                    If m_node.Checked Then
                        m_chooseList.Add(m_node)
                    End If
                Next
            Next
            Dim listYes As New List(Of String)

            ' For decoration kinds, GetZSRuleText fills dic directly, under zsText and the rule
            ' and keyword names. Rule kinds are gathered into their own map and added under the
            ' node text only when non-empty.
            Dim dic As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))
            For Each node As TreeNode In m_chooseList
                Select Case node.Text
                    Case "楼板"
                        ' A kind already present in dic is skipped, so a node text reached twice
                        ' is exported once instead of making Add throw.
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetZSRuleText(Decorate.floorClassid, dic) Then
                            listYes.Add(node.Text)
                        End If
                    Case "底板"
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetZSRuleText(Decorate.baseFloorClassid, dic) Then
                            listYes.Add(node.Text)
                        End If
                    Case "天棚"
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetZSRuleText(Decorate.tpClassid, dic) Then
                            listYes.Add(node.Text)
                        End If
                    Case "楼地面"
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetZSRuleText(Decorate.ldmClassid, dic) Then
                            listYes.Add(node.Text)
                        End If
                    Case "踢脚"
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetZSRuleText(Decorate.tjxClassid, dic) Then
                            listYes.Add(node.Text)
                        End If
                    Case "内墙面"
                        If GetZSRuleText(Decorate.nqmClassid, dic) Then
                            listYes.Add(node.Text)
                        End If
                    Case "墙裙"
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetZSRuleText(Decorate.qqClassid, dic) Then
                            listYes.Add(node.Text)
                        End If
                    Case "楼面起卷"
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetZSRuleText(Decorate.ldmqjClassid, dic) Then
                            listYes.Add(node.Text)
                        End If
                    Case "过梁规则"
                        Dim dic1 As New Dictionary(Of String, Dictionary(Of String, String))
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetGlRuleText(dic1) Then
                            listYes.Add(node.Text)
                            dic.Add(node.Text, dic1)
                        End If
                    Case "窗台规则"
                        Dim dic1 As New Dictionary(Of String, Dictionary(Of String, String))
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetCtRuleText(dic1) Then
                            listYes.Add(node.Text)
                            dic.Add(node.Text, dic1)
                        End If
                    Case "构造柱规则"
                        Dim dic1 As New Dictionary(Of String, Dictionary(Of String, String))
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetGZZRuleText(dic1) Then
                            listYes.Add(node.Text)
                            dic.Add(node.Text, dic1)
                        End If
                    Case "圈梁规则"
                        Dim dic1 As New Dictionary(Of String, Dictionary(Of String, String))
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetQLRuleText(dic1) Then
                            listYes.Add(node.Text)
                            dic.Add(node.Text, dic1)
                        End If
                    Case "反梁规则"
                        Dim dic1 As New Dictionary(Of String, Dictionary(Of String, String))
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetFLRuleText(dic1) Then
                            listYes.Add(node.Text)
                            dic.Add(node.Text, dic1)
                        End If
                    Case "暗梁规则"
                        Dim dic1 As New Dictionary(Of String, Dictionary(Of String, String))
                        If dic.ContainsKey(node.Text) Then
                            Continue For
                        End If
                        If GetALRuleText(dic1) Then
                            listYes.Add(node.Text)
                            dic.Add(node.Text, dic1)
                        End If
                End Select
            Next
            ' Json.NET writes the nested dictionaries as nested JSON objects with the keys as
            ' property names, the shape that Button1_Click deserialises; an existing file at the
            ' path is overwritten.
            Dim strJsonData As String = JsonConvert.SerializeObject(dic)
            Dim filepath As String = saveFileDialog1.FileName
            File.WriteAllText(filepath, strJsonData)
            ' Only kinds that produced data are listed. Selected kinds with nothing to export are
            ' left out of both the file and the message without notice.
            Dim strYes As String = ""
            For i = 0 To listYes.Count - 1
                If i = listYes.Count - 1 Then
                    strYes &= listYes(i)
                Else
                    strYes &= listYes(i) & "、"
                End If
            Next
            MessageBox.Show("保存成功：" & strYes, "提示")
        End If

    End Sub
End Class
