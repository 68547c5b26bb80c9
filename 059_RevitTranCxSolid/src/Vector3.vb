Imports System.Math
Imports CxGeometryLib
Imports CXSolidClass
Imports GraphicsMathLib
Imports Autodesk.Revit.DB

''' <summary>
''' A two-dimensional vector class.
''' </summary>
Public Class Vector2
    Inherits BaseVector2
    Implements IEquatable(Of Vector2)
    ' Differences in vector component values less than this epsilon are considered equal.
    Private Const epsilon As Double = 0.0000001

    ''' <summary>
    ''' Construct a vector with all components = 0.
    ''' </summary>
    Public Sub New()
        ' Vector2 stores components exactly as given, with no snapping of tiny values to zero.
        X = 0.0
        Y = 0.0
    End Sub

    ''' <summary>
    ''' Construct a vector with x-axis and y-axis component values.
    ''' </summary>
    ''' <param name="x">x-axis component.</param>
    ''' <param name="y">y-axis component.</param>
    Public Sub New(ByVal x As Double, ByVal y As Double)
        Me.X = x
        Me.Y = y
    End Sub


    ''' <summary>
    ''' An override of ToString()
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        Return "(" & X & "," & Y & ")"
    End Function


    ''' <summary>
    ''' Type-safe equality test for IEquatable(Of Vector2).
    ''' </summary>
    ''' <param name="other">Vector to compare.</param>
    ''' <returns>True if equal.</returns>
    Public Overloads Function Equals(ByVal other As Vector2) As Boolean Implements IEquatable(Of Vector2).Equals
        ' Each component is compared within epsilon, so (1, 2) equals (1.00000005, 2), but a
        ' difference of exactly 1E-7 is not equal.
        Return Abs(X - other.X) < epsilon AndAlso _
            Abs(Y - other.Y) < epsilon
    End Function

    ''' <summary>
    ''' Untyped equality test.
    ''' </summary>
    ''' <param name="other">Vector to compare.</param>
    ''' <returns>True if equal to Vector2.</returns>
    Public Overrides Overloads Function Equals(ByVal other As Object) As Boolean
        ' Nothing and any object that is not a Vector2 give False rather than throwing.
        Return If(TypeOf (other) Is Vector2, Equals(CType(other, Vector2)), False)
    End Function

End Class

''' <summary>
''' A three-dimensional vector class.
''' </summary>
Public Class Vector3
    Inherits BaseVector3
    Implements IEquatable(Of Vector3)
    ' Differences in vector component values less than this epsilon are considered equal.
    Private Const epsilon As Double = 0.0000001


    ''' <summary>
    ''' Construct a vector with all components = 0.
    ''' </summary>
    Public Sub New()
        X = 0.0
        Y = 0.0
        Z = 0.0
    End Sub

    Public Sub New(ByVal pt As XYZ)
        ' A component whose magnitude is below epsilon is stored as exactly 0, so 3E-8 and -3E-8
        ' both become 0 and the tolerance test in Equals starts from clean zeros.
        X = IIf(Abs(CDbl(pt.X)) < epsilon, 0, pt.X)
        Y = IIf(Abs(CDbl(pt.Y)) < epsilon, 0, pt.Y)
        Z = IIf(Abs(CDbl(pt.Z)) < epsilon, 0, pt.Z)

    End Sub

    Public Sub New(ByVal pt As CxXYZ)
        ' The same snapping to zero applies to CxXYZ input, so vectors built from either point
        ' type compare alike.
        X = IIf(Abs(CDbl(pt.X)) < epsilon, 0, pt.X)
        Y = IIf(Abs(CDbl(pt.Y)) < epsilon, 0, pt.Y)
        Z = IIf(Abs(CDbl(pt.Z)) < epsilon, 0, pt.Z)

    End Sub

    ''' <summary>
    ''' Construct a vector with x-axis, y-axis, and z-axis component values.
    ''' </summary>
    ''' <param name="x">x-axis component.</param>
    ''' <param name="y">y-axis component.</param>
    ''' <param name="z">z-axis component.</param>
    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        ' Snapping applies to raw components too, so New Vector3(1E-9, 2, 0) equals New Vector3(0,
        ' 2, 0).
        Me.X = IIf(Abs(CDbl(x)) < epsilon, 0, x)
        Me.Y = IIf(Abs(CDbl(y)) < epsilon, 0, y)
        Me.Z = IIf(Abs(CDbl(z)) < epsilon, 0, z)

    End Sub

    ''' <summary>
    ''' An override of ToString()
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        ' The output looks like "(1,2,3)". Each number is formatted with the current culture, so a
        ' comma decimal separator makes the commas ambiguous.
        Return "(" & X & "," & Y & "," & Z & ")"
    End Function

    ''' <summary>
    ''' Type-safe equality test for IEquatable(Of Vector3).
    ''' </summary>
    ''' <param name="other">Vector to compare.</param>
    ''' <returns>True if equal.</returns>
    Public Overloads Function Equals(ByVal other As Vector3) As Boolean Implements IEquatable(Of Vector3).Equals
        Return Abs(X - other.X) < epsilon AndAlso _
            Abs(Y - other.Y) < epsilon AndAlso _
            Abs(Z - other.Z) < epsilon
    End Function

    ''' <summary>
    ''' Untyped equality test.
    ''' </summary>
    ''' <param name="other">Vector to compare.</param>
    ''' <returns>True if equal to Vector3.</returns>
    Public Overrides Overloads Function Equals(ByVal other As Object) As Boolean
        Return If(TypeOf (other) Is Vector3, Equals(CType(other, Vector3)), False)
    End Function

End Class
