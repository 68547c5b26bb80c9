' External event handler that makes sure a text note type is available and publishes it through
' ChangeElemTypeFrm.WallMaterial for other code to read. Inside one transaction it looks up
' element types under the name 文字类型. If none exist, it creates one and attaches and fills its
' extensible-storage properties. Otherwise it takes the first type returned.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Mechanical
Imports RevitLib.BaseOperateClass
Imports System.Windows.Forms

Public Class SelectHandler
    Implements IExternalEventHandler
    Public seleID As New List(Of ElementId)
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    Private m_uiapp As UIDocument
    Private ints() As Integer = {-2000011, -2000151, _
                                         -2000100, -2000126, -2000032, -2000120, -2000014, _
                                         -2001300, -2001330, -2001320, -2000023}
    Public Sub Execute(ByVal app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute

        m_app = app.Application
        m_uiapp = app.ActiveUIDocument
        m_activeDoc = app.ActiveUIDocument.Document
        Dim tr As Transaction
        tr = New Transaction(m_activeDoc, "选择文字的属性")
        tr.Start()
        Dim elems As List(Of Element) = RevitLib.GetRevitElementClass.GetElementType(m_activeDoc, "文字类型")
        If elems Is Nothing OrElse elems.Count = 0 Then
            '没有文字类型，创建一个新的
            ChangeElemTypeFrm.WallMaterial = ComponentFunctionLib.GeometryClass.NewTextNoteType(m_activeDoc, "3.5_国标_仿宋", -1, 0, False, 0.004938)

            ' The entity is fetched from PubModule.m_doc, while the new type and its property
            ' values belong to m_activeDoc.
            RevitLib.RevitDBOClass.AddProperty(ChangeElemTypeFrm.WallMaterial,
                                                   RevitLib.RevitDBOClass.GetEntity("文字类型", PubModule.m_doc))
            ' The font, background and extra-spacing values are written only on a newly created
            ' type; an existing type taken below is used as it is.
            RevitLib.RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "字体", "仿宋_GB2312", m_activeDoc)
            RevitLib.RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "背景", "透明", m_activeDoc)
            RevitLib.RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "额外间距", "0", m_activeDoc)

        Else
            ' With several text types, the one chosen depends only on the order GetElementType
            ' returns them in.
            ChangeElemTypeFrm.WallMaterial = elems(0) '获取第一个文字类型
        End If

        tr.Commit()
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName

        Return "ChangeHandler"
    End Function

End Class
