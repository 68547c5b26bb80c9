' Converts a planar closed curve array into a 2D graphics block, and a 2D block back into a Revit
' curve loop. Both directions first call GetRelativeCoordinate on a curve array for the frame
' values, then hand those same values to the matching transform. The reverse direction therefore
' also needs a curve array to set its frame.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Math
Imports System.Web
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class GeometryClass



#Region "曲线数组与2D图形之间的转换（平面）"

    ''' <summary>
    ''' 2.1平面曲线数组转化为二维图形
    ''' </summary>
    Public Shared Function CruveArrToGB(ByVal closeCurveArr As CurveArray) As CadLib.GraphicsBlock
        Dim gb As CadLib.GraphicsBlock = Nothing

        Dim cutLine As Line = Nothing
        Dim normalLine As Line = Nothing
        Dim basePnt As XYZ = Nothing
        Dim RDirVec As XYZ = Nothing
        Dim UDirVec As XYZ = Nothing
        ' Both methods set projectDir to "X" before passing it with the frame values, so the two
        ' directions start from the same setting.
        Dim projectDir As String = "X"
        ' This runs before the transform because the transform receives the frame variables handed
        ' to this call.
        RevitCXConversionLib.TransformGraphy.GetRelativeCoordinate(closeCurveArr, cutLine, normalLine, basePnt, RDirVec, UDirVec, projectDir)
        gb = RevitCXConversionLib.TransformGraphy.Transform3DTo2DGraphy(closeCurveArr, cutLine, normalLine, basePnt, RDirVec, UDirVec, projectDir)

        Return gb
    End Function

    ''' <summary>
    ''' 2.2二维图形转化为平面曲线数组
    ''' </summary>
    Public Shared Function GBToCruveArr(ByVal gb As CadLib.UnionBlock, ByVal curveArr As CurveArray) As CurveLoop
        Dim cLoop As CurveLoop = Nothing

        Dim cutLine As Line = Nothing
        Dim normalLine As Line = Nothing
        Dim basePnt As XYZ = Nothing
        Dim RDirVec As XYZ = Nothing
        Dim UDirVec As XYZ = Nothing
        Dim projectDir As String = "X"
        ' The frame comes from curveArr, not from gb, so the loop is placed relative to whatever
        ' curves are passed in.
        RevitCXConversionLib.TransformGraphy.GetRelativeCoordinate(curveArr, cutLine, normalLine, basePnt, RDirVec, UDirVec, projectDir)
        cLoop = RevitCXConversionLib.TransformGraphy.Transform2DTo3DGraphy(gb, cutLine, normalLine, basePnt, RDirVec, UDirVec, projectDir)


        Return cLoop
    End Function

#End Region


End Class
