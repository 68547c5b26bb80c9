' Handles an external event that creates or updates wall-material settings, which are stored as
' properties on a text note type in the active document. The caller sets CreateOrChange and, for
' an update, the three strings, then raises the event; Execute runs later inside a transaction. A
' Create run finds or makes the settings type and keeps it in WallMaterial, which a later update
' run writes to.
Imports DevExpress.XtraEditors.Repository
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports FuncIxreVik
Imports RevitLibIxreVik

Namespace NewUserControlProjectLorleRel
    Public Class WallMaterialData
        Implements IExternalEventHandler
        ''' <summary>
        ''' Set only by a Create run, and the update branch writes to it, so a Create run must
        ''' happen first.
        ''' </summary>
        Public WallMaterial As TextNoteType = Nothing '存储墙材质的TextNote类
        Public CreateOrChange As String = ""
        Public TQStr As String = ""
        Public QTQStr As String = ""
        Public LBstr As String = ""
        Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
            ' Any other value, including the empty default, takes the update path.
            If CreateOrChange = "Create" Then
                Dim WallMaterialTran As New Transaction(app.ActiveUIDocument.Document, "CteateWallMaterial")
                WallMaterialTran.Start()
                Dim tempList As List(Of Element) = GetRevitElementClass.GetElementType(app.ActiveUIDocument.Document, "墙体材质类型")
                ' If no type of that kind exists, a new one is made and given default material
                ' lists; otherwise the first one found is reused unchanged.
                If tempList Is Nothing OrElse tempList.Count = 0 Then
                    ChangeElemTypeFrm.WallMaterial = DataGeting.NewTextNoteType(app.ActiveUIDocument.Document, "WallMaterial", -1, 0, False, 0.004938)
                    WallMaterial = ChangeElemTypeFrm.WallMaterial
                    '给墙体材质原型添加属性规则
                    RevitDBOClass.AddProperty(ChangeElemTypeFrm.WallMaterial, RevitDBOClass.GetEntity("墙体材质类型", doc, Nothing, ""))
                    '设置属性规则中的属性默认值
                    RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "砼墙材质", "混凝土", app.ActiveUIDocument.Document)
                    RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "砌体墙材质", "普通砖,加气砼", app.ActiveUIDocument.Document)
                    RevitDBOClass.SetPropertyValue(ChangeElemTypeFrm.WallMaterial, "栏板材质", "混凝土,砖", app.ActiveUIDocument.Document)
                Else
                    WallMaterial = tempList(0)
                End If
                WallMaterialTran.Commit()
            Else
                Dim ChangeWallMaterialTran As New Transaction(app.ActiveUIDocument.Document, "ChangeWallMaterial")
                ChangeWallMaterialTran.Start()
                ' Each of the three strings is passed to its property exactly as set, including an
                ' empty string.
                RevitDBOClass.SetPropertyValue(WallMaterial, "砼墙材质", TQStr, app.ActiveUIDocument.Document)
                RevitDBOClass.SetPropertyValue(WallMaterial, "砌体墙材质", QTQStr, app.ActiveUIDocument.Document)
                RevitDBOClass.SetPropertyValue(WallMaterial, "栏板材质", LBstr, app.ActiveUIDocument.Document)
                ChangeWallMaterialTran.Commit()
            End If
        End Sub

        Public Function GetName() As String Implements IExternalEventHandler.GetName
            Return "WallMaterialData"
        End Function
    End Class

End Namespace
