' Starts the classification panel as a Revit external command. It first loads the function and
' property data through AZCommInit, and stops quietly if that fails. If the data loads, it shows
' AZClassificationSortShow3DFrm as a modeless window, so the command returns while the form stays
' open. IsFromOpen stops a second copy from opening: it finds an already open form and brings it
' forward instead.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Data.SqlServerCe
Imports RaldaZa.Az3D.Base
Imports RaldaZa.NetExtension.Interface

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class AZCptSort
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Result Implements IExternalCommand.Execute
        Dim rvtApp = commandData.Application
        m_doc = commandData.Application.ActiveUIDocument.Document

        '数据库前置设置，加载基础数据库，然后取得项目数据库
        Dim strErr As String = ""
        Dim strFuncDBTable As String = ""
        ' If initialisation fails, the command still returns Succeeded, so Revit reports no error
        ' and no form appears.
        If Not AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, strErr, strFuncDBTable, g_db, Nothing) Then
            Return Result.Succeeded
        End If

        '显示分类图元面板
        Dim CptSortFrm As AZClassificationSortShow3DFrm
        CptSortFrm = New AZClassificationSortShow3DFrm()
        ' An already open form counts as open only when its Name matches this new instance's Name.
        If Me.IsFromOpen(CptSortFrm) = False Then
            CptSortFrm.InitFrm(rvtApp, True)
            CptSortFrm.Show()
        Else
            ' The fresh instance was never shown and is not needed, so it is disposed here.
            CptSortFrm.Dispose()
        End If

        Return Result.Succeeded

    End Function

    '判断当前Frm是否已Show
    Function IsFromOpen(ByVal ofrm As System.Windows.Forms.Form) As Boolean
        IsFromOpen = False
        For Each frm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If frm.Name = ofrm.Name Then
                ' Setting TopMost to True and then back to False raises the existing form to the
                ' front without keeping it above other windows.
                frm.TopMost = True
                frm.TopMost = False
                IsFromOpen = True
                Exit For
            End If
        Next
    End Function

End Class
