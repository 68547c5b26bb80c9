''' <summary>
''' Holds three public module-level references that any code in the project can read or replace.
''' </summary>
Public Module PubModule

    Public PubpropertyWpf As PropertyWpfForm

    Public Pro_gjResult As GJResultDlg
    Public Pro_gjRevitResult As Revit_Rebar_Result_Wpf

End Module
