' Clears and rebuilds the project document's in-memory rule, calculation and property caches
' together with their project tables. It also turns legacy database rows into system trees and
' hand-calculation data, and reloads bill, quota and rule data from system databases. Each clear
' method takes an isSaveHand flag: when true it keeps entries marked IsHandAdd (for properties,
' those referenced by hand-added rules); when false it empties both the dictionary and the tables.
' Table clearing and importing go through _projecOperation, while the private loaders open their
' own ProjDBOperation over _projectDb. UpgradeDB relies on SetMainDB having been called first.
Imports System.IO
Imports System.Xml
Imports Newtonsoft.Json
Imports System.Windows.Forms
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzCommon3D
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.Az3D.Base.Common
Imports RaldaZa.Az3D.Base.Model
Imports RaldaZa.Az3D.Base.View
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.NetExtension.Interface


Namespace AzData
Partial Public Class ProjectDocument3D
    Inherits RaldaZa.AzCommon3D.AzData.ProjectDocument
#Region "variable"



#End Region


#Region "工料机  for3d 新添加"

    ''' <summary>
    ''' 清空所有工料机 
    ''' </summary>
    Public Sub ClearAllBillQuotaRulesSingle(Optional isSaveHand As Boolean = True)
        ' Keeping hand-added rules means deleting only rows with IsHandAdd='False' from both
        ' result tables, then removing the matching in-memory entries.
        If isSaveHand Then
            '先 清空表记录
            _projecOperation.DeleteAllProj_AllCalc_Result(True, "IsHandAdd='False'")
            _projecOperation.DeleteAllProj_AllCalc_Result(False, "IsHandAdd='False'")

            '需要再 清除所有元素 
            Dim keyList As List(Of String) = _billQuotaRulseDic.Values.
                Where(Function(x) x.IsHandAdd = False).Select(Function(x) x.PKKey).ToList

            ' The keys are gathered into a separate list first, so RemoveBillQuotaRulesSingle can
            ' change _billQuotaRulseDic without breaking this enumeration.
            For Each key In keyList

                RemoveBillQuotaRulesSingle(key)
            Next
            keyList.Clear()
        Else
            _billQuotaRulseDic.Clear()
            '先 清空表记录
            _projecOperation.DeleteAllProj_AllCalc_Result(True, "")
            _projecOperation.DeleteAllProj_AllCalc_Result(False, "")
        End If
        ' Both branches empty the calculation-expression cache completely, including hand-added
        ' entries.
        _cptCalcSingleDic.Clear()
    End Sub
#End Region

#Region "cpt构件相关的计算表达式 v8.0后不使用"

    ''' <summary>
    ''' 清空所有cpt计算表达式 countType='true'
    ''' 需要删除所有 countType='true'的 元素
    ''' </summary>
    <Obsolete("v8.0后,不使用")>
    Public Sub ClearAllCptCalcSingle(Optional isSaveHand As Boolean = True)
        ' The ids are materialised into a list before removal, so the dictionary is not changed
        ' while its values are being enumerated.
        If isSaveHand Then
            '需要再 清除所有元素 
            Dim keyList As List(Of Integer) = _cptCalcSingleDic.Values.Where(Function(x) x.IsHandAdd = False).Select(Function(x) x.Id).ToList
            For Each key In keyList
                _cptCalcSingleDic.Remove(key)
            Next
            keyList.Clear()
        Else
            _cptCalcSingleDic.Clear()
        End If
        '清空工料机 会重新导入
        _billQuotaRulseDic.Clear()
    End Sub
#End Region


#Region "cpt 属性"

    ''' <summary>
    ''' 添加用户新增的一些cpt属性
    ''' 只保存 需要保存到模型库的属性  
    ''' </summary>
    ''' <param name="hasCode"></param>
    ''' <param name="cptPropertyDic"></param>
    Public Sub AddCptProperty(hasCode As Integer, cptPropertyDic As IDictionary(Of String, String))
        ' The cache is created lazily on first use.
        If _cptPropertyDic Is Nothing Then
            _cptPropertyDic = New Dictionary(Of Integer, IDictionary(Of String, String))
        End If

        ' An existing hasCode entry is never overwritten, and an empty input dictionary adds
        ' nothing. Entries are copied into a new dictionary, so later changes to the caller's
        ' dictionary do not reach the cache.
        If _cptPropertyDic.ContainsKey(hasCode) = False AndAlso cptPropertyDic.Count > 0 Then

            Dim dic As New Dictionary(Of String, String)
            For Each kv In cptPropertyDic
                dic.Add(kv.Key, kv.Value)
            Next
            _cptPropertyDic.Add(hasCode, dic)
        End If
    End Sub
    ''' <summary>
    ''' 清除所有属性
    ''' </summary>
    ''' <param name="isSaveHand"></param>
    Public Sub ClearAllCptProperty(isSaveHand As Boolean)
        ' With isSaveHand, only properties whose id appears as PropertyId on a hand-added rule
        ' survive, both in memory and in the two property tables.
        If isSaveHand Then

            '需要再 清除所有元素 
            Dim propertyIdList As List(Of Integer) = _billQuotaRulseDic.Values.
                Where(Function(x) x.IsHandAdd = True).Select(Function(x) x.PropertyId).Distinct().ToList

            Dim count As Integer = 0
            ' ToList takes a snapshot, so entries can be removed from _cptPropertyDic inside the
            ' loop.
            For Each kv In _cptPropertyDic.ToList
                If Not propertyIdList.Contains(kv.Key) Then
                    _cptPropertyDic.Remove(kv.Key)
                    '需要记录 属性id  这些属性不能删除
                    '单独删除 hasdId!=need的
                End If
            Next
            Dim idText As String = String.Empty

            ' idText arrives as a comma-terminated list such as "5,9,". The trailing comma is cut
            ' off before it goes into the "Not hasdId in (...)" filter applied to both property
            ' tables.
            Dim deleteAction =
                Sub(tempIds As String)
                    If Not String.IsNullOrEmpty(tempIds) Then
                        tempIds = tempIds.Substring(0, tempIds.Length - 1)

                        _projecOperation.DeleteAllProj_Property(String.Format("Not hasdId in ({0})", tempIds))
                        _projecOperation.DeleteAllProj_PropertyStr(String.Format("Not hasdId in ({0})", tempIds))
                    End If
                End Sub
            Dim len As Integer = 0
            Dim propertyId As Integer = 0
            Dim propertyIdCount As Integer = propertyIdList.Count - 1
            ' Ids are sent in batches. len is checked before it is incremented, so a batch is
            ' flushed once it holds 401 ids: with 401 ids, the flush happens at i=400. Any
            ' remainder is flushed at the last index. When no hand-added rule exists, the loop
            ' does not run and no table delete is issued.
            For i As Integer = 0 To propertyIdCount
                propertyId = propertyIdList(i)
                idText = String.Format("{0}{1},", idText, propertyId)
                If len = 400 Then
                    deleteAction(idText)
                    idText = String.Empty
                    len = 0
                ElseIf i = propertyIdCount Then
                    deleteAction(idText)
                End If
                len += 1
            Next
            propertyIdList.Clear()
        Else
            _cptPropertyDic.Clear()
            '清空属性表，清空属性str表
            _projecOperation.DeleteAllProj_PropertyStr("")
            '清空属性id表
            _projecOperation.DeleteAllProj_Property("")
        End If
    End Sub
#End Region

#Region "xml 报表数据"

#Region "xml ==>db"
    ''' <summary>
    ''' Returns False only when the root ProjectData element has a numeric Version3D attribute that
    ''' rounds to 1.0 or more. For example, "1.2" gives False, while "0.8", a missing value or a
    ''' non-numeric value gives True. A root ProjectData element must exist, or GetAttribute is
    ''' called on Nothing.
    ''' </summary>
    Public Function IsUpdateXml(xmlDoc As XmlDocument) As Boolean
        Dim projectEl As System.Xml.XmlElement = xmlDoc.SelectSingleNode("/ProjectData")
        Dim Version3DStr As String = projectEl.GetAttribute("Version3D")
        Dim version3D As Double = 0.0
        If Double.TryParse(Version3DStr, version3D) Then
            If Math.Round(version3D, 1) >= 1.0 Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns 0 when Version3D cannot be parsed, because TryParse sets its output to zero on
    ''' failure.
    ''' </summary>
    Private Function GetVersion3DNumber(xmlDoc As XmlDocument) As Double
        Dim projectEl As System.Xml.XmlElement = xmlDoc.SelectSingleNode("/ProjectData")
        Dim Version3DStr As String = projectEl.GetAttribute("Version3D")
        Dim version3D As Double = 0.0
        Double.TryParse(Version3DStr, version3D)
        Return version3D
    End Function
    ''' <summary>
    ''' The exported XML is stored as a file record with the fixed name "ProjectDocumentXml" and
    ''' type ".xml". The result of the add-or-edit call is passed back unchanged.
    ''' </summary>
    Public Function SaveXmlDataToDb() As Boolean

        Dim xml As XmlDocument = ExportToXml()

        Dim storageEntity As New ProjFileStorage
        storageEntity.FileName = "ProjectDocumentXml"
        storageEntity.FileType = ".xml"
        storageEntity.FileByte = PeltaTia.FileHelpClass.FileReadToByte(xml.OuterXml)
        Dim res As Boolean = _projecOperation.AddOrEditProj_FileStorage(storageEntity)
        Return res
    End Function
#End Region

#Region "数据升级"
    ''' <summary>
    ''' 设置升级涉及到的主DB
    ''' </summary>
    ''' <param name="db"></param>
    Public Sub SetMainDB(db As ISqlDB)

        ' Stored for UpgradeDB, which casts it to SdfDB; it must be set before UpgradeDB runs.
        _tempMainDB = db
    End Sub
    Public Sub UpgradeDB()
        ' Both the project database and the main database must be SdfDB instances, or these casts
        ' throw.
        Dim adBaseDB As SdfDB = CType(_projectDb, SdfDB)

        Dim updater As New ProjDBVersionUpdate(adBaseDB, CType(_tempMainDB, SdfDB))
        updater.CheckUpdate()
        Dim version As Version = updater.GetVersion
    End Sub
    ''' <summary>
    ''' 强电、弱电,给排水 系统
    ''' </summary>
    Private Sub DBSystemLoop()
        ' New tree nodes get ids above the largest existing ID in the source table. For example,
        ' with a max ID of 10, the first power box row gives its speciality node 11 and its system
        ' node 12. Circuit, plumbing and HVAC leaf nodes keep their database IDs.
        Dim id As Integer = 1
        Dim dbOperate As New ProjDBOperation(_projectDb)

        Dim busdb As DataTable = dbOperate.GetAllNotDeletedAz_Elec_PowerBox()
        Dim lefdb As DataTable = dbOperate.GetAllNotDeletedAz_Elec_Circuit()
        Dim pdtSpeciality As AzSystemBase
        Dim pdtSystem As AzSystemBase
        Dim eleSystem As ElectricProjectSystem

        pdtSpeciality = Nothing

        ' Compute returns an Object, which is converted implicitly to Integer here.
        If busdb.Rows.Count > 0 Then

            id = busdb.Compute("Max(ID)", "true")
        End If
        '强电
        For Each row As DataRow In busdb.Rows
            id += 1
            ' Each power box row whose Speciality is 强电 or 弱电 gets its own speciality node and a
            ' system node named after the row. Rows with any other speciality are skipped because
            ' pdtSpeciality is reset to Nothing after each row.
            If row("Speciality") = "强电" Then

                pdtSpeciality = New AzSystemBase(_elecSystemManager, "强电", id)
                pdtSystem = New AzSystemBase(_elecSystemManager, CStr(row("Name")), 0)
            ElseIf row("Speciality") = "弱电" Then

                pdtSpeciality = New AzSystemBase(_elecSystemManager, "弱电", id)
            End If
            If pdtSpeciality IsNot Nothing Then

                _elecSystemManager.AddChildData(pdtSpeciality)
                id += 1
                pdtSystem = New AzSystemBase(_elecSystemManager, CStr(row("Name")), id)
                pdtSpeciality.AddChildData(pdtSystem, True)

                ' Circuits are linked to their power box through Pid equal to the box's ID.
                Dim lefRows As DataRow() = lefdb.Select($"Pid={row("ID")}")
                For Each row1 As DataRow In lefRows

                    eleSystem = New ElectricProjectSystem(_elecSystemManager, CStr(row1("CircuitCode")), CInt(row1("ID")))
                    ' The Enum.TryParse calls write back through ByRef, so a value that fails to
                    ' parse leaves the property at the enum's default value.
                    [Enum].TryParse(Of AzSpecialityType)(CStr(row("Speciality")), eleSystem.SpecialityType)
                    [Enum].TryParse(Of AzSystemType)(CStr(row1("SystemType")), eleSystem.SystemType)
                    eleSystem.LayType = CStr(row1("LayType"))
                    eleSystem.LoadName = CStr(row1("LoadName"))
                    ' Pipe and wiring models are built as "code-diameter" strings from the paired
                    ' columns.
                    eleSystem.PipeModel = $"{row1("DuctCode")}-{row1("DuctDiameter")}"
                    eleSystem.WiringModel1 = $"{row1("LineCode1")}-{row1("LineDiameter1")}"
                    eleSystem.WiringModel2 = $"{row1("LineCode2")}-{row1("LineDiameter2")}"
                    [Enum].TryParse(Of WiringType)(CStr(row1("LineType")), eleSystem.WiringType)
                    Boolean.TryParse(CStr(row1("IsUseSlack")), eleSystem.UseSlack)

                    pdtSystem.AddChildData(eleSystem, True)
                Next
                pdtSpeciality = Nothing
            End If
        Next

        '- 给排水系统
        Dim plmdb As Dictionary(Of String, List(Of String)) = dbOperate.GetAllNotDeletedPlumbing_SystemDic
        pdtSpeciality = Nothing
        Dim plumSystemType As AzSystemType = Nothing
        Dim pdt As DataTable = dbOperate.GetAllNotDeletedAz_Plumbing_System()
        ' The plumbing tree is built only when the plumbing system table has rows. Its ids restart
        ' from that table's own maximum ID.
        If pdt.Rows.Count > 0 Then

            id = pdt.Compute("Max(ID)", "true")
            '专业
            For Each kv As KeyValuePair(Of String, List(Of String)) In plmdb

                id += 1
                pdtSpeciality = New AzSystemBase(_plumSystemManager, kv.Key, id)
                [Enum].TryParse(Of AzSpecialityType)(kv.Key, pdtSpeciality.SpecialityType)
                _plumSystemManager.AddChildData(pdtSpeciality)

                '一级系统类型
                For Each pipeSystemType In kv.Value

                    id += 1
                    pdtSystem = New AzSystemBase(_plumSystemManager, pipeSystemType, id)
                    pdtSpeciality.AddChildData(pdtSystem, True)

                    '二级系统类型
                    Dim pipeRows As DataRow() = pdt.Select($"Speciality='{kv.Key}' and SystemType='{pipeSystemType}'")
                    Dim plumSystem As PlumbingProjectSystem

                    For Each row As DataRow In pipeRows

                        plumSystem = New PlumbingProjectSystem(_plumSystemManager, CStr(row("Code")), CInt(row("ID")))
                        plumSystem.Material = CStr(row("Material"))
                        [Enum].TryParse(Of AzSpecialityType)(kv.Key, plumSystem.SpecialityType)
                        [Enum].TryParse(Of AzSystemType)(pipeSystemType, plumSystem.SystemType)
                        plumSystem.JunctionType = CStr(row("JunctionType"))

                        pdtSystem.AddChildData(plumSystem, True)
                    Next
                Next
            Next


        End If

        '暖通风系统
        Dim hvacSysdb As Dictionary(Of String, List(Of String)) = dbOperate.GetAllNotDeletedHVAC_SystemDic
        Dim hvacpdt As DataTable = dbOperate.GetAllNotDeletedAz_HVAC_System()
        pdtSpeciality = Nothing

        ' The HVAC tree has the same three levels as the plumbing tree. Its rows are matched on
        ' the SpecialityName column instead of Speciality.
        If hvacpdt.Rows.Count > 0 Then

            id = hvacpdt.Compute("Max(ID)", "true")
            '专业
            For Each kv As KeyValuePair(Of String, List(Of String)) In hvacSysdb

                id += 1
                pdtSpeciality = New AzSystemBase(_hvacSystemManager, kv.Key, id)

                _hvacSystemManager.AddChildData(pdtSpeciality)

                '一级系统类型
                For Each hvacSystemType In kv.Value

                    id += 1
                    pdtSystem = New AzSystemBase(_hvacSystemManager, hvacSystemType, id)
                    pdtSpeciality.AddChildData(pdtSystem, True)

                    '二级系统类型
                    Dim hvacRows As DataRow() = hvacpdt.Select($"SpecialityName='{kv.Key}' and SystemType='{hvacSystemType}'")
                    Dim hvacSystem As HvacProjectSystem

                    For Each row As DataRow In hvacRows

                        hvacSystem = New HvacProjectSystem(_hvacSystemManager, CStr(row("SystemCode")), CInt(row("ID")))
                        [Enum].TryParse(Of AzSpecialityType)(kv.Key, hvacSystem.SpecialityType)
                        [Enum].TryParse(Of AzSystemType)(CStr(row("SystemType")), hvacSystem.SystemType)
                        hvacSystem.Material = CStr(row("Material"))
                        [Enum].TryParse(Of AirDuctPressureLevel)(CStr(row("Category")), hvacSystem.PressureLevel)
                        ' Boolean columns are mapped to YesNo through IIf, which returns Object
                        ' and is converted implicitly to the property type.
                        hvacSystem.IsHanger =
                            IIf(CBool(row("IsHanger")), YesNo.是, YesNo.否)
                        hvacSystem.HangerDiameter = CUShort(row("HangerDiameter"))
                        hvacSystem.IsPaint =
                            IIf(CBool(row("IsPaint")), YesNo.是, YesNo.否)
                        hvacSystem.IsInsulate =
                            IIf(CBool(row("IsPaint")), YesNo.是, YesNo.否)

                        pdtSystem.AddChildData(hvacSystem, True)
                    Next
                Next
            Next


        End If

    End Sub
    ''' <summary>
    ''' 从db读取节点手算数据
    ''' </summary>
    Private Sub DBnodeHandCalcu()
        Dim dbOperate As New ProjDBOperation(_projectDb)
        ' The method does nothing if there are no speciality rows, which also avoids building an
        ' empty "Pid in ()" filter.
        Dim speHandList As List(Of HandComputation_Speciality) = dbOperate.GetAllAz_Node_HandComputation_Speciality("")

        If speHandList.Count = 0 Then
            Exit Sub
        End If

        Dim speHandIdArr As Integer() = speHandList.Select(Function(x) x.HashID).ToArray

        ' The property rows are limited to those whose Pid is one of the speciality HashIDs, and
        ' they come back grouped by key.
        Dim handProtyDic As Dictionary(Of Integer, List(Of HandComputation_Property)) =
        dbOperate.GetAllAz_Node_HandPropertyDic($"Pid in ({String.Join(Of Integer)(",", speHandIdArr)})")


        ' All rows are read once and then matched in memory by parent (speciality row) ID and HashID.
        Dim handCalcuList As List(Of HandComputation_Single) = dbOperate.GetAllAz_Node_HandComputation_Single("")


        ' New models are appended to any existing list instead of replacing it.
        If _nodeHandCalcuList Is Nothing Then
            _nodeHandCalcuList = New List(Of NodeHandCalculaModel)
        End If
        Dim nodeHandCalModel As NodeHandCalculaModel

        Dim cptCalcSingle As Cpt_CalcSingle

        Dim propertyDic As Dictionary(Of String, String)
        For Each hand In speHandList

            nodeHandCalModel = New NodeHandCalculaModel()

            ' Each matched single row becomes a calculation expression flagged IsHandAdd, so the
            ' isSaveHand clear paths keep it. Add throws if the same Id is already in
            ' _cptCalcSingleDic.
            For Each handCalcu In handCalcuList.Where(Function(x) x.ParentId = hand.ID AndAlso x.HashID = hand.HashID)

                cptCalcSingle = New Cpt_CalcSingle
                cptCalcSingle.CalcResult = handCalcu.CalcResult
                cptCalcSingle.CptName = handCalcu.CptName
                cptCalcSingle.FloorNumber = handCalcu.FloorNumber
                cptCalcSingle.Formula = handCalcu.Formula
                cptCalcSingle.HashID = handCalcu.HashID
                cptCalcSingle.Id = handCalcu.Id
                cptCalcSingle.IsCanle = handCalcu.IsCanle
                cptCalcSingle.Multiple = handCalcu.Multiple
                cptCalcSingle.OrderID = handCalcu.OrderID
                cptCalcSingle.ParentId = handCalcu.Id
                cptCalcSingle.Speciality = handCalcu.Speciality
                cptCalcSingle.TypeName = handCalcu.TypeName
                cptCalcSingle.IsHandAdd = True
                _cptCalcSingleDic.Add(handCalcu.Id, cptCalcSingle)
            Next
            _nodeHandCalcuList.Add(nodeHandCalModel)
        Next

        ' Each group goes through AddCptProperty, so keys already cached and empty groups are
        ' ignored.
        For Each handProperty In handProtyDic

            propertyDic = New Dictionary(Of String, String)

            For Each [property] In handProperty.Value

                propertyDic.Add([property].Name, [property].Value)
            Next

            AddCptProperty(handProperty.Key, propertyDic)
        Next
    End Sub

    ''' <summary>
    ''' 从db读取cpt构建数据 v8.0后不使用
    ''' </summary>
    Private Sub DBCptCalcSingle()

        Dim dbOperate As New ProjDBOperation(_projectDb)


    End Sub
#End Region

#Region "更新规则到 项目数据库"
    ''' <param name="sysDb">系统数据库  QDMAIN.sdf</param>
    ''' <param name="provinceName">省份未 山东 云南 ...</param>
    Public Function InitRuleQDData(sysDb As ISqlDB, provinceName As String) As Boolean

        ' The rule tables are cleared first, so afterwards they hold only what the import brings
        ' in from sysDb for the given province.
        _projecOperation.ClearRuleQDData()

        Dim result As Boolean = _projecOperation.ImputCalcRuleSysDbByDb(sysDb, provinceName)

        Return result

    End Function

#End Region

#End Region

#Region "导入局部diagramitem"
    ''' <summary>
    ''' 是否旧版本
    ''' </summary>
    ''' <returns></returns>
    Public Function IsOldDataBase() As Boolean
        ' The database counts as old when it contains a table named Proj_DataBase.
        Dim result As Boolean = _projecOperation.IsTableName("Proj_DataBase")
        Return result
    End Function
    ''' <summary>
    ''' 重新导入清单成果
    ''' </summary>
    ''' <param name="qdPath">清单路径</param>
    ''' <param name="dePath">定额路径</param>
    Public Sub AnewLoadQDAndDeData(qdPath As String, dePath As String)
        Dim qdmsg As String
        Dim demsg As String
        ' Each import runs only if its file exists. A non-empty message returned by an import is
        ' treated as a failure and reported in one combined message box.
        If IO.File.Exists(qdPath) Then

            Dim qdDB As ISqlDB = CommDBOperation.GetSysDB1(qdPath)

            qdmsg = _projecOperation.ImportProvinceQDData(CType(qdDB, SdfDB))
        End If
        If IO.File.Exists(dePath) Then

            Dim deDB As ISqlDB = CommDBOperation.GetSysDB1(dePath)
            demsg = _projecOperation.ImportProvinceDEData(CType(deDB, SdfDB))
        End If
        If (Not String.IsNullOrEmpty(demsg)) OrElse (Not String.IsNullOrEmpty(qdmsg)) Then
            MsgBox(String.Format("{0} {1} 执行失败", qdmsg, demsg), vbOKOnly, "提示")
        End If
    End Sub
    '重新加载清单计算规则
    Public Sub AnewLoadRuleQDData(qdPath As String, dePath As String)
        Dim qdmsg As String
        Dim demsg As String
        ' Rule data is imported only when the file at qdPath exists.
        If IO.File.Exists(qdPath) Then

            Dim qdDB As ISqlDB = CommDBOperation.GetSysDB1(qdPath)
            qdmsg = CStr(_projecOperation.ImputCalcRuleQDData1(qdDB))
        End If
    End Sub
    Public Sub ClearQDAndDEData()
        ' Thin wrapper over _projecOperation that clears both the bill (QD) data and the quota
        ' (DE) data.
        _projecOperation.ClearQDAndDEData()
    End Sub
    ''' <summary>
    ''' InitRuleQDData runs the same clear before importing; this method only clears.
    ''' </summary>
    Public Sub ClearRuleQDData()
        _projecOperation.ClearRuleQDData()
    End Sub
#End Region


End Class
End Namespace
