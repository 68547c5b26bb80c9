' Data holders with only public fields and no methods, carrying preview and pipe-line information
' such as layer, colour, diameter, offsets, levels, and system and type settings.
Imports System.Drawing
Imports CadLib

''' <summary>
''' The abstract base supplies only the shared layer and diameter fields.
''' </summary>
Public MustInherit Class AZFMPreviewDataClass

    Public LayerName As String

    Public LayerColor As System.Drawing.Color

    Public Diameter As String

End Class

Public Class PreviewDataClass

    Public Identification As String

    Public Offset As Integer

    Public UpOffset As Integer

    Public DownOffset As Integer

    Public SystemType As String

    Public LineType As String

    Public UpLevel As String

    Public DownLevel As String

    Public Diameter As String

    Public Number As String

    Public UpType As String

    Public DownType As String

End Class

''' <summary>
''' Unlike PreviewDataClass, this record keeps diameter and offset as numbers and system and pipe
''' types as Revit element ids.
''' </summary>
Public Class PipeLineClass
    Public Id As Integer
    Public SprayerID As String
    Public HostName As String
    Public IsMian As Boolean = False
    Public IsFlow As Boolean = False
    Public HostIndex As String
    Public LayerName As String
    Public LayerColor As Autodesk.Revit.DB.Color
    Public Diameter As Double
    Public Offset As Double
    ''' <summary>
    ''' The CadLib graphics block holding this line's geometry.
    ''' </summary>
    Public PipeLine As GraphicsBlock
    Public SystemType As Autodesk.Revit.DB.ElementId
    Public PipeType As Autodesk.Revit.DB.ElementId

End Class
