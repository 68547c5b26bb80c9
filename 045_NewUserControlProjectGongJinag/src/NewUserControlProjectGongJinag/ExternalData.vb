' Two Revit external event handlers do document work for ChangeElemTypeFrm inside Revit's API
' context, each within its own transaction. ChangeHandler rewrites the property entity attached to
' the dialog's element or element type, using the dialog's class name and material. SelectHandler
' finds or creates the TextNoteType that stores the comma-separated material lists and places it
' in ChangeElemTypeFrm.WallMaterial.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports SqlDB.SqliteSQL
Namespace NewUserControlProjectGongJinag

Public Class ChangeHandler
    Implements IExternalEventHandler

    Dim m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document
    ''' <summary>
    ''' Reads elemtype, elem, m_ClassName, WallT and m_WallMaterial from ChangeElemTypeFrm, so the
    ''' dialog must set them before raising the event. The transaction opened here wraps every
    ''' change; if elemtype is Nothing and elem is no longer valid, it commits with nothing changed.
    ''' </summary>
    Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        m_app = app.Application
        m_activeDoc = app.ActiveUIDocument.Document
        Dim tran As New Transaction(m_activeDoc, "change")
        tran.Start()
        If ChangeElemTypeFrm.elemtype Is Nothing Then '兼容以前编号的参数，不存在族类型时
            ' Element path: the existing property is cleared first, then the entity named by
            ' m_ClassName is attached.
            If ChangeElemTypeFrm.elem.IsValidObject Then
                '清除之前的参数
                RevitLibIxreVik.RevitDBOClass.ClearProperty(ChangeElemTypeFrm.elem)
                '更新所有族之前的参数
                RevitLibIxreVik.RevitDBOClass.AddProperty(ChangeElemTypeFrm.elem, RevitLibIxreVik.RevitDBOClass.GetEntity(ChangeElemTypeFrm.m_ClassName, m_activeDoc, Nothing, ""))

            End If
        Else
            '族类型的修改
            RevitLibIxreVik.RevitDBOClass.ClearProperty(ChangeElemTypeFrm.elemtype)
            '更新所有族之前的参数
            If ChangeElemTypeFrm.m_ClassName <> "" Then
                ' An empty class name leaves the type with its properties cleared and nothing
                ' attached.
                RevitLibIxreVik.RevitDBOClass.AddProperty(ChangeElemTypeFrm.elemtype, RevitLibIxreVik.RevitDBOClass.GetEntity(ChangeElemTypeFrm.m_ClassName, m_activeDoc, Nothing, ""))
            End If
            '刷新赋值
            ChangeElemTypeFrm.RefreshAllData(ChangeElemTypeFrm.elemtype)
            ' Runs after RefreshAllData; the stored value is WallT followed by m_WallMaterial, so
            ' WallT "A" with "混凝土" gives "A混凝土".
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.elemtype, "墙体材质", ChangeElemTypeFrm.WallT + ChangeElemTypeFrm.m_WallMaterial, m_activeDoc)
        End If
        tran.Commit()
    End Sub

    ''' <summary>
    ''' Returns the same name as SelectHandler.GetName.
    ''' </summary>
    Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function

End Class

Public Class SelectHandler
    Implements IExternalEventHandler
    Public seleID As New List(Of ElementId)
    Dim m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document
    Dim m_uiapp As UIDocument
    Private ints() As Integer = {-2000011, -2000151, -2000100, -2000126, -2000032, -2000120, -2000014, -2001300, -2001330, -2001320, -2000023}
    ''' <summary>
    ''' Same find-or-create logic as ChangeTypeForm.Init, but the result goes to
    ''' ChangeElemTypeFrm.WallMaterial. The transaction is needed because creating the TextNoteType
    ''' and setting its properties modify the document.
    ''' </summary>
    Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        m_app = app.Application
        m_uiapp = app.ActiveUIDocument
        m_activeDoc = app.ActiveUIDocument.Document
        Dim tran As New Transaction(m_activeDoc, "selected")
        tran.Start()
        Dim txttype2 As List(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementType(m_activeDoc, "墙体材质类型")
        If txttype2 Is Nothing OrElse txttype2.Count = 0 Then
            '给出一个默认的标注参数
            ChangeElemTypeFrm.WallMaterial = DataGeting.NewTextNoteType(m_activeDoc, "WallMaterial", -1, 0, False, 0.004938)
            '添加为非我们自己定义的参数类型
            RevitLibIxreVik.RevitDBOClass.AddProperty(ChangeElemTypeFrm.WallMaterial, RevitLibIxreVik.RevitDBOClass.GetEntity("墙体材质类型", m_activeDoc, Nothing, ""))
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "砼墙材质", "混凝土", m_activeDoc)
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "砌体墙材质", "普通砖,加气砼", m_activeDoc)
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "栏板材质", "混凝土,砖", m_activeDoc)
        Else
            ' When several elements exist, the first is taken.
            ChangeElemTypeFrm.WallMaterial = txttype2(0)
        End If
        tran.Commit()
    End Sub

    Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function

End Class
End Namespace
