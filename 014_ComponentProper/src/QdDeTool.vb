''' <summary>
''' Two plain value records with no behaviour; fields declared with Dim inside a Structure are
''' Public, and String fields stay Nothing until assigned.
''' </summary>
Public Structure SGData
    Dim id As Integer
    Dim pid As Integer
    Dim qd_no As String
    Dim qd_name As String
    Dim qd_dw As String
    Dim result As String
    Dim formula As String
    Dim Pro As String
    Dim is_cs As Integer
    ''' <summary>
    ''' The parent id is held as a String, unlike the Integer id and pid.
    ''' </summary>
    Dim parent_id As String
    Dim parent_qd_no As String
    Dim orderid As Integer
End Structure

Public Structure QdDeData
    Dim qd_no As String
    Dim qd_na As String
    Dim dw As String
    Dim parent_no As String
    Dim is_cs As Integer
End Structure
