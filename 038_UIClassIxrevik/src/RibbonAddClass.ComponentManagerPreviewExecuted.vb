''' <summary>
''' The other half of RibbonAddClass, written from the first: the tabs that the start locked by discipline, and their
''' unlocking once the licence names the discipline.
''' </summary>
Partial Public Class RibbonAddClass
    ''' <summary>
    ''' Discipline (the "jor" of a configuration entry) to the tabs locked under it (NodeLoadTab fills it).
    ''' </summary>
    Private jorTableDic As Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' Before a ribbon command runs, once the licence poll has begun (dogcheck): the tabs of each discipline that the
    ''' licence grants (LockClass.AllLoginClass.GetDicNames; none where the lock can't be asked) are enabled; the
    ''' others stay locked.
    ''' </summary>
    Private Sub ComponentManager_PreviewExecuted(sender As Object, e As EventArgs)
        If Not dogcheck OrElse jorTableDic Is Nothing Then Return
        For Each major In LockClass.AllLoginClass.GetDicNames().Keys
            If jorTableDic.ContainsKey(major) Then RevitLibIxreVik.RevitClass.IsEnabledRibbonItem(True, jorTableDic(major))
        Next
    End Sub
End Class
