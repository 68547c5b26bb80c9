' Event data carrying only which ReportDataType changed, fixed at construction.
Imports RaldaZa.AzBase3D

Public Class ReportDataChangedEventArgs
    Inherits EventArgs
    Private ReadOnly _changeType As ReportDataType

    Public ReadOnly Property ChangeType As ReportDataType
        Get
            Return _changeType
        End Get
    End Property

    Public Sub New(changeType As ReportDataType)
        _changeType = changeType
    End Sub

End Class
