' RebarEngine.CalcAccuracyClass: one calculation-accuracy setting (计算精度) of a member class, as XmlRebarData reads
' it for 026's CalcPrecisionSet; absent from the tree, written from that page, with only the members it uses.

''' <summary>A setting's key (the name gj_calcPrecision stores), its shown caption, its default value and its note.</summary>
Public Class CalcAccuracyClass
    Public key As String = ""
    Public caption As String = ""
    Public value As String = ""
    Public describe As String = ""
End Class
