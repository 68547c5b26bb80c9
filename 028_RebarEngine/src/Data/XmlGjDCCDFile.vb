' RebarEngine.Data.XmlGjDCCD*: the cut-length file (定尺长度, GjConfig\定尺长度.xml) as XmlRebarData
' .GetXmlGjDCCDFileArrayCols reads it; absent from the tree, written from its caller (026 CutLengthsForm), with only the
' members it uses.
Namespace Data

    ''' <summary>The file: its Describe text and its criteria.</summary>
    Public Class XmlGjDCCDFileArrayCols
        Public Describe As String = ""
        Public mlist As New List(Of XmlGjDCCDFileArrayCol)
    End Class

    ''' <summary>A criterion: its rows.</summary>
    Public Class XmlGjDCCDFileArrayCol
        Public mlist As New List(Of XmlGjDCCDFileArray)
    End Class

    ''' <summary>A row (a bar type, 钢筋类型): its values by bar-grade group.</summary>
    Public Class XmlGjDCCDFileArray
        Public mlist As New List(Of XmlGjDCCDFile)
    End Class

    ''' <summary>
    ''' A value: the bar-grade group (gjtype, for example "HPB235,HPB300"), the row's bar type (caption), the default
    ''' diameter range (defaults, "low~high") and the default cut length (CD).
    ''' </summary>
    Public Class XmlGjDCCDFile
        Public gjtype As String = ""
        Public caption As String = ""
        Public defaults As String = ""
        Public CD As String = ""
    End Class

End Namespace
