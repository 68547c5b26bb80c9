' RebarPort.Class1: the commands that the report window (NewReport.Ruback) asks of the host that opened it (031's
' report commands handle them: GetAreaInfo); absent from the tree, written from those callers.
Public Class Class1
    Public Enum EReportCmd
        ''' <summary>读建筑面积: the building-area regions of the model.</summary>
        ReadJZMJ
    End Enum
End Class
