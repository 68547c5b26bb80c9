Imports Autodesk.Revit.DB

''' <summary>
''' What ElementCreate's Draw* methods are given to make one element: the document, and the class (构件类型) that
''' the element and its type take. When HasClassifyType is False the method picks the class itself (by the type's
''' name through the classification table, or a fixed default). Lengths are in the units each field names.
''' </summary>
Public MustInherit Class DrawParam
    Public Doc As Document
    Public HasClassifyType As Boolean
    Public ClassifyType As String
End Class

''' <summary>A column at InsertPt (feet) on BottomLevel, up to TopLevel (none: 3000 mm high).</summary>
Public Class DrawParamColumn
    Inherits DrawParam
    Public Symbol As FamilySymbol
    Public InsertPt As XYZ
    Public BottomLevel As Level
    Public TopLevel As Level
    ''' <summary>Degrees, counterclockwise.</summary>
    Public Rotate As Double
    Public IsMirror As Boolean
    ''' <summary>Elevations of the column's bottom and top, mm; both 0: the levels' own.</summary>
    Public BottomHeight As Double
    Public TopHeight As Double
End Class

''' <summary>A pad footing at InsertPt (feet) on BottomLevel.</summary>
Public Class DrawParamIF
    Inherits DrawParam
    Public Symbol As FamilySymbol
    Public InsertPt As XYZ
    Public BottomLevel As Level
    ''' <summary>Degrees, counterclockwise.</summary>
    Public Rotate As Double
    Public IsMirror As Boolean
    ''' <summary>The elevation of the footing's top, m.</summary>
    Public TopOfferLevle As Double
End Class

''' <summary>A beam along Location (feet): a framing beam on TopLevel, a foundation beam on BottomLevel.</summary>
Public Class DrawParamBeam
    Inherits DrawParam
    Public Symbol As FamilySymbol
    Public Location As Curve
    Public BottomLevel As Level
    Public TopLevel As Level
    ''' <summary>Offsets of the beam's ends from its level, m.</summary>
    Public StartOffset As Double
    Public EndOffset As Double
End Class

''' <summary>A slab of the outline Prolefile (feet): a floor on TopLevel, a raft on BottomLevel; a ramp slopes
''' along AxisSPt-AxisEPt.</summary>
Public Class DrawParamBoard
    Inherits DrawParam
    Public Name As String
    Public Prolefile As CurveArray
    ''' <summary>Thickness and offset from the level, mm.</summary>
    Public Thick As Double
    Public Offset As Double
    Public TopLevel As Level
    Public BottomLevel As Level
    Public IsRamp As Boolean
    Public AxisSPt As XYZ
    Public AxisEPt As XYZ
    Public slope As Double
End Class

''' <summary>A door, window or opening at InsertPt (feet) in the wall HostId, on BottomLevel.</summary>
Public Class DrawParamMCD
    Inherits DrawParam
    Public Symbol As FamilySymbol
    Public HostId As ElementId
    Public InsertPt As XYZ
    Public BottomLevel As Level
    ''' <summary>The sill height above the wall's base, mm.</summary>
    Public WindowHeight As Double
End Class

''' <summary>A wall along Location (feet) from BottomLevel to TopLevel.</summary>
Public Class DrawParamWall
    Inherits DrawParam
    Public Name As String
    Public Location As Curve
    ''' <summary>mm.</summary>
    Public Width As Double
    Public BottomLevel As Level
    Public TopLevel As Level
    ''' <summary>Elevations of the wall's base and top, m; both 0: the levels' own.</summary>
    Public BottomLevelHeight As Double
    Public TopLevleHeight As Double
End Class

''' <summary>
''' A slab bar drawn from leftXYZ to rightXYZ (feet) on the slabs BoardElemIdList. TypeName is the bar's kind:
''' BMJ top bars, BDJ bottom bars, BWDJ temperature bars, BFJ negative (support) bars, KBMJ bars across slabs, ZJCJ a
''' raft's middle layer. A support bar may stand on a support (BeamIdOrWallId, 0: none).
''' </summary>
Public Class DrawParamBoardRebar
    Inherits DrawParam
    ''' <summary>The bar's name and its mark (the type is named Name-BoardRebarBz).</summary>
    Public Name As String
    Public BoardRebarBz As String
    Public TypeName As String
    Public BoardElemIdList As New List(Of Integer)
    Public leftXYZ As XYZ
    Public rightXYZ As XYZ
    Public BeamIdOrWallId As Integer
    ''' <summary>The supports that a bar across slabs is cut at (Layout "PressZz").</summary>
    Public BeamIdAndWallList As New List(Of Element)
    ''' <summary>"PressZz": cut at the supports; "PressOther": drawn as without a support; else cut at the slab edges.</summary>
    Public Layout As String
    ''' <summary>"左", "右" or both ways, for a support bar without a support.</summary>
    Public Direction As String
    ''' <summary>A support bar's kind: "单挑" one side, "双挑" both sides.</summary>
    Public TCType As String
    ''' <summary>Where the bar's lengths are measured from (names of the family's choices).</summary>
    Public DtStar As String
    Public StStar As String
    Public KbmjStar As String
    Public Loction As String
    ''' <summary>Lengths, mm: the two layout ranges, the bar's reach on each side, the support's width on each side.</summary>
    Public BzfwLen1 As Double
    Public BzfwLen2 As Double
    Public LeftSize As Double
    Public RigthSize As Double
    Public LzzWide As Double
    Public RzzWide As Double
End Class
