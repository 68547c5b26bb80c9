' Holds the form's shared state and handles its construction and disposal: eight HjdDataClass
' objects, five combo-box selection strings and dimension values stored as text. All of it is
' public except the resource path and prjvalue.
Imports CommonClass

Partial Public Class HjdDrawForm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的

    Dim m_ResPath As String = ""
    Public m_bInit As Boolean = False
    Public m_TabIndex As Integer = 0
    Public m_BZLX As Integer = 1
    '现浇带1
    Public HJDData1 As New HjdDataClass
    '现浇带2
    Public HJDData2 As New HjdDataClass
    '现浇带3
    Public HJDData3 As New HjdDataClass
    '现浇带4
    Public HJDData4 As New HjdDataClass
    '现浇带5
    Public HJDData5 As New HjdDataClass
    '现浇带6
    Public HJDData6 As New HjdDataClass

    '现浇带7
    Public HJDData7 As New HjdDataClass
    '现浇带8
    Public HJDData8 As New HjdDataClass
    ''' <summary>
    ''' All five selections start with the same default text.
    ''' </summary>
    Public m_ComboBoxSelect_1 As String = "矩形后浇带"
    Public m_ComboBoxSelect_2 As String = "矩形后浇带"
    Public m_ComboBoxSelect_3 As String = "矩形后浇带"
    Public m_ComboBoxSelect_4 As String = "矩形后浇带"
    Public m_ComboBoxSelect_5 As String = "矩形后浇带"
    '后浇带宽度
    Public sumwidth As String = ""
    ''' <summary>
    ''' Dimensions are kept as strings and start empty, so numeric use must handle the empty case.
    ''' </summary>
    Public height1 As String = ""
    Public width1 As String = ""
    Public width2 As String = ""
    Public theight As String = ""
    Public ang As String = ""
    Dim prjvalue As String = ""

    ''' <summary>
    ''' Field initialisers run before InitializeComponent, so the data objects already exist when
    ''' the controls are built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    '窗体重写 Dispose 以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The component container is disposed only on explicit disposal, not during
            ' finalisation, and only if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally ensures base disposal still runs even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
