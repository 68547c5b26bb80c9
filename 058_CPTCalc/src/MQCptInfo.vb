' Wall record holding a footprint-roof flag, an area, a formula string and an outline curve list.
Imports BIMBaseCS.Data
Imports GraphicsMathLib
Imports CXSolidClass

Public Class MQCptInfo : Inherits WallCptInfo
    Public IsFootPrintRoof As Boolean = False
    Public Area As Double
    Public Formula As String
    Public OutlineCurves As List(Of CptCurve)

    Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
    End Sub
End Class
