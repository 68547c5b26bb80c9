' Two plain result-row classes with no behaviour, each describing one computed line: ids, floor
' range, papername, cptclass, name, position, formula, result text, pfid, orderid and remark.
' ins_compute_zdy_qd_result also carries specName and characteristics and sets no initial values,
' so its strings start as Nothing. ins_compute_result_auto lacks those two, starts its strings as
' empty text and sets fno and pfid to 0.
Imports System
Imports Newtonsoft.Json
Public Class ins_compute_zdy_qd_result
    Public Property id As Integer
    Public Property pid As Integer
    Public Property floorfrom As Integer
    Public Property floorto As Integer
    Public Property papername As String
    Public Property specName As String
    Public Property cptclass As String
    Public Property fno As Integer
    Public Property fid As Integer
    Public Property name As String
    Public Property position As String
    Public Property formula As String
    Public Property result As String
    Public Property pfid As Integer
    Public Property orderid As Integer
    Public Property remark As String
    Public Property TQD As String
    Public Property characteristics As String
End Class

Public Class ins_compute_result_auto
    Public Property id As Integer
    Public Property pid As Integer
    Public Property floorfrom As Integer
    Public Property floorto As Integer
    Public Property papername As String = ""
    Public Property cptclass As String = ""
    Public Property fno As Integer = 0
    Public Property fid As Integer
    Public Property name As String = ""
    Public Property position As String = ""
    Public Property formula As String = ""
    Public Property result As String = ""
    Public Property pfid As Integer = 0
    Public Property orderid As Integer
    Public Property remark As String = ""
    Public Property TQD As String = ""
End Class
