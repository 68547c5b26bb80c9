Option Explicit On

Imports Autodesk.Revit.DB

''' <summary>
''' A level of the floor setup (045 NewFloorSetUserCtrl, FloorForm, PromptWindow.LevelRead): its elevation in metres,
''' name, whether it is already in the model and its element, the floor number and name, the floor type and the
''' concrete, masonry and mortar grades that the floor setup stores on the level. Written from its callers.
''' </summary>
Public Class LevelDefinition
    Public mElevation As Double
    Public mName As String
    Public mExisting As Boolean
    Public mElementId As ElementId
    Public Number As String = Nothing
    Public FloorName As String
    Public FloorType As String

    Public KJZTQDDJ As String
    Public KJZTLX As String
    Public KJZKSDJ As String
    Public TQTQDDJ As String
    Public TQTLX As String
    Public TQMSX As String
    Public TQKSDJ As String
    Public RFQTQDDJ As String
    Public RFQTLX As String
    Public RFQMSX As String
    Public RFQKSDJ As String
    Public LTQDDJ As String
    Public LTLX As String
    Public LMSX As String
    Public LKSDJ As String
    Public FloorTQDDJ As String
    Public FloorTLX As String
    Public FloorMSX As String
    Public FloorKSDJ As String
    Public LtTQDDJ As String
    Public LtTLX As String
    Public LtMSX As String
    Public LtKSDJ As String
    Public ZQQTCZ As String
    Public ZQSJQD As String
    Public ZZQTCZ As String
    Public ZZSJQD As String
    Public TJQTCZ As String
    Public TJSJQD As String
End Class
