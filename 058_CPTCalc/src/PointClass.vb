' A BaseGraphy calculation for point elements. Calc first resets positional values with
' SetPosValue, then CalcPoint builds the characteristic text for the current element. CalcPoint
' creates one CalcResult for each class name of the current type, but only the "QDE" result is
' stored, keyed by its class name. When the QDDE rule flag is set, that collection goes through
' the parameter, item, QD and enterprise result steps in that order.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System
Imports CptLib
Imports ElevationLib.ElevationCommand
Imports ElevationLib.RevitElevationClass
Imports CadLib.DrawClass
Imports CadLib.CommandClass

Public Class PointClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 935
    Public Overrides Sub Calc()
        ''首先将所有值全部设为0
        Call SetPosValue(True)
        Call CalcPoint()
    End Sub
    Private Sub CalcPoint()
        Dim Classnames = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim result As New Collection
        Dim type As String
        type = ElevationLib.MemoryProperDataClass.CurType
        Dim formula As String = String.Empty
        Dim characteristic As String = ""
        AddCharacteristic(Me.curEle, characteristic)
        AddAnnotation(Me.curEle, characteristic)

        For Each classname As String In Classnames
            Dim res As New CalcResult
            res.characteristic = characteristic
            res.remark = GetRemark(Me.curEle, Me.curValue.cptClass, classname)
            ' Under user-defined rules, QDE counts as a fixed quantity of 1 with the formula "1个".
            ' Otherwise it is added as constructed. Every other class name gets zero values but is
            ' never added to result.
            If classname = "QDE" Then
                If PubModule.IsUserDefineRule Then
                    res.formula = "1个"
                    res.result = 1
                End If
                result.Add(res, classname)
            Else
                res.formula = ""
                res.result = 0
            End If

        Next
        If PubModule.isQDDERule = True Then
            GetParamResult()
            GetItemResult(result, BaseGraphy.Mode.ZDYDE)
            GetItemResult(result, BaseGraphy.Mode.ZDYQD)
            GetQDResult(result, result)
            ''C4ID与工料机
            GetEnterpriseResult(result)
        End If
    End Sub
End Class
