''' <summary>
''' Holds one layer record (identifier, bottom depth, thickness, rock or soil name, layer number),
''' with an optional list of cell values each paired with its header string.
''' </summary>
Public Class GdcDataClass
    Public Property Id As String
    Public Property BottomDepth As Double
    Public Property Thickness As Double
    Public Property NameOfRockSoil As String
    Public Property LayerNumber As String


    Public prow As List(Of InfData)

    Public Class InfData
        Public CellValue As String
        Public HeadStr As String

        Public Sub New(CellValue As String, HeadStr As String)
            Me.CellValue = CellValue
            Me.HeadStr = HeadStr
        End Sub
    End Class

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The second argument H is stored as Thickness, before BottomDepth; if prow is omitted, the
    ''' field stays Nothing rather than an empty list.
    ''' </summary>
    Public Sub New(Id As String, H As Double, BottomDepth As Double, NameOfRockSoil As String, LayerNumber As String, Optional prow As List(Of InfData) = Nothing)
        Me.Id = Id
        Me.Thickness = H
        Me.BottomDepth = BottomDepth
        Me.NameOfRockSoil = NameOfRockSoil
        Me.LayerNumber = LayerNumber
        Me.prow = prow
    End Sub
End Class
