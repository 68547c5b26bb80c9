Namespace NSMatrix
    ''' <summary>
    ''' A rows x columns matrix of doubles (the rotation matrices of FMAngle and the curve classes), read and written
    ''' by (row, column) from 0. Written for this part from its callers; the first commit lacks it.
    ''' </summary>
    Public Class Matrix
        Private ReadOnly m_data(,) As Double

        Public Sub New(rows As Integer, columns As Integer)
            ReDim m_data(rows - 1, columns - 1)
        End Sub

        Public ReadOnly Property Rows As Integer
            Get
                Return m_data.GetLength(0)
            End Get
        End Property

        Public ReadOnly Property Columns As Integer
            Get
                Return m_data.GetLength(1)
            End Get
        End Property

        Default Public Property Item(row As Integer, column As Integer) As Double
            Get
                Return m_data(row, column)
            End Get
            Set(value As Double)
                m_data(row, column) = value
            End Set
        End Property
    End Class
End Namespace
