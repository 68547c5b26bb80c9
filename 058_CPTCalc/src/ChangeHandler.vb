' External event handler that, inside one transaction, rebuilds the extensible-storage properties
' of an element or element type held by ChangeElemTypeFrm. It reads elem, elemtype, m_ClassName,
' WallT and m_WallMaterial through ChangeElemTypeFrm, so these must be set before the event is
' raised. When elemtype is Nothing, elem has its properties cleared and re-added from the entity
' for m_ClassName. Otherwise elemtype gets the same treatment, the form reloads from it, and its
' wall-type property is written.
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

Public Class ChangeHandler
    Implements IExternalEventHandler
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute

        m_app = app.Application
        m_activeDoc = app.ActiveUIDocument.Document
        Dim tr As Transaction
        tr = New Transaction(m_activeDoc, "修改墙类型")
        tr.Start()
        If ChangeElemTypeFrm.elemtype Is Nothing Then
            '再重新赋默认属性
            RevitLib.RevitDBOClass.ClearProperty(ChangeElemTypeFrm.elem)
            Dim featurelist As ExtensibleStorage.Entity
            featurelist = RevitLib.RevitDBOClass.GetEntity(ChangeElemTypeFrm.m_ClassName, m_activeDoc)
            RevitLib.RevitDBOClass.AddProperty(ChangeElemTypeFrm.elem, featurelist)
        Else
            RevitLib.RevitDBOClass.ClearProperty(ChangeElemTypeFrm.elemtype)
            Dim featurelist As ExtensibleStorage.Entity
            featurelist = RevitLib.RevitDBOClass.GetEntity(ChangeElemTypeFrm.m_ClassName, m_activeDoc)
            RevitLib.RevitDBOClass.AddProperty(ChangeElemTypeFrm.elemtype, featurelist)
            ChangeElemTypeFrm.RefreshAllData(ChangeElemTypeFrm.elemtype)
            ' The stored wall-type text is WallT followed directly by m_WallMaterial, with no
            ' separator.
            RevitLib.RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.elemtype, "墙类型", ChangeElemTypeFrm.WallT & ChangeElemTypeFrm.m_WallMaterial, m_activeDoc)
        End If
        tr.Commit()
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName

        Return "ChangeHandler"
    End Function

End Class
