' Hosts two Revit external commands and a helper class that stores dock-panel windows in shared
' module fields. AddJsxmEntityClass has three parts. GetData reads property definitions from a
' database query, UpdateProperty collects per-element property lists under a schema GUID, and
' UpdataProject rebuilds extensible-storage schemas and values from those lists. Its Execute
' instead creates a section view along one wall. HoleBqjUsing checks that floors exist and that a
' floor or ceiling plan is in use, activates a family symbol inside its own transaction, and then
' opens a modeless form. Each command path that does not throw returns Succeeded, and a failure
' inside a transaction rolls back and rethrows.
Imports Autodesk.Revit.DB
Imports RevitLib
Imports CadLib
Imports RebarFunc
Imports Func
Imports RevitRebarUse
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.ExtensibleStorage.Schema
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports RevitLib.RevitVersionClass
Imports SqlDbOperating


Public Class Init

    ''' <summary>
    ''' 停靠窗口初始化
    ''' </summary>
    Public Shared Function InitDockPanal(propertyWpf As PropertyWpfForm, m_gjResult As GJResultDlg, m_gjResult2 As Revit_Rebar_Result_Wpf) As Boolean
        ' The three windows go into shared PubModule fields so other code can reach them; the
        ' function has no Return, so callers always receive the Boolean default False.
        PubModule.PubpropertyWpf = propertyWpf
        PubModule.Pro_gjResult = m_gjResult
        PubModule.Pro_gjRevitResult = m_gjResult2

    End Function


End Class


<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class AddJsxmEntityClass
    Implements IExternalCommand
    ''' <summary>
    ''' 获取参数信息
    ''' </summary>
    Public Sub GetData(ByRef col As Microsoft.VisualBasic.Collection, ByRef dic As Dictionary(Of String, Dictionary(Of String, String)))
        ' col is reset before the query, but dic is only replaced after the DataSet checks pass,
        ' so on an empty result dic keeps whatever the caller passed in.
        col = New Microsoft.VisualBasic.Collection
        Dim strSql As String = "select distinct P.DBO_VALUEKEY,P.DBO_NAME,P.REVIT_NAME,P.DBO_DETAIL,P.DBO_DATATYPE from DBO_PROPERTYTABLE P inner join DBO_TABLE T  on P.FID=T.DBO_PTID WHERE DBO_SCENE like '%分户验收%'"
        Dim ds As New DataSet
        g_db.QueryInterfacePara(strSql, ds, "")
        If ds Is Nothing Then Return
        If ds.Tables.Count = 0 Then Return
        Dim dt As DataTable = ds.Tables(0)
        dic = New Dictionary(Of String, Dictionary(Of String, String))
        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1 Step 1
            ' col holds each distinct DBO_VALUEKEY once, stored as both key and value; this is why
            ' UpdataProject's col(guidKey) gives back the key itself when col comes from here.
            If Not col.Contains(dt.Rows(i)("DBO_VALUEKEY").ToString) Then
                col.Add(dt.Rows(i)("DBO_VALUEKEY").ToString, dt.Rows(i)("DBO_VALUEKEY").ToString)
            End If
            '添加到属性中
            If dic.ContainsKey(dt.Rows(i)("REVIT_NAME").ToString) Then
                Dim keyDic As Dictionary(Of String, String) = dic.Item(dt.Rows(i)("REVIT_NAME").ToString)
                ' Names are cleaned of "[", "]" and "/" before use, so "[Width/Max]" becomes
                ' "WidthMax"; when a cleaned name repeats under the same REVIT_NAME, the first
                ' row's type+detail string is kept.
                If Not keyDic.ContainsKey(dt.Rows(i)("DBO_NAME").ToString.Replace("[", "").Replace("]", "").Replace("/", "")) Then
                    keyDic.Add(dt.Rows(i)("DBO_NAME").ToString.Replace("[", "").Replace("]", "").Replace("/", ""), dt.Rows(i)("DBO_DATATYPE").ToString.ToString + dt.Rows(i)("DBO_DETAIL").ToString)
                End If
            Else
                Dim keyDic As New Dictionary(Of String, String)
                keyDic.Add(dt.Rows(i)("DBO_NAME").ToString.Replace("[", "").Replace("]", "").Replace("/", ""), dt.Rows(i)("DBO_DATATYPE").ToString.ToString + dt.Rows(i)("DBO_DETAIL").ToString)
                dic.Add(dt.Rows(i)("REVIT_NAME").ToString, keyDic)
            End If
        Next
    End Sub
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        RebarFunc.PubModule.InitRebarFuncCommandData(commandData)

        Dim doc As Document = commandData.Application.ActiveUIDocument.Document

        Dim tr As New Transaction(doc, "add markers")

        Try
            tr.Start()


            ' Selects every section view family type; First at the CreateSection call throws if
            ' the document has none, and the Catch then rolls the transaction back.
            Dim allSidForm = From elem In New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.ViewFamilyType)) _
         Let type = CType(elem, ViewFamilyType) _
         Where type.ViewFamily = ViewFamily.Section _
         Select type

            ' The element must have a LocationCurve whose Curve is a Line, or the assignments
            ' below fail and the transaction is rolled back.
            Dim walll As Element = doc.GetElement(New ElementId(211692))
            Dim locCurve As LocationCurve = walll.Location
            Dim locationline As Line = locCurve.Curve
            Dim ss As XYZ = locationline.GetEndPoint(0)
            Dim ee As XYZ = locationline.GetEndPoint(1)
            Dim dd As XYZ = ee - ss
            Dim bbox As BoundingBoxXYZ = walll.BoundingBox(Nothing)
            Dim length As Double = dd.GetLength()
            Dim org As XYZ = ss + 0.5 * dd
            Dim vvv As XYZ = New XYZ(10, 11, 12)
            Dim nn1 As XYZ = vvv.Normalize
            Dim nn2 As XYZ = dd.Normalize
            Dim nn3 As XYZ = XYZ.BasisZ
            ' BasisZ is the horizontal perpendicular to the wall; for a wall from (0,0,0) to
            ' (20,0,0), nn2 is (1,0,0) and nn2 × Z gives (0,-1,0).
            Dim nn4 As XYZ = nn2.CrossProduct(nn3)
            Dim tf As Transform = Transform.Identity
            tf.Origin = org
            tf.BasisX = nn2
            tf.BasisY = nn3
            tf.BasisZ = nn4
            Dim viewBox As BoundingBoxXYZ = New BoundingBoxXYZ()
            viewBox.Transform = tf
            ' Box coordinates are local to tf: X runs from -length to +length around the midpoint,
            ' so a 20-unit wall centred at x=10 gives a section spanning world x from -10 to 30. Y
            ' spans 6 units either side of the origin along Z, and depth runs 0 to 5 along nn4.
            viewBox.Min = New XYZ(-length, -6, 0)
            viewBox.Max = New XYZ(length, 6, 5)
            Dim saaa As Autodesk.Revit.DB.View = ViewSection.CreateSection(doc, allSidForm.First.Id, viewBox)
            tr.Commit()

        Catch
            ' A failed step rolls back the earlier changes and the exception still propagates.
            If tr.GetStatus() = TransactionStatus.Started Then tr.RollBack()
            Throw
        End Try

        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' 根据有数值的数据更新数据
    ''' </summary>
    Public Sub UpdataProject(dic As Dictionary(Of String, Dictionary(Of ElementId, List(Of PropertyData))), doc As Document, col As Collection)
        'string guid值，属性值
        For Each keyValue As KeyValuePair(Of String, Dictionary(Of ElementId, List(Of PropertyData))) In dic
            Dim guidKey As String = keyValue.Key
            Dim valueDic As Dictionary(Of ElementId, List(Of PropertyData)) = keyValue.Value
            ' Only GUIDs present in col are written; any other key in dic is skipped.
            If Not col.Contains(guidKey) Then Continue For
            Dim scene As String = col(guidKey).ToString
            '先判断是否存在实例的schema 如果有则先删除实例再建
            Dim allSc As IList(Of Schema) = Schema.ListSchemas
            ' Every existing schema whose GUID matches guidKey (case-insensitive) is erased
            ' together with its entities before the entity is rebuilt, so stale fields do not
            ' remain.
            If Not allSc Is Nothing Then
                For Each sc As Schema In allSc
                    '删除schema
                    If sc.GUID.ToString.ToUpper = guidKey.ToUpper Then
                        EraseSchemaAndAllEntities(doc, sc)
                    End If
                Next
            End If
            For Each item As KeyValuePair(Of ElementId, List(Of PropertyData)) In valueDic
                Dim elemId As ElementId = item.Key
                Dim elem As Element = doc.GetElement(elemId)
                Dim propertyDatas As List(Of PropertyData) = item.Value
                Dim participants As New Collection
                For Each value As PropertyData In propertyDatas
                    participants.Add(value)
                    '不需要设置参数值
                Next
                ' The entity is built from all of this element's PropertyData. A Nothing result
                ' returns from the whole Sub, so the remaining elements and GUIDs are left
                ' unprocessed.
                Dim ent As Entity = RevitDBOClass.GetEntity(scene, doc, participants, guidKey)
                If ent Is Nothing Then Return
                RevitDBOClass.AddProperty(elem, ent)
                '设置参数值
                For Each value As PropertyData In propertyDatas
                    ' Values are written only after AddProperty attaches the entity, because
                    ' SetPropertyValue works on properties the element already carries.
                    RevitDBOClass.SetPropertyValue(elem, value.propertyName, value.propertyValue, doc)
                Next
            Next

        Next

    End Sub


    ''' <summary>
    ''' 获取实体的属性值
    ''' </summary>
    Public Sub UpdateProperty(eleList As IList(Of Element), eleTypeList As IList(Of Element), doc As Document, guidValue As String, ds As DataSet, ByRef dic As Dictionary(Of String, Dictionary(Of ElementId, List(Of PropertyData))))
        Dim col As New Microsoft.VisualBasic.Collection
        '组装构件列表
        Dim elemAndTypeList As New List(Of Element)
        ' Instances and types are handled alike. The two lists must not share an element, because
        ' dicvalue.Add rejects a repeated Id.
        If Not eleList Is Nothing AndAlso eleList.Count > 0 Then elemAndTypeList.AddRange(eleList.ToList())
        If Not eleTypeList Is Nothing AndAlso eleTypeList.Count > 0 Then elemAndTypeList.AddRange(eleTypeList.ToList())
        If elemAndTypeList.Count = 0 Then Return

        Dim dicvalue As Dictionary(Of ElementId, List(Of PropertyData))
        '组装构件的数据
        If Not elemAndTypeList Is Nothing AndAlso elemAndTypeList.Count > 0 Then
            dicvalue = New Dictionary(Of ElementId, List(Of PropertyData))
            For Each elem As Element In elemAndTypeList
                Dim propDatas As List(Of PropertyData) = RevitLib.RevitDBOClass.GetProperties(elem, guidValue)
                ' Elements with no properties under guidValue are left out of the result entirely.
                If propDatas.Count = 0 Then Continue For
                '将数据表中的guid属性添加到构件属性中
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1 Step 1
                    Dim isExist As Boolean = False
                    Dim propTemp As New PropertyData
                    ' Column 0 of each table row is cleaned of brackets and the "_prilanix"
                    ' suffix, so "[Height_prilanix]" becomes "Height". It is then appended with an
                    ' empty value only if the element lacks a property by that name.
                    propTemp.propertyName = ds.Tables(0).Rows(i).Item(0).ToString.Replace("[", "").ToString.Replace("]", "").ToString.Replace("_prilanix", "")
                    propTemp.propertyValue = ""
                    For Each pdata As PropertyData In propDatas
                        If pdata.propertyName = propTemp.propertyName Then
                            isExist = True
                            Exit For
                        End If
                    Next
                    If isExist = False Then propDatas.Add(propTemp)
                Next
                dicvalue.Add(elem.Id, propDatas)
            Next
            If dicvalue.Count = 0 Then Return
            ' dic must already exist; Dictionary.Add throws if guidValue is already a key, so each
            ' GUID can be gathered only once per dictionary.
            dic.Add(guidValue, dicvalue)
        End If
    End Sub
End Class

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class HoleBqjUsing
    Implements IExternalCommand


    ''' <summary>
    ''' These fields are refreshed on each Execute and only read within that call.
    ''' </summary>
    Dim m_revit As Autodesk.Revit.UI.ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document  '文档

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' When FloorHoleGJForm.bOpen is True, the command does nothing and still returns
        ' Succeeded.
        If FloorHoleGJForm.bOpen = False Then

            RebarFunc.PubModule.InitRebarFuncCommandData(commandData)

            '初始化
            m_revit = commandData
            m_app = commandData.Application.Application
            m_activeDoc = commandData.Application.ActiveUIDocument.Document
            ' Floors are read from the shared Func.PubModule.doc, not from m_activeDoc; an empty
            ' result ends the command after a tip.
            Dim col As Collection = RevitLib.RevitDBOClass.Get_Revit_AllFloorNumber(Func.PubModule.doc)
            If col.Count = 0 Then
                NewUserControlProject.PromptWindow.FloorTips(Func.PubModule.doc, "项目中没有添加楼层，无法添加楼板预留洞。")
                Return Result.Succeeded
            End If

            Dim aP As Autodesk.Revit.DB.ViewPlan = TryCast(m_activeDoc.ActiveView, Autodesk.Revit.DB.ViewPlan)
            ' Outside a plan view, the user must pick a floor in SelectFloorForm, and anything but
            ' OK cancels the command.
            If aP Is Nothing Then
                Dim form As New SelectFloorForm
                form.init(m_revit.Application)
                form.ShowDialog()
                If form.DialogResult <> System.Windows.Forms.DialogResult.OK Then
                    Return Result.Succeeded
                End If
            Else
                Dim vt As Autodesk.Revit.DB.ViewFamilyType = TryCast(m_activeDoc.GetElement(aP.GetTypeId), Autodesk.Revit.DB.ViewFamilyType)
                ' Compares the ViewFamily enum names, so only FloorPlan and CeilingPlan view types
                ' continue.
                If vt.ViewFamily.ToString <> "FloorPlan" AndAlso vt.ViewFamily.ToString <> "CeilingPlan" Then  '楼层
                    MsgBox("当前视图不是楼层平面", MsgBoxStyle.OkOnly, "提示")
                    Return Result.Succeeded
                End If
            End If


            Dim fenzu As New Transaction(m_activeDoc, "添加门窗赋值参数")
            fenzu.Start()
            Try

            Dim testF As Autodesk.Revit.DB.Family = RevitLib.CreateDetailElement.GetFamily(m_activeDoc, "门套")
            Dim tfs As List(Of Autodesk.Revit.DB.Element) = RevitVersionClass.GetFamilySymbols(testF)
            Dim ddd As Autodesk.Revit.DB.FamilySymbol = tfs(0)
            ' Revit requires an inactive FamilySymbol to be activated inside a transaction before
            ' instances of it can be placed. tfs(0) throws if the family has no symbols, which
            ' rolls back the transaction.
            If ddd.IsActive = False Then
                ddd.Activate()
            End If

            fenzu.Commit()
            Catch
                If fenzu.GetStatus() = TransactionStatus.Started Then fenzu.RollBack()
                Throw
            End Try

            Dim fdf As New FloorHoleGJForm
            fdf.init(m_activeDoc)
            ' The form is shown modeless with an owner handle, so Execute returns while the form
            ' stays open.
            fdf.Show(New PeltaTia.WindowsHandler())

        End If

        Return Result.Succeeded
    End Function


End Class
