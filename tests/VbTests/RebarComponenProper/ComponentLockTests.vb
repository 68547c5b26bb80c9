Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports RebarComponenProper
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 031 批量锁定构件 / 批量解锁构件 (ComponentLockCmd, ComponentUnLockCmd): what each command runs on the selection once
''' its GJCheckDog has passed (ComponentLockClass in the command's transaction), read back as 027 LockedComponentForm
''' reads a locked member (its 锁定信息 property).
''' </summary>
<TestFixture>
Public Class ComponentLockTests
    Private Const OldGuid As String = "d1f2e3d4-0000-0000-0000-000000000031"
    Private Const NewGuid As String = "d1f2e3d4-0000-0000-0000-000000000032"

    ''' <summary>Two walls with the program's properties (the second one already locked) and one without.</summary>
    Private Shared Function LockModel() As Document
        Dim doc As Document = Open(
            <Model version="2019">
                <Schema guid=<%= OldGuid %> name="CXProperty"><Field name="数据集合" container="Map" key="System.String" type="System.String"/></Schema>
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="3" name="200" width="200"/>
                <Wall id="5" type="3" baseLevel="2" height="3000"><Line from="0,0,0" to="4000,0,0"/>
                    <Entity schema=<%= OldGuid %>><Item field="数据集合" key="构件类型">墙</Item></Entity></Wall>
                <Wall id="6" type="3" baseLevel="2" height="3000"><Line from="0,2000,0" to="4000,2000,0"/>
                    <Entity schema=<%= OldGuid %>><Item field="数据集合" key="构件类型">墙</Item><Item field="数据集合" key="锁定信息">锁定</Item></Entity></Wall>
                <Wall id="7" type="3" baseLevel="2" height="3000"><Line from="0,4000,0" to="4000,4000,0"/></Wall>
            </Model>)
        RevitDBOClass.NewInitProPerties(doc, PropertyFile("墙", OldGuid, NewGuid, "构件类型", "锁定信息"))
        Return doc
    End Function

    Private Shared Sub RunOnSelection(doc As Document, lockIt As Boolean, ParamArray ids() As Integer)
        Dim selected As List(Of Element) = ids.Select(Function(i) doc.GetElement(New ElementId(i))).ToList()
        Dim lockHelper As New ComponentLockClass()
        lockHelper.init(doc, selected)
        Change(doc, Sub()
                        If lockIt Then lockHelper.LockComponent() Else lockHelper.UnLockComponent()
                    End Sub)
    End Sub

    Private Shared Function LockInfo(doc As Document, id As Integer) As String
        Return RevitDBOClass.GetPropertyValue(doc.GetElement(New ElementId(id)), "锁定信息", doc)
    End Function

    <Test>
    Public Sub LockingMarksTheSelectedMembersAsLocked()
        Dim doc As Document = LockModel()
        RunOnSelection(doc, True, 5, 7)
        Assert.That(LockInfo(doc, 5), [Is].EqualTo("锁定"))
        Assert.That(LockInfo(doc, 7), [Is].Empty, "a member without the program's properties is left as it is")
        Assert.That(doc.GetElement(New ElementId(7)).GetEntitySchemaGuids(), [Is].Empty)
    End Sub

    <Test>
    Public Sub UnlockingClearsTheLockOfTheSelectedMembersOnly()
        Dim doc As Document = LockModel()
        RunOnSelection(doc, True, 5)
        RunOnSelection(doc, False, 6)
        Assert.That(LockInfo(doc, 6), [Is].Empty)
        Assert.That(LockInfo(doc, 5), [Is].EqualTo("锁定"), "a member outside the selection stays locked")
    End Sub
End Class
