' Plain value structures with no methods: two pair GraphicsBlock geometry with a Revit element and
' two heights, and two hold text records linked to a parent through parent_no or parent_id fields.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CadLib.ReferenceLineClass
Imports CptLib.CptEditResultDb
Imports Func
Imports GraphicsMathLib

Public Structure LevelAreaGraphy
    Dim upheight As Double '总高度
    Dim downheight As Double '离地高度
    ''' <summary>
    ''' Starts as Nothing in a new structure value, so code must allocate it before indexing.
    ''' </summary>
    Dim holes() As GraphicsBlock
    Dim areaGraphy As GraphicsBlock
    Dim elem As Global.Autodesk.Revit.DB.Element
End Structure

Public Structure LevelLineGraphy
    Dim upheight As Double '总高度
    Dim downheight As Double '离地高度
    Dim lineGraphy As GraphicsBlock
    Dim elem As Global.Autodesk.Revit.DB.Element
End Structure

Public Structure SGData
    Dim id As Integer
    Dim pid As Integer
    Dim qd_no As String
    Dim qd_name As String
    Dim qd_dw As String
    Dim result As String
    Dim formula As String
    Dim Pro As String
    Dim is_cs As Integer
    ''' <summary>
    ''' Held as a String while id and pid are Integer, so matching a parent needs a conversion.
    ''' </summary>
    Dim parent_id As String
    Dim parent_qd_no As String
    Dim orderid As Integer
End Structure
Public Structure QdDeData
    Dim qd_no As String
    Dim qd_na As String
    Dim dw As String
    Dim parent_no As String
    Dim is_cs As Integer
End Structure
