' Computes surface area and volume quantities for the current element as a BaseGraphy calculation.
' Calc resets positional values, then CalcSolid reads the "体积" parameter, and falls back to the
' union of the element's solid geometry when that gives zero. CalcSolid then adds the type's
' "部件代码" value to the characteristic text. For "SCMJ" and "TJJS", user-defined rules supply the
' area in m² and the volume in m³. When the QDDE flag is set, the result collection then goes
' through the further result steps.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections.Generic
Imports CptLib
Imports RevitLib
Imports CPTCalc.CalcGeometry3D
Public Class SolidClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 938
    Public Overrides Sub Calc()
        ''首先将所有值全部设为0
        Call SetPosValue(True)
        Call CalcSolid()
    End Sub

    Private Sub CalcSolid()
        Dim SurArea As Double = Me.GetSurfaceArea(Me.curEle)

        ''体积
        Dim paramList As List(Of Parameter) = Me.curEle.GetParameters("体积")
        Dim Volume As Double = 0
        ' Every "体积" parameter with Double storage overwrites Volume, so the last one wins, and
        ' any exception raised while reading a parameter is ignored.
        For Each pp As Parameter In paramList
            Try
                Select Case pp.StorageType
                    Case StorageType.Integer
                    Case StorageType.Double
                        ' Revit stores lengths in feet, so multiplying by 304.8 three times gives
                        ' cubic millimetres. For example, 1 ft³ becomes about 28,316,847 mm³.
                        Volume = pp.AsDouble * 304.8 * 304.8 * 304.8
                    Case StorageType.String

                    Case StorageType.ElementId

                End Select
            Catch ex As Exception

            End Try
        Next
        ' A volume of zero counts as missing, whether the parameter is absent, is not stored as
        ' Double, or really is zero, and the volume is then measured from geometry.
        If Volume = 0 Then
            Volume = Me.GetVolume(Me.curEle)
        End If
        Dim Classnames = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim result As New Collection
        Dim type As String
        type = ElevationLib.MemoryProperDataClass.CurType
        Dim formula As String = String.Empty
        ''参照结构、建筑工程量计算规范---按照体积，单位：m3
        Dim characteristic As String = ""
        AddCharacteristic(Me.curEle, characteristic)
        '' 通过元素的类型，获取类型的“部件代码”参数
        Dim bjdm As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(Me.curEle.GetTypeId), "部件代码", PubModule.m_doc)
        AddCharacteristic("部件代码", bjdm, characteristic)
        AddAnnotation(Me.curEle, characteristic)

        For Each classname As String In Classnames
            Dim res As New CalcResult
            res.characteristic = characteristic
            res.remark = GetRemark(Me.curEle, Me.curValue.cptClass, classname)
            If classname = "SCMJ" Then
                ''面积计算
                If PubModule.IsUserDefineRule Then
                    ' SurArea is in mm², so dividing by 1000 twice gives m². For example,
                    ' 2,500,000 mm² gives 2.5.
                    res.formula = CTDbl(SurArea / 1000 / 1000)
                    res.result = SurArea / 1000 / 1000
                End If
                ' A result that is not positive, including one left unset when user-defined rules
                ' are off, is stored as zero with an empty formula.
                If res.result <= 0 Then
                    res.formula = ""
                    res.result = 0
                End If
                result.Add(res, classname)
            ElseIf classname = "TJJS" Then
                ''体积公式 
                If PubModule.IsUserDefineRule Then
                    ' Volume is in mm³, so dividing by 1000 three times gives m³. For example,
                    ' 28,316,847 mm³ gives about 0.0283.
                    res.formula = CTDbl(Volume / 1000 / 1000 / 1000)
                    res.result = Volume / 1000 / 1000 / 1000
                End If
                If res.result <= 0 Then
                    res.formula = ""
                    res.result = 0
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
    ''' <summary>
    ''' The element's fine-detail solids are combined through Intersect.GetUnionSolid before
    ''' measuring. A Nothing array or a Nothing union gives 0, and ft² times 304.8 squared gives
    ''' mm².
    ''' </summary>
    Private Function GetSurfaceArea(elem As Element) As Double
        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then
            Return 0
        End If
        Dim totalSolid As Solid = Intersect.GetUnionSolid(solids)
        If totalSolid Is Nothing Then
            Return 0
        End If
        Return totalSolid.SurfaceArea * 304.8 * 304.8
    End Function
    ''' <summary>
    ''' Uses the same union as GetSurfaceArea and converts ft³ to mm³. Nothing at either step gives
    ''' 0, which CalcSolid then keeps as the volume.
    ''' </summary>
    Private Function GetVolume(elem As Element) As Double
        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then
            Return 0
        End If
        Dim totalSolid As Solid = Intersect.GetUnionSolid(solids)
        If totalSolid Is Nothing Then
            Return 0
        End If
        Return totalSolid.Volume * 304.8 * 304.8 * 304.8
    End Function
End Class
