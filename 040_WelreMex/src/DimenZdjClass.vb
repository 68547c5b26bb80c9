' Bundles an element id, three points with a list of MEP curves paired with numbers, a flag, named
' numeric values, a symbol string and a view into public fields that only the constructors set.
Imports Autodesk.Revit.DB

Public Class DimenZdjClass
    Public _eleid As ElementId
    Public _LimitPoints As (XYZ, XYZ, XYZ, List(Of (MEPCurve, Double)))
    Public _direcChange As Boolean
    Public _dimemsionValue As Dictionary(Of String, Double)
    Public _symbol As String
    Public _preview As View

    Public Sub New(ByVal eleid As ElementId, ByVal LimitPoints As (XYZ, XYZ, XYZ, List(Of (MEPCurve, Double))), ByVal direcChange As Boolean, ByVal dimemsionValue As Dictionary(Of String, Double), ByVal symbol As String, ByVal preview As View)
        _eleid = eleid
        _LimitPoints = LimitPoints
        _direcChange = direcChange
        _dimemsionValue = dimemsionValue
        _symbol = symbol
        _preview = preview
    End Sub

    ''' <summary>
    ''' This shorter constructor leaves _direcChange at False and _dimemsionValue at Nothing, so
    ''' code reading the dictionary must check for Nothing first.
    ''' </summary>
    Public Sub New(ByVal eleid As ElementId, ByVal LimitPoints As (XYZ, XYZ, XYZ, List(Of (MEPCurve, Double))), ByVal symbol As String, ByVal preview As View)
        _eleid = eleid
        _LimitPoints = LimitPoints
        _symbol = symbol
        _preview = preview
    End Sub
End Class
