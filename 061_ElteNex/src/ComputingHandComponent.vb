' Applies a batch of hand-computed items to the project document. It first calls
' DeleteAllNodeHandComputation_Single, then registers new property sets, removes rules for
' cancelled or deleted items and gets bill-quota rules for the rest from the shared
' ComputingComponent. All collected rules and new properties are saved in one database call at the
' end.
Imports AZPropertyOperation
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.Az3D.Base.Model

''' <summary>
''' 手算计算构件的信息
''' </summary>
''' <remarks></remarks>
Public Class ComputingHandComponent
    Private _barPropety As BaseProperty
    Private _proDocument As ProjectDocument3D
    Private _compComponent As ComputingComponent
    ''' <summary>
    ''' The ComputingComponent is built once from the same property and document, so every Calcuate
    ''' call reuses it.
    ''' </summary>
    Public Sub New(barPropety As BaseProperty, proDoc As ProjectDocument3D)
        _barPropety = barPropety
        _proDocument = proDoc
        _compComponent = New ComputingComponent(_barPropety, _proDocument, m_doc)
    End Sub

    Public Sub Calcuate(list As List(Of HandComputation_Single))
        _proDocument.DeleteAllNodeHandComputation_Single()
        Dim props = New Dictionary(Of Integer, IDictionary(Of String, String))
        Dim bill_quotas = New List(Of BillQuotaRules)
        For Each item In list
            ' Only HashIDs absent from CptPropertyDic are added and put in props, so props holds
            ' just the newly registered property sets.
            If Not _proDocument.CptPropertyDic.ContainsKey(item.HashID) Then
                _proDocument.AddCptProperty(item.HashID, item.PropertyDic)
                props.Add(item.HashID, item.PropertyDic)
            End If
            If item.IsCanle OrElse item.IsDele Then
                ' Cancelled or deleted items get no new rules; their rows are removed by a filter
                ' on Id.
                _proDocument.RemoveBillQuotaRulesSingle($"Id = '{item.Id}'")
            Else
                Dim billQuotas = _compComponent.HandCalcElem4_6(item)

                For Each quota In billQuotas
                    ' Null quotas and quotas with an empty PropertyDic are neither stored nor
                    ' saved.
                    If quota Is Nothing OrElse quota.PropertyDic.Count = 0 Then
                        Continue For
                    End If

                    ' Overwritten for each kept quota, so afterwards item.HashID holds the last
                    ' quota's PropertyId.
                    item.HashID = quota.PropertyId
                    _proDocument.AddOrUpdateBillQuotaRules(quota)
                    bill_quotas.Add(quota)
                Next
            End If
        Next

        _proDocument.SaveHandCptBillQuotaRuesAndPropertyByDataBase(bill_quotas, props)
        props.Clear()
        bill_quotas.Clear()
        bill_quotas = Nothing
        props = Nothing
    End Sub

End Class
