' Holds the state of a partial Windows Forms class: Boolean load and first-visit flags, ArrayList
' and Collection containers created empty with the form, a Double starting at 1.0, and a designer
' component container. The constructor runs InitializeComponent after the base Form constructor,
' and Dispose releases the designer components before disposing the base form.
Imports System.Drawing.Printing

Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Dim IsNode As String = "有子节点"
    ''' <summary>
    ''' Every load flag starts False, so code that tests these flags sees nothing as loaded until it
    ''' sets them.
    ''' </summary>
    Dim FbQdIsLoad As Boolean = False
    Dim FbQdDeIsload As Boolean = False
    Dim fbDeJJIsload As Boolean = False
    Dim CsQdIsload As Boolean = False
    Dim CsQdDeIsload As Boolean = False
    Dim CsDeJJIsload As Boolean = False

    Dim DORLETOR_FBQDIsLoad As Boolean = False
    Dim DORLETOR_FBQdDeIsLoad As Boolean = False
    Dim DORLETOR_CSQDIsload As Boolean = False
    Dim DORLETOR_CSQdDeIsload As Boolean = False
    Dim DORLETOR_FBDeIsload As Boolean = False
    Dim DORLETOR_CSDeIsload As Boolean = False

    Dim zs_load As Boolean = False
    Dim Mcd_load As Boolean = False


    ''' <summary>
    ''' VB array bounds are inclusive, so this holds six integers, indices 0 through 5, all starting
    ''' at zero.
    ''' </summary>
    Dim itemIdx(5) As Integer

    ''' <summary>
    ''' These first-visit flags all start True, the opposite of the load flags above.
    ''' </summary>
    Dim isFirst As Boolean = True  '是否是第一次访问,是为了工程量时计算所用
    Dim isGjFirst As Boolean = True
    Dim isFbQdFirst As Boolean = True
    Dim isFbQdDEFirst As Boolean = True
    Dim isFbDeFirst As Boolean = True
    Dim isCSQdFirst As Boolean = True
    Dim isCSQdDEFirst As Boolean = True
    Dim isCSDeFirst As Boolean = True
    Dim isZsFirst As Boolean = True
    Dim isMCDFirst As Boolean = True
    Dim zbFirst As Boolean = True
    ''' <summary>
    ''' Each list and collection is created along with the form, so callers can add to it without
    ''' first checking for Nothing.
    ''' </summary>
    Public gjQdDeList As New ArrayList '楼地面清单定额
    Public gjqddeCol As New Collection
    Public gjDeList As New ArrayList '楼地面定额工程量汇总
    Public gjdeCol As New Collection
    Public fbQdList As New ArrayList    '分部部分
    Public fbQdDeList As New ArrayList
    Public fbDeList As New ArrayList    '分部部分
    Public csQdList As New ArrayList    '措施部分
    Public csQdDelist As New ArrayList
    Public csDeList As New ArrayList    '措施部分
    Public zslist As New ArrayList    '招标书  直属部分
    Public zscol As New Collection
    ''' <summary>
    ''' Starts at 1.0 rather than zero, unlike the elements of itemIdx.
    ''' </summary>
    Dim jzmj As Double = 1.0

    Public mcdList As New ArrayList    '明细表   

    '封面页 
    Public qdkResultCol As New Collection    '清单库的内容
    Public DekResultCol As New Collection    '定额库的内容


    Public CsqdResultcol As New Collection    '清单库的内容
    Public CsdeResultCol As New Collection    '定额库的内容

    '砂岩
    Public sgqdkResultCol As New Collection    '清单库的内容
    Public sgDekResultCol As New Collection    '定额库的内容

    Public sgCsqdResultcol As New Collection    '清单库的内容
    Public sgCsdeResultCol As New Collection    '定额库的内容
    Public addfloorcol As New Collection
    Private components As System.ComponentModel.IContainer

    Public Sub New()
		MyBase.New()
		'该调用是 Windows 窗体设计器所必需的。
		InitializeComponent()
		'在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure MyBase.Dispose runs even when components.Dispose throws.
        Try
            ' The call runs only when disposing is True and components has been assigned;
            ' otherwise it is skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

	
End Class
