Imports Func
Partial Public Class FormProj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 工程设置 opens on the project's own data: the concrete-grade lists, the project, floor and paper tables, the
    ''' concrete grades, the beam-end conditions, the calculation mode and the rule, bill and quota library names.
    ''' The floor groups found now are kept in OrigFloorNums, so btnSave can drop the results of groups that go.
    ''' </summary>
    Private Sub FormProj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetItemsValKJZ(0, 0)
        SetItemsValTQ(0, 0)
        SetItemsValLB(0, 0)
        SetItemsValQTGJ(0, 0)
        Loadprj_project()
        Loadprj_floor()
        Loadprj_paper()
        Loadprj_cpt_TQD()
        Loadprj_cpt_TQD2()
        Loadprj_cpt_GirderTJ()
        Loadprj_CaleMode()
        LoadCalRule(PubProc.ProjectPath)
        LoadQdk(PubProc.ProjectPath)
        LoadDek(PubProc.ProjectPath)
        PaperClass.ResoleveCalsFloor(OrigFloorNums)
    End Sub
End Class
