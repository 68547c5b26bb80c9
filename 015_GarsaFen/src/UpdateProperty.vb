Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.ExtensibleStorage

Imports DrawingCtlDll
Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports ProjectXmlAndImge
Imports System.IO

<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateProperty
    Implements Autodesk.Revit.UI.IExternalCommand

    Dim m_revit As Autodesk.Revit.UI.ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Dim m_ChangePNames As Collection
    Dim m_ChangeDatas As Collection
    Dim m_PropertyDatas As Collection

    ''' <summary>
    ''' These lists are parallel and filled together by GetUpdateGuids: entry i of m_OldClassName
    ''' names the class whose old schema GUID is entry i of m_OldGuids.
    ''' </summary>
    Dim m_OldClassName As New List(Of String)
    Dim m_OldGuids As New List(Of Guid)

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, _
    ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) _
    As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        m_revit = commandData

        m_app = commandData.Application.Application '得到application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        m_ChangeDatas = New Collection
        m_PropertyDatas = New Collection

        ' This must run before UpdatePropertyData, because both read UpdateProperty.xml and
        ' UpdatePropertyData deletes it. The update below runs whichever value comes back.
        If ClearOldProperty() = False Then
        End If


        UpdatePropertyData(m_activeDoc)

        MsgBox("更新已完成！", , "提示")

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
    ''' <summary>
    ''' Returns False when the file lists no GUIDs or erasing throws. Otherwise it returns True,
    ''' including when ListSchemas yields Nothing.
    ''' </summary>
    Private Function ClearOldProperty() As Boolean
        GetUpdateGuids()
        If m_OldGuids.Count = 0 Then
            Return False
        End If

        ' Removing each listed class name from both caches means later lookups in this session no
        ' longer find entries stored under it.
        For Each oldcn As String In m_OldClassName
            If RevitDBOClass.m_GJGuidColl.Contains(oldcn) Then
                RevitDBOClass.m_GJGuidColl.Remove(oldcn)
            End If
            If RevitDBOClass.m_GJPropertyColl.ContainsKey(oldcn) Then
                RevitDBOClass.m_GJPropertyColl.Remove(oldcn)
            End If
        Next

        Dim schemas As IList(Of Schema) = Schema.ListSchemas()
        If schemas Is Nothing Then
            Return True
        End If

        ' All erasures share one transaction. Finally commits it even when an exception ends the
        ' loop, so schemas erased before the failure stay erased and the method returns False.
        Dim t_clear As New Transaction(m_activeDoc, "Clear Schema Data")
        t_clear.Start()
        Try
            For Each s As Schema In schemas
                If m_OldGuids.Contains(s.GUID) Then
                    RevitVersionClass.EraseSchemaAndAllEntities(m_activeDoc, s)
                End If

            Next
        Catch ex As Exception
            Return False
        Finally
            t_clear.Commit()
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Reads only the first Guids element. Each child must be an element with a ClassName attribute
    ''' and a Value attribute holding a GUID string; New Guid throws on a malformed value. When Dir
    ''' finds no file, both lists stay empty.
    ''' </summary>
    Private Sub GetUpdateGuids()
        Dim xmlPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Users" & "\UpdateProperty.xml"
        Dim fileName As String = Dir(xmlPath)
        If fileName Is Nothing OrElse fileName = "" Then
            Return
        End If

        Dim doc As New Xml.XmlDocument
        doc.Load(xmlPath)
        If doc Is Nothing Then
            Return
        End If
        Dim xmlRootElem As Xml.XmlElement = doc.DocumentElement

        Dim GuidsXmlNodes As Xml.XmlNodeList = xmlRootElem.GetElementsByTagName("Guids")
        If GuidsXmlNodes Is Nothing OrElse GuidsXmlNodes.Count = 0 Then
            Return
        End If

        Dim GuidsXmlNode As Xml.XmlNode
        GuidsXmlNode = GuidsXmlNodes.Item(0)
        For i As Integer = 0 To GuidsXmlNode.ChildNodes.Count - 1
            Dim memberXmlElem As Xml.XmlElement = CType(GuidsXmlNode.ChildNodes.Item(i), Xml.XmlElement)
            Dim cn As String = memberXmlElem.GetAttribute("ClassName")
            Dim strV As String = memberXmlElem.GetAttribute("Value")
            m_OldClassName.Add(cn)
            m_OldGuids.Add(New Guid(strV))

        Next
    End Sub

    '''''存放版本间的升级''''
    Private Sub UpdateValue(ByVal doc As Document, ByVal OldElemPValues As Collection)
        ' Runs migration steps as a version chain. curVersion names the version the data has
        ' reached, each step returns its new version, and the loop picks the next step from it.
        ' Starting from "", the 0113-to-0411 step runs and returns "20170411", which ends the
        ' loop; any other version also ends it.
        Dim curVersion As String = ""

        Do While (True)

            If curVersion = "" Then
                curVersion = UpdateValue_0113To0411(doc, OldElemPValues)
                Continue Do
            ElseIf curVersion = "20170411" Then
                Exit Sub
            Else
                Exit Sub
            End If

        Loop

    End Sub
    ''' <summary>
    ''' Upgrades each element's saved values in place and returns the version reached. The strength
    ''' step and the wainscot step both run for every element, and each chooses by class.
    ''' </summary>
    Private Function UpdateValue_0113To0411(ByVal doc As Document, ByVal OldElemPValues As Collection) As String

        For Each ep As ElemPropertys In OldElemPValues
            Dim elem As Element = doc.GetElement(ep.ElemId)

            ' The class comes from the element's current 构件类型 value, not from the ClassName
            ' attribute in the file.
            Dim cls As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)

            UpdateValue_0113To0410_QD(doc, elem, cls, ep.PValues)
            UpdateValue_0113To0410_QQ(doc, elem, cls, ep.PValues)
        Next

        Return "20170411"
    End Function
    ''' <summary>
    ''' Fills in strength-related keys missing from a saved value set. It returns True for a class
    ''' it handles and False for any other.
    ''' </summary>
    Private Function UpdateValue_0113To0410_QD(ByVal doc As Document, ByVal elem As Element, ByVal CN As String, ByVal PValues As Collection) As Boolean

        Select Case CN
            Case "框架柱", "墙柱", "砌体内墙", "砌体外墙", "砖基础"
                ' 随工程设置 is assumed when the element has no 砼强度等级 of its own. For example, a stored
                ' grade X gives 强度随工程 = 否 and 强度 = X, while no stored grade gives 是 and the
                ' project strength from GetPrjProperQDValue.
                Dim QDSJ As String = "随工程设置"
                If PValues.Contains("砼强度等级") Then
                    QDSJ = PValues("砼强度等级")
                End If
                Dim bIsSJ As String = "是"
                If QDSJ <> "随工程设置" Then
                    bIsSJ = "否"
                End If
                ' Each key is added only when absent, so a value already saved in the file is
                ' never overwritten.
                If PValues.Contains("强度随工程") = False Then
                    PValues.Add(bIsSJ, "强度随工程")
                End If

                Dim preQD As String = ""
                Dim preCZLX As String = ""
                Dim twospreSM As String = ""
                RevitElemParamClass.GetPrjProperQDValue(doc, elem, preQD, preCZLX, twospreSM)

                ' The initial 是 never survives. An empty or default grade takes the project
                ' strength in preQD, and anything else keeps the element's own grade.
                Dim realQD As String = "是"
                If QDSJ = "随工程设置" OrElse QDSJ = "" Then
                    realQD = preQD
                Else
                    realQD = QDSJ
                End If
                If PValues.Contains("强度") = False Then
                    PValues.Add(realQD, "强度")
                End If


                Dim realCZLX As String = preCZLX
                If PValues.Contains("材质类型") = False Then
                    PValues.Add(realCZLX, "材质类型")
                End If

                Return True

            ' These classes get the same inherit flag, strength and material type as the case
            ' above, plus 实密性 taken from twospreSM.
            Case "构造柱", "柱帽", "砼外墙", "砼内墙", "栏板", "框架梁", "独立梁", "次梁", "连梁", "暗梁", "现浇板", _
                "楼梯", "楼梯梁", "梯段", "圈梁", "反梁", "过梁", "窗台", "条形基础(桩承台)", "独立基础(桩承台)", _
                "基础梁", "集水井", "设备基础", "筏板基础", "桩基", "空调板", "坡道", "台阶", "散水", "地沟", _
                "腰线", "挑檐天沟", "垫层", "底板后浇带", "梁板墙后浇带"

                Dim QDSJ As String = "随工程设置"
                If PValues.Contains("砼强度等级") Then
                    QDSJ = PValues("砼强度等级")
                End If
                Dim bIsSJ As String = "是"
                If QDSJ <> "随工程设置" Then
                    bIsSJ = "否"
                End If
                If PValues.Contains("强度随工程") = False Then
                    PValues.Add(bIsSJ, "强度随工程")
                End If

                Dim preQD As String = ""
                Dim preCZLX As String = ""
                Dim twospreSM As String = ""
                RevitElemParamClass.GetPrjProperQDValue(doc, elem, preQD, preCZLX, twospreSM)

                Dim realQD As String = "是"
                If QDSJ = "随工程设置" OrElse QDSJ = "" Then
                    realQD = preQD
                Else
                    realQD = QDSJ
                End If
                If PValues.Contains("强度") = False Then
                    PValues.Add(realQD, "强度")
                End If


                Dim realCZLX As String = preCZLX
                If PValues.Contains("材质类型") = False Then
                    PValues.Add(realCZLX, "材质类型")
                End If

                Dim realSMX As String = twospreSM
                If PValues.Contains("实密性") = False Then
                    PValues.Add(realSMX, "实密性")
                End If

                Return True

            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' For 墙裙 elements whose 顶高度 is 同墙顶 or 随墙顶, the value becomes the fixed 1200. Other values and
    ''' other classes are left unchanged.
    ''' </summary>
    Private Sub UpdateValue_0113To0410_QQ(ByVal doc As Document, ByVal elem As Element, ByVal CN As String, ByVal PValues As Collection)

        If CN = "墙裙" Then
            If PValues.Contains("顶高度") Then
                If CStr(PValues("顶高度")) = "同墙顶" OrElse CStr(PValues("顶高度")) = "随墙顶" Then
                    ' A Collection item cannot be reassigned by key, and Add throws on a key that
                    ' already exists, so the old entry is removed before the new one is added.
                    PValues.Remove("顶高度")
                    If PValues.Contains("顶高度") = False Then
                        PValues.Add("1200", "顶高度")
                    End If
                End If
            End If
        End If
    End Sub
    Private Function UpdateValue_0411To0711(ByVal doc As Document, ByVal OldElemPValues As Collection) As String

        Return "2017"
    End Function
    ''' <summary>
    ''' Uses one Transaction object twice: first to delete group types, then to attach entities and
    ''' write upgraded values.
    ''' </summary>
    Private Sub UpdatePropertyData(ByVal doc As Document)
        Dim tran As Transaction = New Transaction(m_activeDoc, "Update Property")

        tran.Start()

        ' Group types with no placed groups are deleted and committed before the file is checked,
        ' so this cleanup happens even when no upgrade file exists.
        Dim elemColl As IList(Of Element) = New FilteredElementCollector(m_activeDoc).OfClass(GetType(GroupType)).ToElements()
        Dim gt As GroupType
        For Each elem As Element In elemColl
            gt = TryCast(elem, GroupType)
            If gt IsNot Nothing AndAlso gt.IsValidObject = True Then
                If gt.Groups.Size = 0 Then
                    m_activeDoc.Delete(gt.Id)
                End If
            End If
        Next

        tran.Commit()

        Dim dirPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim fileName As String = Dir(dirPath + "\Users" & "\UpdateProperty.xml")
        If fileName Is Nothing OrElse fileName = "" Then
            Return
        End If

        Dim doc2 As New Xml.XmlDocument
        doc2.Load(dirPath + "\Users" & "\UpdateProperty.xml")
        If doc2 Is Nothing Then
            Return
        End If
        Dim xmlRootElem As Xml.XmlElement = doc2.DocumentElement

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '第一步，得到Project里构件信息和Group信息
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim tgGroupNodes As Xml.XmlNodeList = xmlRootElem.GetElementsByTagName("Group")
        If tgGroupNodes Is Nothing Then
            Return
        End If

        Dim tgGroupsColl As New Collection
        tran.Start()
        ' Each Group node gives an element id in Name, a class in ClassName and a model kind in
        ' MKType. Ids not found in the document are skipped, and only 土建 nodes get an entity; the
        ' rest are skipped too.
        For Each xmlNode As Xml.XmlElement In tgGroupNodes


            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '   新加土建强制作法和砖混强制作法，
            '   判断是老版本升级，还是建的新模型
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim mkType As String = xmlNode.GetAttribute("MKType")
            ' CInt throws if the Name attribute is not an integer string.
            Dim eid As ElementId = New ElementId(CInt(xmlNode.GetAttribute("Name")))
            Dim elem As Element = doc.GetElement(eid)

            If elem Is Nothing Then
                Continue For
            End If


            Dim cn As String = xmlNode.GetAttribute("ClassName")

            Dim entity As Entity = Nothing
            If mkType = "土建" Then
                entity = RevitDBOClass.GetEntity(cn, doc, Nothing, "")
            End If

            If entity Is Nothing Then
                Continue For
            End If


            ' The entity for the saved class is attached before the old values are written back in
            ' the second loop.
            RevitDBOClass.AddProperty(elem, entity)


            Dim elemPColl As New ElemPropertys
            elemPColl.ElemId = eid
            elemPColl.PValues = New Collection

            For i As Integer = 0 To xmlNode.ChildNodes.Count - 1
                Dim pNamexmlElem As Xml.XmlElement = CType(xmlNode.ChildNodes.Item(i), Xml.XmlElement)
                Dim pName As String = pNamexmlElem.GetAttribute("Name")
                Dim pValue As String = pNamexmlElem.GetAttribute("Value")

                ' Child Name/Value pairs are keyed by name. When a name repeats, the first value
                ' wins.
                If elemPColl.PValues.Contains(pName) = False Then
                    elemPColl.PValues.Add(pValue, pName)
                End If
            Next

            ' Entries are keyed by the element id as a string. A second Group node for the same
            ' element is attached again, but its values are dropped.
            If tgGroupsColl.Contains(eid.IntegerValue.ToString) = False Then
                tgGroupsColl.Add(elemPColl, eid.IntegerValue.ToString)
            End If

        Next
        ' UpdateValue edits each PValues collection in place, so the loop below writes the
        ' migrated values.
        UpdateValue(doc, tgGroupsColl)


        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '  放在里加上 
        '  是随工程设置，还是输入值，计算设置用
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        For Each obj As Object In tgGroupsColl
            Dim memberXmlElem As ElemPropertys
            If obj Is Nothing Then
                Dim ds As New ElemPropertys
                memberXmlElem = ds
            Else
                memberXmlElem = CType(obj, ElemPropertys)
            End If

            Dim elem As Element = doc.GetElement(memberXmlElem.ElemId)
            ' Elements with an empty class are skipped. Every property cached for the class is
            ' then written, using the saved value when the file has one and the cached default
            ' otherwise. Example: cached 强度 and 材质类型 with only 强度 saved gives 强度 its saved value
            ' and 材质类型 its default.
            Dim cls As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
            If cls = "" Then
                Continue For
            End If

            If RevitDBOClass.m_GJPropertyColl.ContainsKey(cls) Then
                Dim pDatas As Collection = RevitDBOClass.m_GJPropertyColl.Item(cls)
                For Each pd As PropertyData In pDatas
                    Dim pV As String = pd.propertyValue
                    If memberXmlElem.PValues.Contains(pd.propertyName) Then
                        pV = memberXmlElem.PValues(pd.propertyName)
                    End If

                    RevitDBOClass.SetPropertyValue(elem, pd.propertyName, pV, doc)
                Next
            End If
        Next
        ' Attaching entities, migrating and writing values all commit together here.
        tran.Commit()

        ' Deleting the file makes the upgrade run once. A later run finds no file and stops after
        ' the group-type cleanup.
        System.IO.File.Delete(dirPath + "\Users\" + "UpdateProperty.xml")
    End Sub


End Class
