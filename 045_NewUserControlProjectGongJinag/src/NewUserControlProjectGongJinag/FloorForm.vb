' Saves floor settings as Revit levels and then attaches data to them. The confirm button runs two
' transactions in turn. In the first, a new NewFloorSetUserCtrl gets the form's existing level
' lists and is handed an empty LevelDefinition list through SavePrj_Floor, and CreateLevels
' updates or creates a level for each entry, writing new element ids back into the list. In the
' second, GetFLevelValue uses that same list to set or clear each level's properties through
' RevitDBOClass and to create a missing structural plan view. doc must be assigned before the
' confirm button is clicked.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports DevExpress.XtraEditors
Imports RevitLibIxreVik

Namespace NewUserControlProjectGongJinag
Public Class FloorForm

    ''' <summary>
    ''' Both lists are assigned by reference onto the settings control when saving, so the control
    ''' works on the caller's own list objects.
    ''' </summary>
    Public existinglevels As New List(Of LevelDefinition)()
    Public existingFloorlevels As New List(Of LevelDefinition)()
    ''' <summary>
    ''' Both transactions are built on this document, so it must be set before Button1 is clicked.
    ''' </summary>
    Public doc As Document
    ''' <summary>
    ''' Closes without opening a transaction, so the document is left unchanged.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' If saving or level creation throws, this transaction is rolled back and the exception
        ' rethrown, so the second transaction and the OK result are never reached.
        Dim tranxx1 As New Transaction(doc, "create")
        tranxx1.Start()
        Dim StrList As New List(Of String)
        Dim NewFloorSetUserCtrl As New NewFloorSetUserCtrl
        Dim levels As New List(Of LevelDefinition)()
        NewFloorSetUserCtrl.existingFloorlevels = existingFloorlevels
        NewFloorSetUserCtrl.existinglevels = existinglevels
        '保存楼层设置
        Try
            ' levels starts empty, and CreateLevels handles whatever entries SavePrj_Floor leaves
            ' in it. The same list, now carrying element ids, later feeds GetFLevelValue.
            NewFloorSetUserCtrl.SavePrj_Floor(levels)
            CreateLevels(doc, levels)
        Catch
            tranxx1.RollBack()
            Throw
        End Try
        tranxx1.Commit()
        Dim tranxx As New Transaction(doc, "save")
        tranxx.Start()
        '创建视图关联
        GetFLevelValue(doc, levels, StrList)
        tranxx.Commit()
        ' OK tells the caller that both transactions were committed.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' An entry with an mElementId has that level updated in place, and an entry without one gets a
    ''' new level whose id is stored back into the entry. Return 1 converts to True, the only value
    ''' this returns.
    ''' </summary>
    Public Shared Function CreateLevels(doc As Document, levels As List(Of LevelDefinition)) As Boolean
        Dim pViewFamilyTypeElementId As ElementId = Nothing
        Dim pCol As FilteredElementCollector = (New FilteredElementCollector(doc)).OfClass(GetType(ViewFamilyType))
        Dim viewTypes As IEnumerable(Of ViewFamilyType) = From elem In pCol Let type = CType(elem, ViewFamilyType) Where type.Name = "{3D}" Select type
        Dim pCol1 As FilteredElementCollector = (New FilteredElementCollector(doc)).OfClass(GetType(ViewFamilyType))
        Dim viewTypespl As IEnumerable(Of ViewFamilyType) = From elem In pCol1 Let type = CType(elem, ViewFamilyType) Where type.ViewFamily = ViewFamily.StructuralPlan Select type
        For i = 0 To levels.Count - 1
            If levels(i).mElementId IsNot Nothing Then
                Dim pNewLevel1 As Element = doc.GetElement(levels(i).mElementId)
                ' The entry's elevation is scaled by 1000 and divided by 304.8 mm per foot,
                ' turning metres into Revit's internal feet: 3.0 becomes 3 / 304.8 * 1000 ≈ 9.843
                ' ft.
                pNewLevel1.Parameter(BuiltInParameter.LEVEL_ELEV).Set(levels(i).mElevation / 304.8 * 1000)
                pNewLevel1.Parameter(BuiltInParameter.DATUM_TEXT).Set(levels(i).mName)
                '添加楼层编号属性
                If levels(i).Number IsNot Nothing Then
                    pNewLevel1.Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY).Set(1)
                Else
                    pNewLevel1.Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY).Set(0)
                End If
            Else
                Dim pNewLevel As Level = RevitVersionClass.NewLevel(doc, levels(i).mElevation / 304.8 * 1000)
                ' Writing the id back changes the caller's list, and this is how GetFLevelValue
                ' finds the new level.
                levels(i).mElementId = pNewLevel.Id
                pNewLevel.Name = levels(i).mName
                '添加楼层编号属性
                If levels(i).Number IsNot Nothing Then
                    pNewLevel.Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY).Set(1)
                Else
                    pNewLevel.Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY).Set(0)
                End If
            End If
        Next
        Return 1
    End Function

    Public Shared Sub GetFLevelValue(doc As Document, levels As List(Of LevelDefinition), ByRef ClassNameList As List(Of String))
        Dim pCol As FilteredElementCollector = (New FilteredElementCollector(doc)).OfClass(GetType(ViewFamilyType))
        ' Only the first structural plan type is used, and First throws if the document has none
        ' when a numbered level still needs a view.
        Dim viewTypes As IEnumerable(Of ViewFamilyType) = From elem In pCol Let type = CType(elem, ViewFamilyType) Where type.ViewFamily = ViewFamily.StructuralPlan Select type

        For i = 0 To levels.Count - 1
            Dim pNewLevel1 As Element = doc.GetElement(levels(i).mElementId)
            '添加楼层编号属性
            If levels(i).Number IsNot Nothing Then
                ' A numbered level gets the floor-property entity attached, and then each field of
                ' its definition is copied into it with one SetPropertyValue call per property.
                RevitDBOClass.AddProperty(pNewLevel1, RevitDBOClass.GetEntity(EntityClassNameEnum.楼层属性.ToString, doc, Nothing, ""))
                RevitDBOClass.SetPropertyValue(pNewLevel1, "楼层编号", levels(i).Number, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "框架柱砼强度等级", levels(i).KJZTQDDJ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "框架柱砼类型", levels(i).KJZTLX, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "框架柱抗渗等级", levels(i).KJZKSDJ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "砼墙砼强度等级", levels(i).TQTQDDJ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "砼墙砼类型", levels(i).TQTLX, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "砼墙密实性", levels(i).TQMSX, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "砼墙抗渗等级", levels(i).TQKSDJ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "梁砼强度等级", levels(i).LTQDDJ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "梁砼类型", levels(i).LTLX, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "梁密实性", levels(i).LMSX, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "梁抗渗等级", levels(i).LKSDJ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "板砼强度等级", levels(i).FloorTQDDJ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "板砼类型", levels(i).FloorTLX, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "板密实性", levels(i).FloorMSX, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "板抗渗等级", levels(i).FloorKSDJ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "楼梯砼强度等级", levels(i).LtTQDDJ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "楼梯砼类型", levels(i).LtTLX, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "楼梯密实性", levels(i).LtMSX, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "楼梯抗渗等级", levels(i).LtKSDJ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "砖墙砌体材质", levels(i).ZQQTCZ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "砖墙砂浆强度", levels(i).ZQSJQD, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "砖柱砌体材质", levels(i).ZZQTCZ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "砖柱砂浆强度", levels(i).ZZSJQD, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "条基砌体材质", levels(i).TJQTCZ, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "条基砂浆强度", levels(i).TJSJQD, doc)
                RevitDBOClass.SetPropertyValue(pNewLevel1, "楼层类型", levels(i).FloorType, doc)
                ' A plan view is created only when GetFloorViewPs finds none for this level, so
                ' saving again does not add duplicate views.
                If RevitFloorClass.GetFloorViewPs(doc, pNewLevel1).Count = 0 Then
                    ViewPlan.Create(doc, viewTypes.First().Id, pNewLevel1.Id)
                End If
            Else
                ' A level without a Number has its attached properties cleared, so removing its
                ' number also removes the data.
                RevitDBOClass.ClearProperty(pNewLevel1)
            End If
        Next
    End Sub
End Class


End Namespace
