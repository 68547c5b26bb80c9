' RebarEngine.DCCDCtructure: one value of the cut-length page (定尺长度) of 026 CutLengthsForm; absent from the tree,
' written from that page, with only the members it uses.

''' <summary>
''' A bar-grade group's (GH) diameter range (zjfw) and cut length (CD) for a bar type (caption), keyed GH_caption
''' (name); the file's defaults (DefaultZjfw, DefaultCd), and whether the project's stored value differs from them
''' (zjfwBoolen, cdBoolen).
''' </summary>
Public Class DCCDCtructure
    Public name As String = ""
    Public caption As String = ""
    Public GH As String = ""
    Public zjfw As String = ""
    Public CD As String = ""
    Public DefaultZjfw As String = ""
    Public DefaultCd As String = ""
    Public zjfwBoolen As Boolean = False
    Public cdBoolen As Boolean = False
End Class
