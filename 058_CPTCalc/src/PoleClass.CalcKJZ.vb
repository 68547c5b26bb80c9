' Works out the column calculation for the current element by its section type, sending
' rectangles, circles and other shapes to separate routines, and gives helpers for a curve-placed
' element's tilt angle and for whether its top is flat.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB

Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.Creation
Imports System
Imports CptLib
Imports CptLib.CptSolidCalc
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.PubModule
Imports LockClass
Imports Graphics2DLib
Imports CadLib
Imports Autodesk.Revit.DB.Mechanical
Imports RevitCXConversionLib.RevitElementConvert
Imports ComponentLib

Partial Public Class PoleClass

    Inherits BaseGraphy

    ''' <summary>
    ''' Point-placed or unplaced elements count as upright; for a curve-placed element the angle is
    ''' acos(1/xs) in degrees, so xs = 2 gives 60.
    ''' </summary>
    Private Function GetPoleAngle(ByVal elem As Element) As Double
        If elem.Location Is Nothing OrElse TypeOf elem.Location Is LocationPoint Then
            Return 0
        ElseIf TypeOf elem.Location Is LocationCurve Then
            Dim g As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, elem)
            If g Is Nothing Then Return 0
            Dim xs As Double = GriderClass.GetGirderXS(g, elem)
            Return Math.Acos(1 / xs) * 180 / Math.PI
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Any exception while reading the parameter is swallowed and gives False.
    ''' </summary>
    Private Function IsTopFlat(ByVal elem As Element, ByRef graphy As GraphicsBlock) As Boolean
        If TypeOf elem Is FamilyInstance AndAlso TypeOf elem.Location Is LocationCurve Then
            Try
                If elem.Parameter(CType(-1150204, BuiltInParameter)).AsValueString() = S_13384 Then Return True
            Catch ex As Exception
            End Try
        End If
        Return False
    End Function

    Private Sub CalcKJZ()
        ' When IsUD fails, the S_13384 type is forced, so the polygon routine is used.
        If Not IsUD(m_doc, curEle, CurGraphy) Then strAreaType = S_13384
        Select Case strAreaType
            Case S_13368
                Dim width As Double = 0
                Dim height As Double = 0
                If Slanted Then
                    width = SlantedPoleWidth
                    height = SlantedPoleHeight
                Else
                    Dim slope As Double = 0
                    BaseGraphy.CalcArea(Me.CurGraphy, width, height, slope)
                End If
                ' CInt rounds the dimensions to whole numbers before the rectangle routine.
                Me.CalcKJZRect(CInt(width), CInt(height))
            Case S_13376
                CalcKJZCircle()
            Case S_13384
                '异形
                CalcKJZPoly()
            ' An unrecognised section type does no calculation.
            Case Else
                Exit Sub
        End Select

    End Sub
End Class
