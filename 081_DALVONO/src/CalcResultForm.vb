' Declares a form that holds a CAD core object in a public field and handles its calculate
' button's click.
Imports ReportTable
Imports ComponentProper
Imports ComponentLib
Imports Func.ModuleFunc
Imports Func.BaseFunction
Imports CPT3D.StrDxf
Imports System.Math
Imports CadLib.CadCore
Imports SolvoTixLib

Public Class CalcResultForm
    ''' <summary>
    ''' Public, so code outside the form can set or read this CAD core reference directly.
    ''' </summary>
    Public CadObj As CadLib.CadCore

    Private Sub ButtonCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCalc.Click

    End Sub
End Class
