' Builds a single calculation row whose quantity is a stored artifact count, for elements created
' from an id and property dictionary rather than from a live Revit element.
Imports Autodesk.Revit.DB
Imports RaldaZa.Az3D.Base
Imports RaldaZa.AzCommonLib.aaa

Class IncorporeityArtifacts
    Inherits BasicsFamily

    Private _artifactsCount As Double


    ''' <summary>
    ''' CInt rounds the stored Double to the nearest integer, with halves going to the even
    ''' neighbour, so 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Public ReadOnly Property ArtifactsCount As Integer
        Get
            Return CInt(_artifactsCount)
        End Get

    End Property


    ''' <summary>
    ''' This overload never sets _artifactsCount, so the count stays at its default of 0.
    ''' </summary>
    Public Sub New(elem As Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
    End Sub
    Friend Sub New(elemId As String, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String), artifactsCount As Double)
        MyBase.New(elemId, prop, propertyDic)
        '构造函数的变量数据
        _artifactsCount = artifactsCount
    End Sub

    Friend Overrides Function DefaultCalcuRulesFormula1() As List(Of SingleRealityModel)
        Dim tempList As New List(Of SingleRealityModel)
        Dim sr As New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.CustomizeByProfession_Name6, PropertyDic, IsIncorporeity)
        sr.Formula = ReturnsSingleFormula(CtpType, ArtifactsCount, False)
        tempList.Add(sr)
        Return tempList
    End Function


End Class
