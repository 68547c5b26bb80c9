' Produces quantity rows for an apron (散水) and open drain (明沟). Width comes from the map info of
' the record's type and length from the current graphic, both in millimetres and turned into
' metres. Calc sets position values first, then CalcMGSS writes one row per count item configured
' for the record type. Each row uses a configured calculation rule when one exists and a built-in
' formula otherwise.
Imports Func.CTProjConfig
Imports Func.MemoryProperDataClass
Imports Func.CTProject


Public Class MGSSClass
    Inherits BaseGraphy

    Public Shared MFno As Integer = 829

    Public Sub New()

    End Sub

    Public Overrides Sub Calc()
        Call SetPosValue(True)
        Call CalcMGSS()
    End Sub

    '计算散水、明沟合并项目
    Private Sub CalcMGSS()
        If Not CalcNeeded(1) Then Exit Sub

        Dim sswidth As Integer
        Dim SZRecValue As Collection, SZCalcValue As Collection
        Dim ssLen As Double
        Dim FloorCountItem As FloorCountItemClass

        sswidth = GetSSWidth()
        ssLen = curgraphy.CalcLen()

        ' Both collections use the same keys: raw metre values in SZRecValue and CTDbl values in
        ' SZCalcValue. They are passed together to the rule routines.
        SZRecValue = New Collection
        SZCalcValue = New Collection
        SZRecValue.Add((sswidth / 1000), "散水宽度")
        SZCalcValue.Add(CTDbl((sswidth / 1000)), "散水宽度")
        SZRecValue.Add((ssLen / 1000), "明沟长度")
        SZCalcValue.Add(CTDbl((ssLen / 1000)), "明沟长度")

        ' curValue is shared and reused, so pid and name are reset for every count item before its
        ' row is appended.
        For Each FloorCountItem In floorParam.item(curRec.type)
            curValue.pid = FloorCountItem.countItemid
            curValue.name = FloorCountItem.cptName
            Select Case FloorCountItem.countItemname
                Case "明沟长度"
                    Dim MRule As Collection = Nothing
                    GetCalRule(FloorCountItem.calItemId, MRule)
                    If MRule Is Nothing Then
                        curValue.Formula = CTDbl((ssLen / 1000))
                        curValue.Result = (ssLen / 1000)
                    Else
                        CalcCountItemValue(MRule, SZRecValue, SZCalcValue)
                        GetFormulaResult(MRule, SZRecValue, SZCalcValue, curValue.Formula, curValue.Result)
                    End If
                    AppendRow()
                Case "散水面积"
                    Dim SSRule As Collection = Nothing
                    GetCalRule(FloorCountItem.calItemId, SSRule)
                    If SSRule Is Nothing Then
                        ' Example: length 12000 mm and width 800 mm give the formula of the two
                        ' metre values, 12 and 0.8, and the result 12000*800/1000/1000 = 9.6.
                        curValue.Formula = CTDbl((ssLen / 1000)) + "×" + CTDbl((sswidth / 1000))
                        curValue.Result = ssLen * sswidth / 1000 / 1000
                    Else
                        CalcCountItemValue(SSRule, SZRecValue, SZCalcValue)
                        GetFormulaResult(SSRule, SZRecValue, SZCalcValue, curValue.Formula, curValue.Result)
                    End If
                    AppendRow()
                ' Unknown count items still get a row, with an empty formula and a zero result.
                Case Else
                    curValue.Formula = ""
                    curValue.result = 0
                    AppendRow()
            End Select
        Next

    End Sub

    Private Function GetSSWidth() As Integer
        Dim mif() As Integer = Nothing
        GetMapInfoSize(Func.MemoryProperDataClass.GetPubId(curRec.type), mif)
        ' With no map info the width is 0, so the built-in apron area also comes out as 0.
        If mif Is Nothing Then
            Return 0
        Else
            Return mif(0)
        End If
    End Function

End Class
