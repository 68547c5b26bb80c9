''' <summary>
''' The grid of one element's calculation rows (bill or quota formulas and their results) on the single-element
''' calculation window (AZSingleElemCalcFrm). Absent from the first commit; written from that window's calls:
''' it shows whatever list it is given as DataSource.
''' </summary>
Public Class SingleCalculateGridControl
    Inherits UserControl

    Private ReadOnly mGrid As New DevExpress.XtraGrid.GridControl()

    Public Sub New()
        mGrid.Dock = DockStyle.Fill
        Me.Controls.Add(mGrid)
    End Sub

    ''' <summary>The rows shown: a list of SingleCalculateVModel, CalcuRulesFormula or SingleRealityModel.</summary>
    Public Property DataSource As Object
        Get
            Return mGrid.DataSource
        End Get
        Set(value As Object)
            mGrid.DataSource = value
        End Set
    End Property

    ''' <summary>The grid that shows the rows.</summary>
    Public ReadOnly Property Grid As DevExpress.XtraGrid.GridControl
        Get
            Return mGrid
        End Get
    End Property
End Class
