' Holds shared form references and the routine that sets up the rebar libraries for a Revit
' document.
Imports System.IO
Imports System.Windows
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports MxDrawFunction
Imports RebarLib
Imports RegexLib
Imports RebarEngine
Imports RebarFunc
Imports SqlDbOperating

Module PubModule
    Public PubpropertyWpf As PropertyWpfForm = Nothing
    Public m_PMethodForm1 As GirderBandedGridViewWpf

    '------初始化模块信息，每次都要调用-------
    Public Sub InitRebarModule(doc As Document, sysPath As String)

        ' Setup runs only while doc is the sole open document.
        If doc.Application.Documents.Size > 1 Then
            Exit Sub
        End If

        ' Engine, function, regex and drawing libraries are initialized in this order, the last
        ' with the shared g_db.
        Dim calculateDoc As CalculateDocument = New CalculateDocument(ProjectFileInfo.Create(sysPath, doc.PathName))
        InitRebarEngine(calculateDoc)
        InitRebarFunc(doc, sysPath)

        Dim initRegexLib As New RegexLib.Init
        initRegexLib.Init(sysPath)

        Dim InitMyMxDraw As New MxDrawFunction.Init
        InitMyMxDraw.Init(g_db)
    End Sub

End Module
