' Reads and writes typed data on a DataStorage element that DataStorageBLL finds by the member
' name of a DataStorageType value; both methods share that lookup.
Imports RevitDevHelper
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.ExtensibleStorage

Public Class RvtDB
    Public Shared Function GetDataFromDataStorage(Of T As New)(dsBll As DataStorageBLL, dsType As DataStorageType) As T
        ' Enum.GetName turns the enum value into its member name, which serves as the lookup key.
        Dim dataStorage As DataStorage = dsBll.GetDataStorage(System.Enum.GetName(GetType(DataStorageType), dsType))
        If dataStorage Is Nothing Then
            ' Returning Nothing yields T's default, which is null for a class type; a missing
            ' storage and missing data give the same result.
            Return Nothing
        Else
            Dim tempData = dataStorage.Get(Of T)()
            If tempData Is Nothing Then
                Return Nothing
            Else
                Return tempData
            End If
        End If
    End Function

    Public Shared Function SetDataToDataStorage(dsBll As DataStorageBLL, dsType As DataStorageType, data As Object) As Boolean
        Dim dataStorage As DataStorage = dsBll.GetDataStorage(System.Enum.GetName(GetType(DataStorageType), dsType))
        If dataStorage IsNot Nothing Then
            Return dataStorage.Set(data)
        Else
            Return False
        End If
    End Function


End Class
