''' <summary>
''' The modelling module's project data that its windows share.
''' </summary>
Public Class DbManager
    Public Property FloorManager As FloorManager
End Class

Public Module DbModule
    ''' <summary>The project data of the open project.</summary>
    Public m_DbM As New DbManager
End Module
