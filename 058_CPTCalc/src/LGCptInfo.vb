' Wall record holding a length and a list of line graphics; the list stays Nothing until assigned.
Imports CXSolidClass
Imports BIMBaseCS.Data
Imports BIMBaseNet
Imports BIMBaseNet.DB.Struct
Imports GraphicsMathLib
Imports CadLib

Public Class LGCptInfo : Inherits WallCptInfo
    Public Length As Double
    Public LineGraphicses As List(Of GraphicsBlock)
    Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
    End Sub
End Class
