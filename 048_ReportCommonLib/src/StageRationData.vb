''' <summary>
''' One material line of a stage (分阶段) ration, as GetDataClass.GetStageRationData reads it from
''' the stage ration table and 058's stage report saves it back. Written from those callers (the
''' class is not in the tree): plain fields, no checks.
''' </summary>
Public Class StageRationData
    Public id As Integer
    Public classname As String
    Public itemName As String
    Public materialID As Integer
    Public materialCatalogID As Integer
    Public materialNo As String
    Public materialName As String
    Public rationID As Integer
    Public rationNo As String
    Public rationName As String
    Public rationStander As String
    Public rationUnit As String
    Public rationTransformValue As Double
    Public rationLoss As String
    Public rationSum As Double
    Public rationFormula As String
    Public rationParentId As Integer
End Class
