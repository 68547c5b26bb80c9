' The reading of a bar notation (钢筋信息, gjxx) into its parts, written from its callers in 019, 027 and 028.
' A notation names a count, a grade, a diameter and a spacing, in the forms the files' own samples show:
' "4C25" (4 bars, grade C, 25 mm), "C12@200" (12 mm at 200), "C8@100/200" (100 in the densified zone, 200
' outside it: PileFoundationClass reads them as 加密区间距 and 非加密区间距), "1B20@200", "12@200" (no grade),
' "Φ8@200", "@100" (a spacing alone). A notation of two kinds ("4C25;2C22") is split by SplitRebarInfo.
' The values the engine's rules add to a parsed bar (SetOtherValue, SetDJAndMgResult: the anchorage, lap and joint
' results LaResult/LlResult, djType, djfs, barType, style) stand on CalParamManager and 019's element records,
' which the tree lacks; they are not written here.
Imports System.Text.RegularExpressions

Public Class ReinInfoAnalyClass
    ''' <summary>钢筋信息: the notation as given.</summary>
    Public gjxx As String = ""
    ''' <summary>类别: the grade as written before the diameter ("C", "A", "Φ"); empty when none is written.</summary>
    Public lb As String = ""
    ''' <summary>直径: the diameter in mm; 0 when only a spacing is written.</summary>
    Public zj As Double = 0
    ''' <summary>根数: the count written before the grade; 0 when the notation gives a spacing alone.</summary>
    Public gs As Integer = 0
    ''' <summary>间距: the spacing after "@" (the densified zone's where two are written); 0 when none.</summary>
    Public JM As Double = 0
    ''' <summary>非加密区间距: the second spacing of "@100/200"; 0 when only one is written.</summary>
    Public FJM As Double = 0

    ' count (only when a grade or diameter follows), grade, diameter, "@" spacing ["/" or "-" second spacing],
    ' and an optional limb count "(4)" that the callers don't read.
    Private Shared ReadOnly NotationRegex As New Regex(
        "^(?:(?<gs>\d+)(?=[^\d@.]))?(?<lb>[^\d@;/+.()\s]*)(?<zj>\d+(?:\.\d+)?)?(?:@(?<jm>\d+(?:\.\d+)?)(?:[/-](?<fjm>\d+(?:\.\d+)?))?)?(?:\(\d+\))?$")

    ''' <summary>
    ''' Reads one notation. Nothing when the text is empty or names neither a diameter nor a spacing.
    ''' </summary>
    Public Shared Function AnalyBaseRebarInfo(ByVal gjxx As String) As ReinInfoAnalyClass
        If String.IsNullOrWhiteSpace(gjxx) Then Return Nothing
        Dim text As String = gjxx.Trim()
        Dim m As Match = NotationRegex.Match(text)
        If Not m.Success Then Return Nothing
        If Not m.Groups("zj").Success AndAlso Not m.Groups("jm").Success Then Return Nothing
        Dim info As New ReinInfoAnalyClass
        info.gjxx = text
        info.lb = m.Groups("lb").Value
        If m.Groups("zj").Success Then info.zj = CDbl(m.Groups("zj").Value)
        If m.Groups("gs").Success Then info.gs = CInt(m.Groups("gs").Value)
        If m.Groups("jm").Success Then info.JM = CDbl(m.Groups("jm").Value)
        If m.Groups("fjm").Success Then info.FJM = CDbl(m.Groups("fjm").Value)
        Return info
    End Function

    ''' <summary>
    ''' Reads one notation into a collection keyed as the rebar tool reads it: LB and ZJ always; with a spacing
    ''' (findEffictInt 1) GS is the spacing; with a count alone (findEffictInt 2) GS2 is the count. A notation with
    ''' neither ("C25") gives findEffictInt 0 with LB and ZJ; an unreadable one gives 0 and an empty collection.
    ''' </summary>
    Public Shared Sub AnalyBaseRebarInfo(ByVal gjxx As String, ByRef gjxxData As Collection, ByRef findEffictInt As Integer)
        gjxxData = New Collection
        findEffictInt = 0
        Dim info As ReinInfoAnalyClass = AnalyBaseRebarInfo(gjxx)
        If info Is Nothing Then Return
        gjxxData.Add(info.lb, "LB")
        gjxxData.Add(info.zj, "ZJ")
        If info.JM > 0 Then
            gjxxData.Add(info.JM, "GS")
            findEffictInt = 1
        ElseIf info.gs > 0 Then
            gjxxData.Add(info.gs, "GS2")
            findEffictInt = 2
        End If
    End Sub

    ''' <summary>
    ''' Splits a notation of two kinds at its first ";" (or, where there is none, its first "/"), e.g.
    ''' "4C25;2C22" gives "4C25" and "2C22". Without a separator the first part is the whole text and the
    ''' second is empty.
    ''' </summary>
    Public Shared Sub SplitRebarInfo(ByVal gjxx As String, ByRef firstInfo As String, ByRef secondInfo As String)
        firstInfo = ""
        secondInfo = ""
        If String.IsNullOrEmpty(gjxx) Then Return
        Dim index As Integer = gjxx.IndexOf(";"c)
        If index < 0 Then index = gjxx.IndexOf("/"c)
        If index < 0 Then
            firstInfo = gjxx.Trim()
            Return
        End If
        firstInfo = gjxx.Substring(0, index).Trim()
        secondInfo = gjxx.Substring(index + 1).Trim()
    End Sub
End Class
