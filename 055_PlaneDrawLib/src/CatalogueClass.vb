' Holds one sheet's catalogue entry as public fields that the constructor fills in once and any
' caller can later read or overwrite.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports ComponentManager
Imports GongJuClassLibrary
Imports RenraTiaBarMark
Imports TransElementId
Imports ProjectCommonFunction
Imports RebarComponentFunctionLib
Imports BarCreateAlone
Imports DBDataAccessFunction
Imports Autodesk.Revit.DB.Electrical
Imports RebarClassLibrary

Public Class CatalogueClass
    Public _sheetId As ElementId ' 图纸id
    Public _sheetAll As String ' 所有的
    Public _sheetNumber As String ' 图纸编号
    Public _figure As String
    Public _sheetName As String ' 图纸名称
    Public _sheetTitle As String '标题栏
    Public _sheetFamTitle As String '标题栏族
    Public _sheetFamsymbolTitle As String
    Public _versionDate As String
    ''' <summary>
    ''' The parameter order differs from the field order: figure comes before sheetNumber. Callers
    ''' must follow this signature, not the field order. Each argument is copied into its field
    ''' unchecked, so Nothing or empty values are stored exactly as passed.
    ''' </summary>
    Public Sub New(ByVal sheetId As ElementId, ByVal sheetAll As String, ByVal figure As String, ByVal sheetNumber As String,
                   ByVal sheetName As String, ByVal sheetTitle As String, ByVal sheetFamTitle As String, ByVal sheetFamsymbolTitle As String, ByVal versionDate As String)
        _sheetId = sheetId
        _sheetName = sheetName
        _figure = figure
        _sheetNumber = sheetNumber
        _sheetAll = sheetAll
        _versionDate = versionDate
        _sheetTitle = sheetTitle
        _sheetFamTitle = sheetFamTitle
        _sheetFamsymbolTitle = sheetFamsymbolTitle
    End Sub
End Class
