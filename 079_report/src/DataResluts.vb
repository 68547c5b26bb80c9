''' <summary>
''' floorfrom and floorto are Strings here, unlike in MCDtable, so comparing them compares text:
''' "10" sorts before "9".
''' </summary>
Public Structure DataResluts
    ''' <summary>
    ''' Dim fields inside a Structure are Public, and assigning the structure copies every field, so
    ''' a change made to a copy leaves the original unchanged.
    ''' </summary>
    Dim fbid As Integer
    Dim fb_name As String
    Dim itemid As Integer
    Dim Gj_id As Integer
    Dim qd_no As String
    Dim qd_na As String
    Dim dw As String
    Dim parent_no As String
    Dim parent_id As String
    Dim Parent_name As String
    Dim floorfrom As String
    Dim floorto As String
    Dim papername As String
    Dim Gj_name As String
    Dim position As String
    Dim formula As String
    ''' <summary>
    ''' Until set, result is 0 and every String field is Nothing.
    ''' </summary>
    Dim result As Double
    Dim countitem As String
    Dim cptclass As String

    Dim pro As String
    Dim fb_orderid As Integer
    Dim qd_orderid As Integer
    Dim qdde_orderid As Integer
    Dim de_orderid As Integer
    Dim ps_orderid As Integer
    Dim value As String
    ''' <summary>
    ''' Unlike the Integer order ids, value_orderid is a String, so ordering by it compares text.
    ''' </summary>
    Dim value_orderid As String
    Dim is_cs As Integer

    Dim fno As Integer
    Dim fid As Integer
    Dim pfid As Integer

    Dim remark As String
    Dim TQD As String
End Structure
