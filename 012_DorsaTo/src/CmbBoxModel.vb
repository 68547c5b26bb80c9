''' <summary>
''' Holds an integer ID and a name through plain properties, with no validation or change
''' notification.
''' </summary>
Public Class CmbBoxModel
Private m_ID As Integer
Private m_Name As String
Public Property ID() As Integer
Get
Return m_ID
End Get
Set(ByVal value As Integer)
m_ID = value
End Set
End Property
Public Property Name() As String
Get
Return m_Name
End Get
Set(ByVal value As String)
m_Name = value
End Set
End Property
End Class
