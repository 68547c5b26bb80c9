' Declares RectangleBound, an enumeration with four integer-valued members numbered 0 to 3.
Imports GraphicsMathLib.GeoGlobal
Imports System.Math
Imports System.Linq.Enumerable
Imports System.Security.Principal
Imports CadLib
Imports System.Windows.Forms
Imports GraphicsMathLib.GeoMath
Public Enum RectangleBound
    ''' <summary>
    ''' None is 0, so a RectangleBound field or variable left unassigned holds None.
    ''' </summary>
    [None] = 0
    AllLine = 1
    TopLeft = 2
    ExceptBottom = 3
End Enum
