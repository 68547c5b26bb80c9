' Loads an encrypted XML file of URL type entries into a shared list and answers lookups against
' it. InitData reads the file via ReadFromFile, decrypts it, and turns each /xml/UrlType element
' into a UrlTypeModel, with ReadAuthorize filling its authorization map. GetModel and
' GetDefaultModel then search UrlTypeList in load order.
Imports System.IO
Imports System.Xml
Imports FENLALIO.Model
Friend NotInheritable Class UrlType


    Public Shared Property UrlTypeList As List(Of UrlTypeModel)

    ''' <summary>
    ''' 初始化加载读取urltype.xml
    ''' </summary>
    Public Shared Sub InitData(path As String)
        ' Clearing instead of replacing keeps the same list instance, so a reload does not
        ' accumulate entries and references already held see the new data.
        If UrlTypeList Is Nothing Then UrlTypeList = New List(Of UrlTypeModel)() Else UrlTypeList.Clear()
        Dim tuple As Tuple(Of Boolean, String) = ReadFromFile(path)
        If (Not tuple.Item1) Then
            LogClass.Writer(String.Format("【Error 日志】{0}初始化化加载读取{1}失败！", vbCrLf, path))
        End If
        ' Decrypt must yield well-formed XML, otherwise LoadXml throws an XmlException.
        Dim xmlData As String = DEncrypt.Decrypt(tuple.Item2)

        Dim xmlDoc As New XmlDocument()
        xmlDoc.LoadXml(xmlData)
        ' 选择所有<UrlType>节点
        Dim nodes As XmlNodeList = xmlDoc.SelectNodes("/xml/UrlType")
        For Each node As XmlElement In nodes
            Dim model As New UrlTypeModel()
            If node.HasAttribute("url") Then
                model.Url = node.GetAttribute("url")
            End If
            If node.HasAttribute("typeId") Then
                ' A non-numeric typeId makes CInt throw, which aborts the load with only the
                ' earlier entries left in the list.
                model.typeId = CInt(node.GetAttribute("typeId"))
            End If
            If node.HasAttribute("ID") Then
                model.ID = node.GetAttribute("ID")
            End If
            If node.HasAttribute("Key") Then
                model.Key = node.GetAttribute("Key")
            End If
            If node.HasAttribute("Default") Then
                ' Only the exact text 1 marks a default; any other value sets IsDefault to False.
                model.IsDefault = (node.GetAttribute("Default") = "1")
            End If
            If node.HasAttribute("YunRuleAPIUrl") Then
                model.YunRuleAPIUrl = node.GetAttribute("YunRuleAPIUrl")
            End If

            If node.HasAttribute("OnlineFamilyLibraryUrl") Then
                model.OnlineFamilyLibraryUrl = node.GetAttribute("OnlineFamilyLibraryUrl")
            End If

            ' SortValue is comma-separated; each part is parsed as LockToolTypesEnum and appended
            ' in order, and parts that fail to parse are skipped.
            Dim element As XmlElement = CType(node.SelectSingleNode("SortLock"), XmlElement)
            If element IsNot Nothing AndAlso element.HasAttribute("SortValue") Then
                Dim sortValue As LockToolTypesEnum = LockToolTypesEnum.未知
                For Each tmp In element.GetAttribute("SortValue").Split(","c)
                    If [Enum].TryParse(tmp, sortValue) Then
                        model.SortLockList.Add(sortValue)
                    End If
                Next
            End If

            Dim node1 = node.SelectSingleNode("Authorize")
            model.AuthorizeDic = ReadAuthorize(node1)
            UrlTypeList.Add(model)
        Next
    End Sub

    ''' <summary>
    ''' Maps each Authorize child's name attribute, parsed as SpecialtyProductEnum, to its code
    ''' attribute, and a Nothing node gives an empty dictionary. When two children name the same
    ''' product with codes X then Y, the entry ends as Y.
    ''' </summary>
    Private Shared Function ReadAuthorize(node As XmlElement) As Dictionary(Of SpecialtyProductEnum, String)
        Dim authorizeDic As New Dictionary(Of SpecialtyProductEnum, String)()
        If Not node Is Nothing Then
            Dim product As SpecialtyProductEnum = SpecialtyProductEnum.未知
            Dim code As String = String.Empty
            For Each xe As Object In node.ChildNodes
                If xe.HasAttribute("name") Then
                    [Enum].TryParse([xe].GetAttribute("name"), product)
                End If
                If xe.HasAttribute("code") Then
                    code = [xe].GetAttribute("code")
                End If
                ' Indexer assignment avoids the ArgumentException that Add would throw on a
                ' repeated key.
                If (authorizeDic.ContainsKey(product)) Then
                    authorizeDic(product) = code
                Else
                    authorizeDic.Add(product, code)
                End If
            Next
        End If
        Return authorizeDic
    End Function

    ''' <summary>
    ''' 建议采用 按 key 获取版本
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetModel(typeId As Integer) As UrlTypeModel
        ' Returns the first entry whose typeId matches, or Nothing; creating an empty list first
        ' lets it run before InitData without throwing.
        If UrlTypeList Is Nothing Then UrlTypeList = New List(Of UrlTypeModel)
        Dim model As UrlTypeModel = Nothing
        For Each item In UrlTypeList
            If item.typeId = typeId Then
                model = item
                Exit For
            End If
        Next
        Return model
    End Function

    Public Shared Function GetDefaultModel(typeId As Integer) As UrlTypeModel
        If UrlTypeList Is Nothing Then UrlTypeList = New List(Of UrlTypeModel)
        ' A default entry wins over the argument: with entries (typeId 1, default) and (typeId 2),
        ' asking for 2 returns the typeId 1 entry, because typeId is searched only when no entry
        ' is marked default.
        Dim model As UrlTypeModel = UrlTypeList.Find(Function(x) x.IsDefault = True)
        If model Is Nothing Then
            For Each item In UrlTypeList
                If item.typeId = typeId Then
                    model = item
                    Exit For
                End If
            Next
        End If
        Return model
    End Function

    ''' <summary>
    ''' Any exception, such as a missing file or denied access, is written to the console and
    ''' returned as False with empty text instead of propagating.
    ''' </summary>
    Private Shared Function ReadFromFile(filePath As String) As Tuple(Of Boolean, String)
        Try
            Using fileStream As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                Using reader As New StreamReader(fileStream)
                    Return New Tuple(Of Boolean, String)(True, reader.ReadToEnd())
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine($"读取文件时出现错误: {ex.Message}")
            Return New Tuple(Of Boolean, String)(False, String.Empty)
        End Try
    End Function

End Class
