Imports SqlDB

''' <summary>
''' 初始化: hands this library the project database and the system folder (081 MainForm, 076 CPT3D)
''' and loads or drops the in-memory copy of the component tables that MemoryProperDataClass reads.
''' </summary>
Public Class Init
    ''' <summary>The project database and the program's system folder, for every class of this library.</summary>
    Public Sub Init(ByVal db As DbClass, ByVal Path As String)
        g_db = db
        SysPath = Path
    End Sub

    ''' <summary>
    ''' IsSingle True: the height and size lookups ask the database each time (one component). False: the
    ''' component tables are read once into MemoryProperDataClass.ProperData (a whole floor or project).
    ''' </summary>
    Public Sub InitProperData(ByVal IsSingle As Boolean)
        MemoryProperDataClass.IsSingleCalc = IsSingle
        If IsSingle Then Exit Sub
        Dim data As New Collection
        Call New ProperDataClass().GetProperData(data)
        MemoryProperDataClass.ProperData = data
    End Sub

    ''' <summary>Drops the in-memory tables that InitProperData read.</summary>
    Public Sub ClearProperData()
        MemoryProperDataClass.ProperData = Nothing
    End Sub
End Class
