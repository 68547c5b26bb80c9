Imports CadLib
Imports SqlDB

' The entry points of the standalone program's quantity calculation, written from their callers: 工程计算
' (081 MainForm: Init, Calc), 单构件查量 (074 SingleCPTCalcClass: Init, CalcSingle) and 局部查量
' (074 SomeCPTsCalcClass: CalcClass.CalcSomeCPT). The engine itself - the rules that turn a component's shape,
' heights and deductions into its quantity items (pub_cpt_item_detail: countitem, calcrule, express) and writes
' them to ins_compute_result - is not in the tree (058's CPTCalc is the add-in's engine, for the host's model).
' These classes therefore calculate nothing: each call says so and leaves the results empty, so the forms that show
' results open empty and the stored results (ins_compute_result) stay as they were.

''' <summary>The project calculation and the single-component calculation.</summary>
Public Class Calc
    Public Const NotInTree As String = "工程量计算规则不在本程序中，无法计算。"
    Private CadObj As CadCore
    Private db As DbClass

    Public Sub Init(ByVal CadObj As CadCore, ByVal db As DbClass)
        Me.CadObj = CadObj
        Me.db = db
    End Sub

    ''' <summary>工程计算: the whole project.</summary>
    Public Sub Calc()
        MsgBox(NotInTree, MsgBoxStyle.Information, "算量")
    End Sub

    ''' <summary>单构件查量: the quantity items of object fid of layer fno on paper paperid (CountRecClass rows).</summary>
    Public Sub CalcSingle(ByVal fno As Integer, ByVal fid As Integer, ByVal paperid As Integer, ByRef result As Collection)
        If result Is Nothing Then result = New Collection
        MsgBox(NotInTree, MsgBoxStyle.Information, "算量")
    End Sub
End Class

''' <summary>局部查量: the quantity items of the objects picked.</summary>
Public Class CalcClass
    Public Sub CalcSomeCPT(ByVal CadObj As CadCore, ByVal fnos() As Integer, ByVal fids() As Integer, ByVal paperid As Integer, ByRef Result As Collection)
        If Result Is Nothing Then Result = New Collection
        MsgBox(Calc.NotInTree, MsgBoxStyle.Information, "算量")
    End Sub
End Class
