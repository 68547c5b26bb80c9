''' <summary>
''' Maps dockable pane enum values to fixed Guids, using a dictionary that is built lazily the first
''' time it is used.
''' </summary>
Public Class RevitDockablePaneId
    Private Shared _dicGuid As Dictionary(Of RevitDockablePaneEnum, Guid) = Nothing
    Public Shared Function GetRevitDockablePaneId(en As RevitDockablePaneEnum) As Guid
        Dim tmp As Guid = Guid.Empty
        InitDic()
        ' An enum value with no entry in the dictionary returns Guid.Empty.
        If _dicGuid.ContainsKey(en) Then tmp = _dicGuid(en)
        Return tmp
    End Function
    Private Shared Sub InitDic()
        If _dicGuid Is Nothing Then
            _dicGuid = New Dictionary(Of RevitDockablePaneEnum, Guid)
            _dicGuid.Add(RevitDockablePaneEnum.属性, New Guid("{1CD3E12F-DB38-40B6-B38D-C6927025CDCF}"))
            _dicGuid.Add(RevitDockablePaneEnum.单构件查量, New Guid("{2319F2C4-8A29-42DE-93A5-84192CAC96AB}"))
        End If
    End Sub

    Public Shared ReadOnly Property GuidDiction As Dictionary(Of RevitDockablePaneEnum, Guid)
        Get
            ' Calls InitDic first so callers never receive the dictionary as Nothing.
            InitDic()
            Return _dicGuid
        End Get
    End Property

End Class
