' Holds one family type's category, family and type names together with its list of parameter
' entries, and flattens them into one comma-separated text line through the IFamilyParameterData
' members.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports FENLALIO2GJ.HttpRequest
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports Newtonsoft.Json
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

#Region "数据Model"
Public Class FamilyItemInfo : Implements IFamilyParameterData
    Public Property FamilyCategoryName As String Implements IFamilyParameterData.FamilyCategoryName
    Public Property FamilyName As String Implements IFamilyParameterData.FamilyName
    Public Property FamilySymbolName As String Implements IFamilyParameterData.FamilySymbolName
    Public Property FamilySymbolElemId As ElementId
    Public Property PropertyList As List(Of PropertyData)
    ''' <summary>
    ''' The first call keeps the passed list itself as PropertyList, so later calls append into that
    ''' same list object and the caller's original list grows with them.
    ''' </summary>
    Public Sub AddData(list As List(Of PropertyData)) Implements IFamilyParameterData.AddData
        If PropertyList IsNot Nothing Then
            PropertyList.AddRange(list)
        Else
            PropertyList = list
        End If
    End Sub
    ''' <summary>
    ''' Needs AddData to have run first, because PropertyList is iterated directly. Example:
    ''' category Doors, family Single, type 900 and one entry Width/900 gives "Doors,Single,900",
    ''' then ",Width:900" is appended to make "Doors,Single,900,Width:900".
    ''' </summary>
    Public Function TransformationString() As String Implements IFamilyParameterData.TransformationString
        Dim text = String.Format("{0},{1},{2}", FamilyCategoryName, FamilyName, FamilySymbolName)
        For Each item In PropertyList
            text = String.Format("{0},{1}:{2}", text, item.AttributeName, item.AttributeValue)
        Next
        Return text
    End Function
End Class
#End Region
