' RebarEngine.Data.XmlGjBaseAnchorFile*: the records of the anchorage/lap settings file that XmlRebarData reads for
' 026's AnchorSettingForm (the seismic lap table, LlE); absent from the tree, written from that page, with only the
' members it uses.
Namespace Data

    ''' <summary>The file: its description and its seismic grades.</summary>
    Public Class XmlGjBaseAnchorFileArrayCols
        Public Describe As String = ""
        Public mlist As New List(Of XmlGjBaseAnchorFileArrayCol)
    End Class

    ''' <summary>A seismic grade (抗震等级): its name and its level, the Classify the project database stores.</summary>
    Public Class XmlGjBaseAnchorFileArrayCol
        Public Name As String = ""
        Public level As String = ""
        Public mlist As New List(Of XmlGjBaseAnchorFileArray)
    End Class

    ''' <summary>A bar kind (钢筋种类) with its lap percentage (bfl, shown as bflValue) and its values.</summary>
    Public Class XmlGjBaseAnchorFileArray
        Public Name As String = ""
        Public bfl As String = ""
        Public bflValue As String = ""
        Public Classify As String = ""
        Public mlist As New List(Of XmlGjBaseAnchorFile)
    End Class

    ''' <summary>One value: its column (Name), its caption and its default.</summary>
    Public Class XmlGjBaseAnchorFile
        Public Name As String = ""
        Public Caption As String = ""
        Public defaults As String = ""
    End Class

End Namespace
