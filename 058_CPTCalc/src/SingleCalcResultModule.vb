''' <summary>
''' Count-row structures plus a module whose public fields hold shared results and status flags that
''' any project code may read or replace.
''' </summary>
Public Structure SingleGJCount
    Dim id As String
    Dim parentId As String
    Dim propert As String
    Dim countitem As String
    Dim qd_no As String
    Dim qd_na As String
    Dim dw As String
    Dim formula As String
    Dim result As String
    Dim fid As Integer
    Dim calcRule As String
End Structure
Public Structure SingleGJZDYCount
    Dim id As String
    Dim propert As String
    Dim countitem As String
    Dim qd_no As String
    Dim qd_na As String
    Dim dw As String
    Dim formula As String
    Dim result As String
    Dim fid As Integer
    Dim calcRule As String
End Structure

Public Module SingleCalcResultModule

    ''' <summary>
    ''' Module fields start as Nothing, so each Collection must be created with New before Add is
    ''' called.
    ''' </summary>
    Public SingleCalcQDDEResult As Collection
    Public SingleCalcZDYResult As Collection
    Public SingleCalcZDYQDResult As Collection
    ''' <summary>
    ''' These flags start False until code sets them.
    ''' </summary>
    Public IsSingleModelModified As Boolean
    Public IsModelChecked As Boolean
    Public IsProjectModelModified As Boolean

End Module
