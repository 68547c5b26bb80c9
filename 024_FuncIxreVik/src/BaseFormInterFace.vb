' Contract for a form that reports a class name, reloads, and receives points and boxes picked in
' Revit.
Imports System.Windows.Forms

Public Interface BaseFormInterFace
    ReadOnly Property ClassName As String
    Sub FormReLoad()
    Function ChangZD() As Boolean
    Sub PickPointChange(ByVal pickPoint As Autodesk.Revit.DB.XYZ)
    Sub PickBoxChange(ByVal pickBox As Autodesk.Revit.UI.Selection.PickedBox)
End Interface
