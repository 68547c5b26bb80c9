' Holds one single project within a ProjectDocument: its name, ID, calculation digits, price
' identifiers and default physical grouping, plus the ordered set of kind projects beneath it.
' Kind projects live in two private collections kept in step: a list that fixes display and export
' order, and a dictionary keyed by ID for lookups. Add, insert, remove and clear update both.
' Kind-project names need only be unique inside this single project, while IDs are checked and
' allocated across every single project of the owning document. XML, Excel and LORVEVIA output
' walk the list in order and let each kind project write its own part.
Imports System.Collections.ObjectModel
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.AzEnum

Namespace AzData
    ''' <summary>
    ''' 单项工程数据类。
    ''' </summary>
    Partial Public Class SingleProject

        ''' <summary>
        ''' 获取当前单项工程下的所有分项工程数据集合。
        ''' </summary>
        Private ReadOnly lisKindProject As List(Of KindProjectBase) = New List(Of KindProjectBase)
        ''' <summary>
        ''' 按照分项工程ID映射分项工程的哈希字典集合。
        ''' </summary>
        Private ReadOnly dicKindProject As New Dictionary(Of Byte, KindProjectBase)

        ''' <summary>
        ''' Assigned only by the constructor; nothing in this class checks it against other single
        ''' projects.
        ''' </summary>
        Private _id As UInt16
        ''' <summary>
        ''' Read and written through CalcDigit, whose setter ignores values above 5 instead of
        ''' throwing.
        ''' </summary>
        Private _calcDigit As Byte = 2
        Private _convertCalcDigit As Byte = 4
        Private _name As String = "单项工程"
        ''' <summary>
        ''' Nothing or empty means "inherit": the MaterialPrice getter then returns the document's
        ''' value instead.
        ''' </summary>
        Private _materialPrice As String = Nothing
        Private _machineryPrice As String = Nothing

        Private ReadOnly _projectDocument As ProjectDocument
        ''' <summary>
        ''' Wraps lisKindProject rather than copying it, so callers see every later add, insert,
        ''' swap and removal while being unable to modify the list themselves.
        ''' </summary>
        Private ReadOnly _kindProjectItem As New ReadOnlyCollection(Of KindProjectBase)(lisKindProject)
        ''' <summary>
        ''' Overwritten to TYPE by the constructor, so NONE only lasts until construction finishes.
        ''' </summary>
        Private _defaultGroupLevel As AzPhysicalGroupLevel = AzPhysicalGroupLevel.NONE
        ''' <summary>
        ''' Maps a grouping level to a scheme string that DefaultGroupSumParam parses; the
        ''' constructor seeds LAYER and TYPE entries.
        ''' </summary>
        Private ReadOnly _defaultGroupLevelDiction As New Dictionary(Of AzPhysicalGroupLevel, String)

        ''' <summary>
        ''' 获取当前工程项目默认的物理分组方案字典集合。
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property DefaultGroupLevelDiction As Dictionary(Of AzPhysicalGroupLevel, String)
            Get
                ' The live dictionary is returned, so callers can add or replace schemes and
                ' DefaultGroupSumParam will pick them up.
                Return _defaultGroupLevelDiction
            End Get
        End Property

        ''' <summary>
        ''' 获取当前单项工程的ID值，必须满足1~65535的任何正整数。
        ''' </summary>
        Public ReadOnly Property ID As UInt16
            Get
                Return _id
            End Get
        End Property

        ''' <summary>
        ''' 获取或者设置当前单项工程名称，要求不能为空且要求在工程文档类中唯一。
        ''' </summary>
        ''' <exception cref="Exception"></exception>
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                ' Trimming happens before both checks, so "  A  " is stored as "A" and compared as
                ' "A".
                value = value.Trim()
                If String.IsNullOrEmpty(value) Then Throw New Exception("单项工程名称不能为空值！")

                ' IsNameExist skips this object, so re-assigning the current name succeeds.
                If IsNameExist(value) Then
                    Throw New Exception($"当前工程文档对象中已存在名为""{value}""的单项工程。")
                End If

                _name = value
            End Set
        End Property


        ''' <summary>
        ''' 获取当前单项对象所属的工程项目文档类。
        ''' </summary>
        Public ReadOnly Property ProjectDocument As ProjectDocument
            Get
                Return _projectDocument
            End Get
        End Property
        ''' <summary>
        ''' 获取当前单项工程对象下的所有分项工程对象集合。从0开始索引。
        ''' </summary>
        Public ReadOnly Property KindProjectItem As ReadOnlyCollection(Of KindProjectBase)
            Get
                Return _kindProjectItem
            End Get
        End Property

        ''' <summary>
        ''' 获取或者设置单项工程内构件计算方式，0：按中心线计算，1：按外边线计算，2：按内边线计算，设置值要求必须在0~5之间。
        ''' </summary>
        Public Property CalcDigit As Byte
            Get
                Return _calcDigit
            End Get
            Set(value As Byte)
                ' Values above 5 are dropped silently and the previous value stays; compare
                ' ConvertCalcDigit, which throws instead.
                If value > 5 Then Return
                _calcDigit = value
            End Set
        End Property

        ''' <summary>
        ''' 获取或者设置单项工程内构件工程量计算精度值，默认保留4位小数，要求设置值不能超过5位。
        ''' </summary>
        Public Property ConvertCalcDigit As Byte
            Get
                Return _convertCalcDigit
            End Get
            Set(value As Byte)
                ' Accepts 0 through 5; 6 or more raises an exception and leaves the old value.
                If value < 6 Then
                    _convertCalcDigit = value
                Else
                    Throw New Exception("换算构件工程量保留位数不得超过5位！")
                End If
            End Set
        End Property

        ''' <summary>
        ''' 获取或者设置当前单项工程的材料信息价标识。如果此处设置空值（Nothing）或者不设置任何标识，则在输出至计价软件时将与工程文档设置标识保持一致。
        ''' </summary>
        ''' <exception cref="Exception"></exception>
        Public Property MaterialPrice As String
            Get
                ' An unset local value (Nothing or empty) falls back to the document's identifier,
                ' so a value set on the document shows through here.
                If String.IsNullOrEmpty(_materialPrice) Then
                    Return ProjectDocument.MaterialPrice
                End If

                Return _materialPrice
            End Get
            Set(value As String)
                ' Empty input is rejected, so once a local value is set the setter cannot restore
                ' the fallback to the document.
                If String.IsNullOrEmpty(value) Then Throw New Exception("单项工程信息价不能为空值！")
                _materialPrice = value
            End Set
        End Property

        ''' <summary>
        ''' 获取或者设置当前单项工程的机械台班标识。如果此处设置空值（Nothing）或者不设置任何标识，则在输出至计价软件时将与工程文档设置标识保持一致。
        ''' </summary>
        ''' <exception cref="Exception"></exception>
        Public Property MachineryPrice As String
            Get
                ' Same fallback rule as MaterialPrice: an unset local value defers to the
                ' document's machinery identifier.
                If String.IsNullOrEmpty(_machineryPrice) Then
                    Return ProjectDocument.MachineryPrice
                End If

                Return _machineryPrice
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then Throw New Exception("单项工程机械台班不能为空值！")
                _machineryPrice = value
            End Set
        End Property

        ''' <summary>
        ''' 获取或者设置当前单项工程输出至计价文件的默认物理分组方式。方案类型为枚举量形式。
        ''' 当计算完毕所有构件对象后，可以依据此属性调用物理分组集合的GroupData数据。
        ''' </summary>
        Public Property DefaultGroupLevel As AzPhysicalGroupLevel
            Get
                Return _defaultGroupLevel
            End Get
            Set(value As AzPhysicalGroupLevel)
                _defaultGroupLevel = value
            End Set
        End Property

        ''' <summary>
        ''' 为当前单项工程新增分项工程。
        ''' </summary>
        ''' <param name="name">分项工程名称。</param>
        ''' <param name="specialityCategory">分项工程所属的专业类别，以AzSpecialityCategory枚举量形式表示。</param>
        ''' <param name="kindProjId">分项工程ID。可选填。如果不填则自动选择下一个ID索引；如果填写则必须填写1~255之间的正整数。如果该ID已被使用，则同样自动选择下一个索引。</param>
        ''' <returns></returns>
        ''' <exception cref="Exception"></exception>
        Public Function AddKindProject(name As String,
                         specialityCategory As AzSpecialityCategory,
                         Optional kindProjId As Byte = 0) As KindProjectBase
            ' Name uniqueness is checked only within this single project, while the ID check below
            ' uses the Byte overload and scans every single project in the document.
            name = name.Trim()
            If IsKindProjectExist(name) Then
                Throw New Exception($"新建分项工程失败，当前单项工程已存在名为""{name}""分项工程。")
            End If

            ' An ID of 0, or one already used anywhere in the document, is replaced by the next
            ' free ID; e.g. requesting 3 when 3 exists and the largest ID is 7 yields 8.
            If kindProjId = 0 OrElse IsKindProjectExist(kindProjId) Then
                kindProjId = GetNextKindProjectId()
            End If

            ' CreateKindProject repeats the ID check, but the ID is already resolved here and the
            ' new object is not yet registered, so it keeps this value.
            Dim kindProjData = CreateKindProject(specialityCategory, kindProjId)
            kindProjData.Name = name
            ' Adding to both collections keeps them in step; the dictionary key is unique because
            ' IDs are allocated document-wide.
            lisKindProject.Add(kindProjData)
            dicKindProject.Add(kindProjData.ID, kindProjData)
            Return kindProjData
        End Function
        ''' <summary>
        ''' 清空当前单项工程下的所有内容。
        ''' </summary>
        Public Sub Clear()

            ' Each kind project clears its own contents before both collections are emptied; the
            ' kind projects themselves are dropped.
            For Each kvpKindProjData In dicKindProject
                kvpKindProjData.Value.Clear(False)
            Next

            lisKindProject.Clear()
            dicKindProject.Clear()
        End Sub

        ''' <summary>
        ''' 获取指定楼层索引的“第XX层”的文本名称。
        ''' </summary>
        Public Overridable Function GetFloorName(floorId As SByte) As String
            ' Example: floorId 3 gives "第3层" and -1 gives "第-1层"; overridable for other naming
            ' schemes.
            Return "第" & floorId.ToString & "层"
        End Function

        ''' <summary>
        ''' 获取当前单项工程中具有指定ID的分项工程对象。无论该分项工程是否锁定逻辑构件或者物理分组都可以获取到。
        ''' </summary>
        ''' <param name="kindProjId">分项工程对象的ID。该值必须在1~255之间。</param>
        Public Function GetKindProject(kindProjId As Byte) As KindProjectBase
            Dim data As KindProjectBase = Nothing
            ' A dictionary lookup, so the call stays fast regardless of how many kind projects
            ' exist.
            If dicKindProject.TryGetValue(kindProjId, data) Then
                Return data
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' 获取当前单项工程下指定分项工程名称对应的分项工程对象。
        ''' </summary>
        ''' <param name="name">分项工程名称。</param>
        ''' <returns></returns>
        Public Function GetKindProject(name As String) As KindProjectBase
            ' An exact comparison in list order; stored names are trimmed, so an argument with
            ' surrounding spaces will not match.
            For Each kindProj In lisKindProject
                If kindProj.Name = name Then Return kindProj
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 新建分项工程并插入到给定分项工程之后。给定分项工程必须是存在于当前单项工程的分项工程。
        ''' 成功插入则返回插入的分项工程数据。
        ''' </summary>
        ''' <param name="curKindProject">指定的分项工程数据。</param>
        ''' <param name="name">待插入的分项工程名。该名称不能为空值。</param>
        ''' <param name="specialityCategory">新建分项工程的专业类别。该枚举量形式表示。</param>
        ''' <returns></returns>
        ''' <exception cref="Exception"></exception>
        Public Function InsertKindProject(curKindProject As KindProjectBase, name As String, specialityCategory As AzSpecialityCategory) As KindProjectBase
            ' Membership is checked by list position, and the same index fixes where the new item
            ' goes.
            Dim index As Integer = lisKindProject.IndexOf(curKindProject)
            If index < 0 Then Throw New Exception("给定的分项工程""curKindProject""不属于当前单项工程！")
            If String.IsNullOrWhiteSpace(name) Then Throw New Exception("待插入的分项工程名称不能为空！")
            If IsKindProjectExist(name.Trim()) Then
                Throw New Exception($"插入分项工程失败，当前单项工程已存在名为""{name.Trim()}""分项工程。")
            End If

            '新建的分项工程
            Dim kindProj As KindProjectBase = CreateKindProject(specialityCategory)
            kindProj.Name = name.Trim()
            ' Placed directly after the given item: for [A, B, C] with B at index 1, inserting at
            ' 2 gives [A, B, New, C].
            lisKindProject.Insert(index + 1, kindProj)
            dicKindProject.Add(kindProj.ID, kindProj)
            Return kindProj
        End Function

        ''' <summary>
        ''' 获取当前单项工程对象所属的工程文档中，是否已存在名为“name”的单项工程对象。
        ''' </summary>
        ''' <param name="name">单项工程名称。</param>
        ''' <returns></returns>
        Public Function IsNameExist(name As String) As Boolean
            For Each singleProj In Me.ProjectDocument.SingleProjectItem
                ' Skipping itself lets a single project keep or re-set its own name without a
                ' false conflict.
                If singleProj.Equals(Me) Then Continue For
                If singleProj.Name = name Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' 获取当前单项工程中是否已存在给定“name”名称的分项工程。
        ''' </summary>
        ''' <param name="name">分项工程名称</param>
        ''' <returns></returns>
        Public Function IsKindProjectExist(name As String) As Boolean
            ' A linear scan by name; the ID-based overload of the same name is a different,
            ' document-wide check.
            For Each kindProj In lisKindProject
                If kindProj.Name = name Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' 交换当前单项工程的给定的2个分项工程的索引位置。如果交换成功则返回True，否则返回False。
        ''' </summary>
        ''' <param name="kindProject1">要交换的第1个分项工程。该分项工程必须属于当前单项工程。</param>
        ''' <param name="kindProject2">要交换的第2个分项工程。该分项工程必须属于当前单项工程。</param>
        ''' <returns></returns>
        Public Function SwopKindProject(kindProject1 As KindProjectBase, kindProject2 As KindProjectBase) As Boolean
            ' Ownership is judged from each kind project's SingleProject property; the list
            ' lookups below still return False if an item is missing from the list.
            If kindProject1.SingleProject.Equals(Me) = False Then
                Throw New Exception("参数""kindProject1""不属于当前单项工程！")
            End If
            If kindProject2.SingleProject.Equals(Me) = False Then
                Throw New Exception("参数""kindProject2""不属于当前单项工程！")
            End If
            If kindProject1.Equals(kindProject2) Then Return False

            Dim index1 As Integer = lisKindProject.IndexOf(kindProject1)
            If index1 < 0 Then Return False

            Dim index2 As Integer = lisKindProject.IndexOf(kindProject2)
            If index2 < 0 Then Return False

            '先直接移除
            lisKindProject.Remove(kindProject1)
            lisKindProject.Remove(kindProject2)

            ' The lower index is filled first, so the higher index is valid again: [A, B, C, D]
            ' swapping B(1) and D(3) becomes [A, C], then [A, D, C], then [A, D, C, B].
            If index1 < index2 Then
                lisKindProject.Insert(index1, kindProject2)
                lisKindProject.Insert(index2, kindProject1)
            Else
                ' Mirror case with kindProject1 later in the list: kindProject1 goes into the
                ' lower slot index2 first, then kindProject2 into index1.
                lisKindProject.Insert(index2, kindProject1)
                lisKindProject.Insert(index1, kindProject2)
            End If

            ' The dictionary is keyed by ID, not position, so it needs no update after a swap.
            Return True
        End Function


        ''' <summary>
        ''' 将当前单项工程对象的描述信息输出为字符串（String）类型数据。主要在调试信息输出预览中使用。
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function ToString() As String
            ' Example: a project named "单项工程" with ID 1 and three kind projects gives
            ' "单项工程(1)，Count = 3".
            Return _name & "(" & _id.ToString() & ")，" &
                   "Count = " & lisKindProject.Count.ToString()
        End Function

        Protected Friend Sub New(id As UInt16, ByRef projectDoc As ProjectDocument)
            If projectDoc Is Nothing Then Throw New Exception("构造函数所需的参数""projectDoc""不能为Nothing(C#为null)")
            _id = id
            _projectDocument = projectDoc
            ' Scheme format: commas separate groups, "|" separates parameters within a group, and
            ' "*" separates a QuantityGroupType name from its value, which may be empty.
            _defaultGroupLevelDiction.Add(AzPhysicalGroupLevel.LAYER, "Floor*,System*")
            _defaultGroupLevelDiction.Add(AzPhysicalGroupLevel.TYPE, "Property*构件名称,System*")
            _defaultGroupLevel = AzPhysicalGroupLevel.TYPE
        End Sub

        ''' <summary>
        ''' 获取当前单项工程下的默认物理分组方式集合。具体由_defaultGroupLevelDiction字典类和_defaultGroupLevel枚举量值共同配置及决定。
        ''' </summary>
        ''' <returns></returns>
        Protected Friend Function DefaultGroupSumParam() As ReadOnlyCollection(Of ReadOnlyCollection(Of Document.PhysicalGroupParameter))
            Dim value As String = String.Empty
            ' A level with no entry, such as NONE unless a caller adds one, leaves value empty and
            ' the method returns Nothing.
            If _defaultGroupLevelDiction.ContainsKey(DefaultGroupLevel) Then value = _defaultGroupLevelDiction(DefaultGroupLevel)

            If Not String.IsNullOrEmpty(value) Then
                Dim items() As String = value.Split(","c)
                Dim eType As QuantityGroupType = Nothing
                Dim lis As New List(Of ReadOnlyCollection(Of Document.PhysicalGroupParameter))(items.Length)

                For Each groupString In items
                    ' Each comma-separated piece becomes one group; "Property*构件名称,System*" gives
                    ' two groups of one parameter each.
                    Dim singles() As String = groupString.Split("|"c)
                    Dim ps(singles.Length - 1) As Document.PhysicalGroupParameter

                    For iPara As Integer = 0 To singles.Length - 1
                        ' Every piece must contain "*", otherwise paras(1) is out of range;
                        ' "System*" splits into "System" and an empty value.
                        Dim paras() As String = singles(iPara).Split("*"c)
                        ' On a failed parse, TryParse leaves eType at the enum's default value, so
                        ' the parameter gets that type.
                        [Enum].TryParse(Of QuantityGroupType)(paras(0), eType)
                        ps(iPara) = New Document.PhysicalGroupParameter(eType, paras(1))
                    Next
                    lis.Add(New ReadOnlyCollection(Of Document.PhysicalGroupParameter)(ps))
                Next

                Return New ReadOnlyCollection(Of ReadOnlyCollection(Of Document.PhysicalGroupParameter))(lis)
            End If

            Return Nothing
        End Function

        Protected Friend Overridable Function WriteToXml(nodeParent As Xml.XmlElement) As Xml.XmlElement
            ' Elements are created from nodeParent's owner document, so nodeParent must already
            ' belong to one.
            Dim e As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("ProjectSingle")
            e.SetAttribute("Name", Me.Name)
            e.SetAttribute("ID", Me.ID.ToString())
            e.SetAttribute("CalcDigit", Me.CalcDigit.ToString)
            e.SetAttribute("ConvertCalcDigit", Me.ConvertCalcDigit.ToString)
            ' The getters are used, so when no local price is set the document's inherited
            ' identifier is written.
            e.SetAttribute("MaterialPrice", Me.MaterialPrice)
            e.SetAttribute("MachineryPrice", Me.MachineryPrice)
            ' Passed to a String parameter, the enum goes through VB's implicit conversion and is
            ' stored as its underlying number.
            e.SetAttribute("DefaultGroupLevel", Me.DefaultGroupLevel)

            '写入所有分项工程信息
            Dim nodeKindProj As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("ProjectKindItem")
            For Each kindProj In Me.lisKindProject
                kindProj.WriteToXml(nodeKindProj)
            Next
            ' The ProjectKindItem wrapper is appended even when there are no kind projects.
            e.AppendChild(nodeKindProj)

            If e.ChildNodes.Count > 0 Then nodeParent.AppendChild(e)
            Return e
        End Function

        Protected Overridable Function CreateKindProject(specialityCategory As AzSpecialityCategory,
                                            Optional kindProjId As Byte = 0) As KindProjectBase
            ' Resolves a missing or taken ID the same way as AddKindProject, which lets
            ' InsertKindProject pass no ID.
            If kindProjId = 0 OrElse IsKindProjectExist(kindProjId) Then
                kindProjId = GetNextKindProjectId()
            End If

            ' Only three speciality categories map to concrete kind-project classes; any other
            ' category throws.
            Select Case specialityCategory
                Case AzSpecialityCategory.电气工程
                    Return New ElectricKindProject(Me, kindProjId)

                Case AzSpecialityCategory.水暖工程
                    Return New PlumbingKindProject(Me, kindProjId)

                Case AzSpecialityCategory.通风空调
                    Return New HvacKindProject(Me, kindProjId)

                Case Else
                    Throw New Exception($"无法为""{specialityCategory.ToString}""专业类别创建分项工程！")
            End Select
        End Function

        ''' <summary>
        ''' Gaps are not reused: with IDs {1, 2, 5} across the document the result is 6. When the
        ''' highest ID is 255, the sum 256 does not fit the Byte return type.
        ''' </summary>
        Protected Function GetNextKindProjectId() As Byte
            Dim maxId As Byte = 0
            For Each singleProj In Me.ProjectDocument.SingleProjectItem
                For Each kindProj In singleProj.KindProjectItem
                    If kindProj.ID > maxId Then maxId = kindProj.ID
                Next
            Next

            Return maxId + 1
        End Function

        Protected Function IsKindProjectExist(id As Byte) As Boolean
            For Each singleProj In Me.ProjectDocument.SingleProjectItem
                ' Scans every single project in the document, so an ID counts as taken even if
                ' another single project owns it.
                If singleProj.GetKindProject(id) Is Nothing = False Then Return True
            Next
            Return False
        End Function

        Friend Function RemoveKindProject(ByVal kindProjData As KindProjectBase) As Boolean
            If kindProjData.SingleProject.Equals(Me) = False Then
                Throw New Exception("方法参数""kindProjData""所属的单项工程与当前单项工程对象不一致！")
            End If

            ' AndAlso means the dictionary entry is removed only if the list removal succeeded; an
            ' item absent from the list returns False.
            If lisKindProject.Remove(kindProjData) AndAlso dicKindProject.Remove(kindProjData.ID) Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Each kind project writes into the same workbook, in list order.
        ''' </summary>
        Friend Sub WriteToExcel(workBook As DevExpress.Spreadsheet.Workbook, exportArgs As RaldaZa.AzBase3D.EventArg.ExportExcelArgs,
                                          hashExportKindProjData As HashSet(Of KindProjectBase))
            '未指定要导出的分项工程集合，则导出所有分项工程
            If hashExportKindProjData Is Nothing Then
                For Each kindProj In lisKindProject
                    kindProj.WriteToExcel(workBook, exportArgs)
                Next
            Else
                ' The set only filters; output order still follows the list, not the set.
                For Each kindProj In lisKindProject
                    If hashExportKindProjData.Contains(kindProj) = False Then Continue For
                    kindProj.WriteToExcel(workBook, exportArgs)
                Next
            End If
        End Sub

        Friend Sub WriteToLORVEVIA(nodeXml As Xml.XmlElement, hashExportKindProjData As HashSet(Of KindProjectBase))
            Dim nodeSingle As Xml.XmlElement = nodeXml.OwnerDocument.CreateElement("dxgc")
            nodeSingle.SetAttribute("mc", Me.Name)

            '默认导出为安装工程
            Dim nodeProject As Xml.XmlElement = nodeXml.OwnerDocument.CreateElement("dwgc")
            ' These attribute values are fixed and do not depend on the kind projects'
            ' specialities.
            nodeProject.SetAttribute("mc", "安装工程")
            nodeProject.SetAttribute("zylb", "安装")
            nodeProject.SetAttribute("dispzylb", "17安装")

            '未指定要导出的分项工程集合，则导出所有分项工程
            If hashExportKindProjData Is Nothing Then
                For Each kindProj In lisKindProject
                    ' Each kind project writes beneath nodeProject, not directly under nodeSingle.
                    kindProj.WriteToLORVEVIA(nodeProject)
                Next
            Else
                For Each kindProj In lisKindProject
                    If hashExportKindProjData.Contains(kindProj) = False Then Continue For
                    kindProj.WriteToLORVEVIA(nodeProject)
                Next
            End If

            nodeSingle.AppendChild(nodeProject)
            ' The single-project node is attached only when nodeProject gained children, so a
            ' filter that excludes all kind projects leaves no trace in the output.
            If nodeProject.ChildNodes.Count > 0 Then nodeXml.AppendChild(nodeSingle)
        End Sub

    End Class

End Namespace
