' Handles Revit external events, choosing the work by the command string in OrderStr: creating or
' editing the wall-material type, refreshing element classification properties, or selecting
' elements in a 3D view. The caller fills m_DataList, m_NoDataList, m_AllElems, selectElems and mf
' before raising the event, and Execute reads them inside the Revit API context. A refresh first
' rewrites properties in the active document with RefreshAllData. RefreshAllDataByLinkDocs then
' unloads each loaded link, opens its file, runs the same refresh, saves, and reloads the link.
' Last, the form's link list is rebuilt and the document references it stores are repointed before
' its grid reloads.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports FuncIxreVik
Imports SqlDbOperating
Namespace NewUserControlProjectGongJinag
Public Class RefreshDatas
    Implements IExternalEventHandler
    ''' <summary>
    ''' Holds inner Collections of ElemInfo, read from index 1 as VB Collections are; each ElemInfo
    ''' gives a target ClassName and WallMaterial for one element of the document whose file name
    ''' equals its DocName.
    ''' </summary>
    Public m_DataList As New Collection
    ''' <summary>
    ''' Per document, matched by full PathName, lists ids whose classification RefreshAllData clears
    ''' when they still carry a "构件类型" value.
    ''' </summary>
    Public m_NoDataList As New List(Of DocNameAndElemids)
    ''' <summary>
    ''' Keyed by a document's full PathName; each value is a Collection keyed by an element id's
    ''' string, holding the ElementIds of related elements that get the same property changes as
    ''' that element.
    ''' </summary>
    Public m_AllElems As New Collection
    Public m_doc As Document
    Public selectElems As New List(Of ElementId)
    Public mf As MainForm
    ''' <summary>
    ''' Set by the caller before raising the event; Execute acts only on "CreateWallMaterial",
    ''' "Refresh", "Select" and "ChangeWallMaterial", and any other value does nothing.
    ''' </summary>
    Public OrderStr As String = ""
    ''' <summary>
    ''' These three strings are written by ChangeWallMaterial to "砼墙材质", "砌体墙材质" and "栏板材质", but
    ''' only when a "墙体材质类型" type already exists.
    ''' </summary>
    Public TQStr As String = ""
    Public QTQStr As String = ""
    Public LBstr As String = ""
    Public Sub Execute(ByVal app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        m_doc = app.ActiveUIDocument.Document
        ' GetWallMaterial commits a new type in its own transaction before the dialog opens, so on
        ' OK ChangeWallMaterial finds a non-empty list and writes the dialog's strings; on cancel
        ' the default values stay.
        If OrderStr = "CreateWallMaterial" Then
            Call GetWallMaterial(m_doc)

            Dim frm As New WallMaterialForm
            frm.TopLevel = True
            frm.init(m_doc)
            If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                TQStr = frm.TQStr
                QTQStr = frm.QTQStr
                LBstr = frm.LBstr
                Call ChangeWallMaterial(m_doc)
            End If
            Return
        ElseIf OrderStr = "Refresh" Then
            Call RefreshAllData(m_doc)
            Call RefreshAllDataByLinkDocs(m_doc, app.Application)
            ' RefreshAllDataByLinkDocs unloaded and reloaded every link, so link Document objects
            ' held by the form may no longer be current; the list is rebuilt and entries are
            ' matched by full path to take the new documents.
            mf.ClassLinkDocs.Clear()
            mf.GetAllLinkDoc(m_doc)
            For Each clasLinkDoc In mf.ClassLinkDocs
                For i = 0 To mf.m_NoDataList.Count - 1
                    Dim docandelem = mf.m_NoDataList(i)
                    If clasLinkDoc.linkDoc.PathName = docandelem.docName Then
                        docandelem.m_doc = clasLinkDoc.linkDoc
                    End If
                Next
                For i = 0 To mf.m_DocAndElemidsList.Count - 1
                    Dim docandelem = mf.m_DocAndElemidsList(i)
                    If clasLinkDoc.linkDoc.PathName = docandelem.docName Then
                        docandelem.m_doc = clasLinkDoc.linkDoc
                    End If
                Next
            Next
            mf.LoadDatagrid()
            Return
        ElseIf OrderStr = "Select" Then
            ' Selection is applied in the active view only if it is 3D; otherwise a 3D view named
            ' "构件分类三维视图" is created and made active first.
            If m_doc.ActiveView.ViewType = ViewType.ThreeD Then
                RevitLibIxreVik.RevitVersionClass.SetSelectElemIds(app.ActiveUIDocument, selectElems)
            Else
                Dim v3d = RevitLibIxreVik.RevitClass.Create3DView(FuncIxreVik.PubModule.doc, "构件分类三维视图")
                app.ActiveUIDocument.ActiveView = v3d
                RevitLibIxreVik.RevitVersionClass.SetSelectElemIds(app.ActiveUIDocument, selectElems)
            End If
        ElseIf OrderStr = "ChangeWallMaterial" Then
            Call ChangeWallMaterial(m_doc)
        End If
    End Sub
    ''' <summary>
    ''' Runs in one transaction: with no "墙体材质类型" type present it creates "WallMaterial" with fixed
    ''' defaults and ignores TQStr, QTQStr and LBstr; otherwise it overwrites the three values on
    ''' the first type found.
    ''' </summary>
    Public Sub ChangeWallMaterial(ByVal doc As Document)
        Dim trans As Transaction
        trans = New Transaction(doc, "ChangeWallMaterial")
        trans.Start()
        Dim textelm As TextNoteType = Nothing
        Dim list As List(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementType(doc, "墙体材质类型")
        If list Is Nothing OrElse list.Count = 0 Then
            textelm = DataGeting.NewTextNoteType(doc, "WallMaterial", -1, 0, False, 0.004938)
            RevitDBOClass.AddProperty(textelm, RevitDBOClass.GetEntity("墙体材质类型", doc, Nothing, ""))
            RevitDBOClass.SetPropertyValue(textelm, "砼墙材质", "混凝土", doc)
            RevitDBOClass.SetPropertyValue(textelm, "砌体墙材质", "普通砖,加气砼", doc)
            RevitDBOClass.SetPropertyValue(textelm, "栏板材质", "混凝土,砖", doc)
        Else
            textelm = list(0)
            RevitDBOClass.SetPropertyValue(textelm, "砼墙材质", TQStr, doc)
            RevitDBOClass.SetPropertyValue(textelm, "砌体墙材质", QTQStr, doc)
            RevitDBOClass.SetPropertyValue(textelm, "栏板材质", LBstr, doc)
        End If
        trans.Commit()
    End Sub
    ''' <summary>
    ''' Always creates a new "WallMaterial" text note type with the default material lists and keeps
    ''' it in ChangeElemTypeFrm.WallMaterial.
    ''' </summary>
    Public Sub GetWallMaterial(ByVal doc As Document)
        Dim trans As Transaction
        trans = New Transaction(doc, "CreateWallMaterial")
        trans.Start()
        ChangeElemTypeFrm.WallMaterial = DataGeting.NewTextNoteType(doc, "WallMaterial", -1, 0, False, 0.004938)
        RevitDBOClass.AddProperty(ChangeElemTypeFrm.WallMaterial, RevitDBOClass.GetEntity("墙体材质类型", doc, Nothing, ""))
        RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "砼墙材质", "混凝土", doc)
        RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "砌体墙材质", "普通砖,加气砼", doc)
        RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "栏板材质", "混凝土,砖", doc)
        trans.Commit()
    End Sub
    ''' <summary>
    ''' All property writes for one document share the single "Add Property" transaction, committed
    ''' at the end.
    ''' </summary>
    Private Sub RefreshAllData(ByVal doc As Document)
        ' ElemInfo is matched by file name only, while m_AllElems and m_NoDataList are keyed by
        ' full path: "C:\p\a.rvt" splits to give "a.rvt".
        Dim tname() As String = doc.PathName.Split("\")
        Dim filetitle As String = tname(tname.Count - 1)
        Using trans As New Transaction(doc, "Add Property")
        trans.Start()
        Dim mydic As New Dictionary(Of String, List(Of Element))
        For i As Integer = 1 To m_DataList.Count
            For Each data As ElemInfo In CType(m_DataList(i), Collection)
                If data.DocName = filetitle Then
                    Dim elem As Element = doc.GetElement(data.ElemId)
                    If elem Is Nothing Then Continue For

                    ' Under "轨道交通" the stored class is read from "显示类型" instead of "构件类型"; Nothing
                    ' becomes "" so the comparison with ClassName below stays valid.
                    Dim OldClassName As String = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
                    If mf.funName = "轨道交通" Then
                        OldClassName = RevitDBOClass.GetProperValue(elem, doc, "显示类型")
                    End If
                    If OldClassName Is Nothing Then
                        OldClassName = ""
                    End If
                    ' The prefix is joined to the material later: class "砌体外墙" with material "加气砼"
                    ' gives "砌体墙-加气砼".
                    Dim qianzui As String = ""
                    If data.ClassName = "砌体内墙" OrElse data.ClassName = "砌体外墙" Then
                        qianzui = "砌体墙-"
                    ElseIf data.ClassName = "栏板" Then
                        qianzui = "栏板-"
                    ElseIf data.ClassName = "砼内墙" OrElse data.ClassName = "砼外墙" Then
                        qianzui = "砼墙-"
                    End If
                    ' With no related elements the whole element is skipped, including the
                    ' wall-material step.
                    Dim elems As Collection = CType(CType(m_AllElems(doc.PathName), Collection)(data.ElemId.ToString), Collection)
                    If elems Is Nothing OrElse elems.Count = 0 Then
                        Continue For
                    End If
                    If OldClassName <> data.ClassName Then
                        ' Under "轨道交通" the caption is mapped to an entity name through the
                        ' database. Otherwise it is used as is. A caption without a mapping
                        ' leaves the element as it was.
                        Dim entityname = getEntity(data.ClassName)
                        If entityname Is Nothing AndAlso data.ClassName <> "" Then Continue For
                        ' An empty target class only clears the element and its related elements;
                        ' a non-empty one clears and then attaches the new entity.
                        RevitDBOClass.ClearProperty(elem)
                        If data.ClassName = "" OrElse data.ClassName Is Nothing Then
                            If CType(m_AllElems(doc.PathName), Collection).Contains(data.ElemId.ToString) Then
                                For Each elemid As ElementId In elems
                                    Dim elemm As Element = doc.GetElement(elemid)
                                    If elemm Is Nothing OrElse elemm.IsValidObject = False Then
                                        Continue For
                                    End If
                                    RevitDBOClass.ClearProperty(elemm)
                                Next
                            End If

                        Else

                            Dim newentity = RevitLibIxreVik.RevitDBOClass.GetEntity(entityname, doc, Nothing, "")
                            RevitDBOClass.AddProperty(elem, newentity)
                            RevitDBOClass.SetPropertyValue(elem, "显示类型", data.ClassName, doc)
                            ' Called with the element's integer id, its name and the entity name
                            ' after the display type is set.
                            Call DBOperationClass.GetPub_cpt_ItemId(elem.Id.IntegerValue, elem.Name, entityname)
                            If CType(m_AllElems(doc.PathName), Collection).Contains(data.ElemId.ToString) Then
                                For Each elemid As ElementId In elems
                                    Dim elemm As Element = doc.GetElement(elemid)
                                    If elemm Is Nothing OrElse elemm.IsValidObject = False Then
                                        Continue For
                                    End If
                                    RevitDBOClass.ClearProperty(elemm)
                                    RevitDBOClass.AddProperty(elemm, newentity)
                                    RevitDBOClass.SetPropertyValue(elemm, "显示类型", data.ClassName, doc)
                                Next
                            End If
                        End If
                    Else
                        ' With the class unchanged the main element is left as is, but related
                        ' elements are re-stamped, except ids that GetElementIdByClassName returns
                        ' for this class.
                        Dim entityname = getEntity(data.ClassName)
                        If entityname Is Nothing Then Continue For
                        Dim newentity = RevitLibIxreVik.RevitDBOClass.GetEntity(entityname, doc, Nothing, "")
                        If CType(m_AllElems(doc.PathName), Collection).Contains(data.ElemId.ToString) Then
                            Dim types = RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, data.ClassName)
                            For Each elemid As ElementId In elems
                                If types.Contains(elemid) Then
                                    Continue For
                                End If
                                Dim elemm As Element = doc.GetElement(elemid)
                                If elemm Is Nothing OrElse elemm.IsValidObject = False Then
                                    Continue For
                                End If
                                RevitDBOClass.ClearProperty(elemm)
                                RevitDBOClass.AddProperty(elemm, newentity)
                                RevitDBOClass.SetPropertyValue(elemm, "显示类型", data.ClassName, doc)
                            Next

                        End If
                    End If

                    ' For the five wall classes a missing material gets a default written back
                    ' into the ElemInfo: masonry "普通砖", concrete "混凝土", and "栏板" for parapets,
                    ' which yields "栏板-栏板".
                    If data.ClassName = "砌体内墙" OrElse data.ClassName = "砌体外墙" OrElse data.ClassName = "砼内墙" OrElse data.ClassName = "砼外墙" OrElse data.ClassName = "栏板" Then
                        If data.WallMaterial = "" OrElse data.WallMaterial = Nothing Then
                            Select Case data.ClassName
                                Case "砌体内墙", "砌体外墙"
                                    data.WallMaterial = "普通砖"
                                Case "砼内墙", "砼外墙"
                                    data.WallMaterial = "混凝土"
                                Case "栏板"
                                    data.WallMaterial = "栏板"
                            End Select
                        End If
                        RevitDBOClass.SetPropertyValue(elem, "墙体材质", qianzui & data.WallMaterial, doc)
                        If CType(m_AllElems(doc.PathName), Collection).Contains(data.ElemId.ToString) Then
                            For Each elemid As ElementId In elems
                                Dim elemm As Element = doc.GetElement(elemid)
                                If elemm Is Nothing OrElse elemm.IsValidObject = False Then
                                    Continue For
                                End If
                                RevitDBOClass.SetPropertyValue(elemm, "墙体材质", qianzui & data.WallMaterial, doc)
                            Next
                        End If
                    End If
                    ' Only "窗帘" elements whose name contains "布艺帘" get "窗帘辅料延伸宽度" set to "0.2".
                    If data.ClassName = "窗帘" Then
                        If elem.Name.Contains("布艺帘") Then
                            RevitDBOClass.SetPropertyValue(elem, "窗帘辅料延伸宽度", "0.2", doc)
                        End If
                    End If
                End If
            Next
        Next
        ' Only the first entry whose docName equals this document's full path is processed,
        ' because of the Exit For below.
        For Each docandelem In m_NoDataList
            If doc.PathName = docandelem.docName Then
                For Each elemid In docandelem.m_DataListId
                    Dim eleme As Element = doc.GetElement(elemid)
                    If eleme Is Nothing Then
                        Continue For
                    End If
                    Dim classname = RevitLibIxreVik.RevitDBOClass.GetProperValue(eleme, doc, "构件类型")
                    ' Ids with no "构件类型" value are skipped, so elements that are already
                    ' unclassified are left as they are.
                    If classname Is Nothing OrElse classname = "" Then
                        Continue For
                    End If
                    RevitLibIxreVik.RevitDBOClass.ClearProperty(eleme)
                    If CType(m_AllElems(doc.PathName), Collection).Contains(elemid.ToString) Then
                        Dim elems = CType(CType(m_AllElems(doc.PathName), Collection)(elemid.ToString), Collection)
                        For Each elemid1 As ElementId In elems
                            Dim elemme As Element = doc.GetElement(elemid1)
                            If elemme Is Nothing OrElse elemme.IsValidObject = False Then
                                Continue For
                            End If
                            RevitDBOClass.ClearProperty(elemme)
                        Next
                    End If
                Next
                Exit For
            End If
        Next
        trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Each link is unloaded, its file is opened on its own, refreshed, then closed with its
    ''' changes saved, and the link is loaded again.
    ''' </summary>
    Private Sub RefreshAllDataByLinkDocs(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application)
        ' The active document's loaded links are found here and each one's file is refreshed as a
        ' document of its own.
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
        Dim dlist As List(Of Element) = collector.OfClass(GetType(RevitLinkInstance)).WhereElementIsNotElementType.ToElements.ToList()
        If dlist.Count = 0 Then Return
        ' Set while link files are opened and cleared after the loop.
        RevitClass.IsOpenDoc = True
        Dim linkdoc As Document = Nothing
        For Each elem As Element In dlist
            If TypeOf (elem) Is RevitLinkInstance Then
                Try
                    Dim link As RevitLinkInstance = elem
                    linkdoc = link.GetLinkDocument
                    ' An unloaded link has no document and is skipped.
                    If linkdoc Is Nothing Then
                        Continue For
                    End If
                    Dim linkid As ElementId = elem.GetTypeId
                    Dim Rvtlinktype As RevitLinkType = TryCast(doc.GetElement(linkid), RevitLinkType)
                    Dim filename As String = linkdoc.PathName
                    ' Unloading first lets the same file be opened as a document of its own;
                    ' DefaultLoad answers SaveLinks to Revit's question about modified links.
                    Rvtlinktype.Unload(New DefaultLoad())

                    Dim newdoc As Document = app.OpenDocumentFile(filename)
                    ' If the refresh throws, the file is closed without saving and the exception
                    ' is rethrown to the outer Catch, so reloading this link is skipped and the
                    ' loop moves to the next link.
                    Try
                        Call RefreshAllData(newdoc)
                        newdoc.Close(True)
                    Catch
                        newdoc.Close(False)
                        Throw
                    End Try
                    Rvtlinktype.Load()

                Catch ex As Exception
                End Try
            End If
        Next
        RevitClass.IsOpenDoc = False
    End Sub
    ''' <summary>
    ''' Under "轨道交通" the caption is looked up in pub_cpt_class_map and the first column of the first
    ''' row is returned; a failed query or no row gives Nothing; otherwise the caption itself is
    ''' returned.
    ''' </summary>
    Private Function getEntity(ByVal classname As String) As String
        If mf.funName = "轨道交通" Then
            Dim da As DataSet = Nothing

            Dim Sqlstr As String

            Sqlstr = "select  className from pub_cpt_class_map where caption = ?"
            SqlPublicModule.g_db.SqlParameters.Clear()
            ' The caption is bound to the "?" placeholder as a parameter, not put into the SQL
            ' text.
            SqlPublicModule.g_db.SqlParameters.Add(classname, Nothing, Nothing, Nothing)
            If SqlPublicModule.g_db.QueryInterfacePara(Sqlstr, da, "查询构件类型表不成功！") <> True Then Return Nothing
            If da.Tables(0).Rows.Count = 0 Then Return Nothing
            Return da.Tables(0).Rows(0).Item(0).ToString
        Else
            Return classname
        End If
    End Function
    Private Sub getStairElems(ByVal stair As Autodesk.Revit.DB.Architecture.StairsType, ByRef elems As Collection, ByVal ClassName As String)
    End Sub
#Region "外部事件相关"
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "err"
    End Function
    ''' <summary>
    ''' Callback passed to RevitLinkType.Unload; it answers SaveLinks for any modified link.
    ''' </summary>
    Private Class DefaultLoad
        Implements ISaveSharedCoordinatesCallback
        Public Function GetSaveModifiedLinksOption(link As RevitLinkType) As SaveModifiedLinksOptions Implements ISaveSharedCoordinatesCallback.GetSaveModifiedLinksOption
            Return SaveModifiedLinksOptions.SaveLinks
        End Function
    End Class
#End Region
End Class
''' <summary>
''' Entries of mf.ClassLinkDocs; Execute matches linkDoc.PathName against the docName stored in the
''' form's lists.
''' </summary>
Public Class ClassLinkDoc
    Public linkDoc As Document = Nothing
    Public docElem As Element = Nothing
    Public docName As String = ""
End Class
''' <summary>
''' docName holds a full path; after a refresh Execute sets m_doc to the reloaded link document with
''' that path.
''' </summary>
Public Class DocAndElemids
    Public m_DataListId As New List(Of ElementId)
    Public docName As String = ""
    Public m_doc As Document
End Class
''' <summary>
''' Same shape as DocAndElemids; m_NoDataList entries of this type are matched on docName against a
''' document's full PathName.
''' </summary>
Public Class DocNameAndElemids
    Public m_DataListId As New List(Of ElementId)
    Public docName As String = ""
    Public m_doc As Document
End Class
Public Class DocAndCollection
    Public m_AllElem As New List(Of Collection)
    Public m_doc As Document
End Class
End Namespace
