' Provides small helpers for working with line-based Revit elements. LinesSelectFilter limits
' interactive picking to elements in the lines category. MergeCurveType, LineElement and
' SmoothCurve are plain holders that pair a curve with related data, and they share no state with
' each other. SetZ maps a family name to a fixed negative elevation by substring match, and
' SetSpacing exposes a spacing value as text.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows

''' <summary>
''' 主要用于曲线类构件的前处理时确定几条曲线是否相邻，合并等工作
''' </summary>
''' <remarks></remarks>
''' 
''' 过滤选择线
Public Class LinesSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' The filter decides by category id alone, so only elements in the OST_Lines category can be
    ''' picked and everything else is rejected during selection.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Lines Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every reference on an admitted element is accepted, so all filtering depends on
    ''' AllowElement.
    ''' </summary>
    Public Function AllowReference(ByVal reference As Reference, ByVal position As XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return True
    End Function
End Class

''' <summary>
''' Both fields default to empty strings, so an instance built with the parameterless constructor
''' compares as "" rather than Nothing.
''' </summary>
Public Class MergeCurveType
    Public Type As String = ""
    Public StartEndStr As String = ""
    Public Sub New()

    End Sub

    Public Sub New(_Type As String, _StartEndStr As String)
        Type = _Type
        StartEndStr = _StartEndStr
    End Sub
End Class

''' <summary>
''' Keeps a curve, its center point and its owning element together, so code that works with curves
''' or centers can still reach the element; the parameterless constructor leaves all three fields
''' Nothing.
''' </summary>
Public Class LineElement
    Public Curve As Curve = Nothing
    Public CurveCenterXYZ As XYZ = Nothing
    Public Ele As Element = Nothing

    Public Sub New()

    End Sub

    Public Sub New(tempCurve As Curve, tempCurveCenterXYZ As XYZ, tempEle As Element)
        Curve = tempCurve
        CurveCenterXYZ = tempCurveCenterXYZ
        Ele = tempEle
    End Sub
End Class

Public Class SmoothCurve
    Public OriCurve As Curve = Nothing '初始曲线
    Public SmoothLine As Curve = Nothing '空间位置发生平移的曲线


    Public Sub New()

    End Sub

    Public Sub New(tempOriCurve As Curve)
        OriCurve = tempOriCurve
    End Sub

    Public Sub New(tempOriCurve As Curve, tempSmoothLine As Curve)
        OriCurve = tempOriCurve
        SmoothLine = tempSmoothLine
    End Sub

    ''' <summary>
    ''' MemberwiseClone is shallow, so the copy refers to the same Curve objects as the source and
    ''' only the field slots are independent.
    ''' </summary>
    Public Function Clone() As SmoothCurve
        Return MemberwiseClone
    End Function
End Class

Public Class SetZ
    Public Const Z_RoadLJ As Double = -1000 '路基
    Public Const Z_RoadLC As Double = -900 '路床
    Public Const Z_RoadLM As Double = -800 '路面
    Public Const Z_RoadBYX As Double = -700 '边缘线
    Public Const Z_RoadFJX As Double = -600 '分界线
    Public Const Z_RailwayGG As Double = -500 '轨面
    ''' <summary>
    ''' Substrings are tested in a fixed order and the first match wins. For example, a name
    ''' containing both "路基" and "路面" yields -1000, and a name matching none of them yields 0.
    ''' </summary>
    Public Shared ReadOnly Property GetZ(Familyname As String) As Double
        Get
            If Familyname.Contains("路基") Then
                Return Z_RoadLJ
            ElseIf Familyname.Contains("路床") Then
                Return Z_RoadLC
            ElseIf Familyname.Contains("路面") Then
                Return Z_RoadLM
            ElseIf Familyname.Contains("边缘线") Then
                Return Z_RoadBYX
            ElseIf Familyname.Contains("分界线") Then
                Return Z_RoadFJX
            ElseIf Familyname.Contains("钢轨") Then
                Return Z_RailwayGG
            Else
                Return 0
            End If
        End Get
    End Property

End Class

Public Class SetSpacing
    ''' <summary>
    ''' Kept as text, so callers must parse it before doing arithmetic.
    ''' </summary>
    Public Const Spacing As String = "500"
End Class
