Imports Autodesk.Revit.DB

' CalcLogClass's log of a failed solid boolean operation, moved whole from CalcLogClass.vb (left out with the
' rest of the group).
Partial Public Class CalcLogClass

    Public Shared Sub SolidBoolErrorLog(curCalcElem As Element)
        If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc AndAlso curCalcElem IsNot Nothing AndAlso projCalcErrorComponent IsNot Nothing AndAlso Not projCalcErrorComponent.Contains(CStr(curCalcElem.Id.IntegerValue)) Then projCalcErrorComponent.Add(curCalcElem, CStr(curCalcElem.Id.IntegerValue))
    End Sub

End Class
