' Holds one floor's id, name and ply. Bad input is rejected silently by keeping the old value, not
' by throwing. Because the constructor goes through these setters, an empty name shows a message
' and leaves FloorName Nothing, and a ply failing NumberMatch leaves Ply Nothing.
Imports RebarChange

Public Class FloorDataClass
    Private _id As Integer
    Private _name As String
    Private _ply As String
    Public Property FloorName() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                MessageBox.Show("不允许构件名称为空")
                Return
            End If

            _name = value
        End Set
    End Property

    Public Property Ply() As String
        Get
            Return _ply
        End Get
        Set(ByVal value As String)
            ' Only a True result from NumberMatch stores the new ply text.
            If InputTextDecideClass.NumberMatch(value, 5, False, False) = False Then
                Return
            End If
            _ply = value
        End Set
    End Property

    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    Public Sub New(id As Integer, name As String, ply As String)
        Me.Id = id
        Me.FloorName = name
        Me.Ply = ply
    End Sub
End Class
