''' <summary>
''' One floor of the project as the modelling module keeps it: a storey, or a mezzanine within a storey. Elevations
''' (Level, TopLevel) are in metres, the storey height in millimetres. Each floor stands on a level of the model
''' (ElementId); a mezzanine also has a level at its top (NextElementId). 0 stands for a level not yet in the model.
''' Numbers: a storey is numbered …, -2, -1, 1, 2, … from the first storey at or above zero; a mezzanine takes its
''' storey's number (Num, ParentNum) and a floor number of its own, the storey's followed by two digits
''' (CxFmCommon.RegexClass reads it back).
''' </summary>
Public Class FloorLevel
    Public Property Name As String
    ''' <summary>The floor's own number (a mezzanine: its storey's number and its own two digits).</summary>
    Public Property FloorId As Integer
    ''' <summary>The number of the storey the floor is or belongs to.</summary>
    Public Property Num As Integer
    ''' <summary>For a mezzanine, the number of its storey; 0 for a storey.</summary>
    Public Property ParentNum As Integer
    ''' <summary>For a mezzanine, its number within the storey (1, 2, …).</summary>
    Public Property InterFloorNum As Integer
    Public Property IsInterFloor As Boolean
    Public Property IsFirstFloor As Boolean
    ''' <summary>The elevation of the floor, m.</summary>
    Public Property Level As Double
    ''' <summary>The height up to the floor above, mm.</summary>
    Public Property Height As Double
    Public Property ElementId As Integer
    Public Property NextElementId As Integer

    ''' <summary>The elevation of the floor's top, m.</summary>
    Public ReadOnly Property TopLevel As Double
        Get
            Return Level + Height / 1000
        End Get
    End Property

    ''' <summary>
    ''' The name of the floor's level in the model: the floor's name for the level it stands on; for a mezzanine's
    ''' top level (isBottom False) the name followed by "顶".
    ''' </summary>
    Public Function GetRevitName(Optional ByVal isBottom As Boolean = True) As String
        If isBottom Then Return Name
        Return Name & "顶"
    End Function

    ''' <summary>
    ''' A storey: its number, its height (mm) and its elevation (m).
    ''' </summary>
    Public Shared Function CreateFloorLevel(ByVal num As Integer, ByVal height As Double, ByVal level As Double) As FloorLevel
        Return New FloorLevel With {.FloorId = num, .Num = num, .Height = height, .Level = level}
    End Function

    ''' <summary>
    ''' A mezzanine of the storey parent: its number within the storey and its elevation (m).
    ''' </summary>
    Public Shared Function CreateInterFloorLevel(ByVal parent As FloorLevel, ByVal interFloorNum As Integer, ByVal level As Double) As FloorLevel
        Return New FloorLevel With {
            .FloorId = parent.FloorId * 100 + Math.Sign(parent.FloorId) * interFloorNum,
            .Num = parent.Num,
            .ParentNum = parent.Num,
            .InterFloorNum = interFloorNum,
            .IsInterFloor = True,
            .Level = level}
    End Function
End Class
