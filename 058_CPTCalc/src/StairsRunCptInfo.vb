' Stair-run record that reads the run width, the tread width and height, and the tread count from
' the element through FieldNameDic keys. It exposes line graphics and a solid through ILineCptInfo
' and ISolidCptInfo, and takes its floor data from the element's elevation.
Imports BIMBaseCS.Data
Imports SqlDbOperating
Imports CadLib
Imports GraphicsMathLib
Imports CXSolidClass
Imports BIMBaseNet
Imports CxGeometryLib
Imports BIMBaseNet.DB.Struct

Public Class StairsRunCptInfo : Inherits BaseCptInfo : Implements ILineCptInfo, ISolidCptInfo
    Public Width As Double
    Public StrudDeep As Double
    Public TreadWidth As Double
    Public PracticalWidth As Double
    Public TreadHeight As Double
    Public TreadCount As Integer
    Public TreadCount1 As Integer
    Public Length As Double
    Public Path As New List(Of CxCurve)
    Public FootprintBoundary As New List(Of CxCurve)
    Private _LineGraphics As GraphicsBlock
    Private _solid As CptSolid
    Public IsStairsRun As Boolean
    Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        Width = GetBPValueDbl(elem, FieldNameDic("楼梯段宽度"))
        TreadWidth = GetBPValueDbl(elem, FieldNameDic("踏步宽度"))
        TreadHeight = GetBPValueDbl(elem, FieldNameDic("踏步高度"))
        ' The Double result is narrowed to Integer with Visual Basic rounding to nearest even, so
        ' 12.5 becomes 12 and 13.5 becomes 14.
        TreadCount = GetBPValueDbl(elem, FieldNameDic("拓展属性表中踏步个数"))
        ' Reads the same key as TreadCount, so both counts start equal.
        TreadCount1 = GetBPValueDbl(elem, FieldNameDic("拓展属性表中踏步个数"))
    End Sub
 
    Public ReadOnly Property LineGraphics As CadLib.GraphicsBlock Implements ILineCptInfo.LineGraphics
        Get
            Return _LineGraphics
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()

    End Sub

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

End Class
