Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB

''' <summary>
''' The location tests of PipeElemCommonClass in the extension form that the callers write
''' (elem.IsLocationCurve); the first commit lacks the module.
''' </summary>
Public Module ElementExtension
    <Extension()>
    Public Function IsLocationCurve(ByVal elem As Element) As Boolean
        Return PipeElemCommonClass.IsLocationCurve(elem)
    End Function

    <Extension()>
    Public Function IsLocationPoint(ByVal elem As Element) As Boolean
        Return PipeElemCommonClass.IsLocationPoint(elem)
    End Function
End Module
