' Keeps the form's drawing settings and frees its drawing resources. The fields hold insert
' positions, maxima, a rate, spacings and an offset, plus one green and one yellow pen and brush
' pair that are built with the form. The constructor builds the designer controls. Dispose
' releases those controls and the four pens and brushes, then lets the base form finish its own
' cleanup.
Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

    Public InsertPoint As Integer = 0
    Public InsertPointArc As Integer = 0
    Private IsOK As Boolean = True
    Private InsertX As Integer = 0
    Private InsertY As Integer = 1
    Private InsertarcX As Integer = 0
    Private InsertarcY As Integer = 0
    Private XMax As Single = 0.0F
    Private YMax As Single = 0.0F
    Private Rate As Double = 0.0
    Private XSpace As Single = 0.0F
    Private YSpace As Single = 0.0F
    Private OffsetValue As Single = 0.0F
    Private OffsetRate As Double = 0.0
    ''' <summary>
    ''' Pure green (red 0, green 255, blue 0), the same colour as LRBrush.
    ''' </summary>
    Private LRpen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer)))
    Private LRBrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer)))
    ''' <summary>
    ''' Yellow (red 255, green 255, blue 0), the same colour as UDBrush.
    ''' </summary>
    Private UDPen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer)))
    Private UDBrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer)))

    Public Sub New()
        InitializeComponent()
    End Sub

    '''<summary>
    '''清理所有正在使用的资源。
    '''</summary>
    '''<param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            ' The pens and brushes are freed only on explicit disposal, not when called from the
            ' finalizer.
            If disposing Then
                LRpen.Dispose()
                LRBrush.Dispose()
                UDPen.Dispose()
                UDBrush.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form is still disposed if releasing any pen or
            ' brush throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
