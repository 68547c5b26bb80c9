Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik

''' <summary>
''' The BaseFormInterFace members of the check list, which its files lack. The list reads no picks and
''' converts nothing itself, so, as in AreaDraw, they do nothing.
''' </summary>
Partial Public Class InspectForm

    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
    End Sub

    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
    End Function

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
    End Sub
End Class
