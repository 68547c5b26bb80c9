' Writes gjMode.Th into the instance comments parameter of every element whose integer id appears
' in list, all within one Revit transaction. It runs as an external event handler, so the caller
' must assign doc, list and gjMode before the event is raised.
Imports CxGeometryLib

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit
Imports Autodesk.Revit.UI.Selection
Imports System.Security.Cryptography.X509Certificates
Imports RebarFunc

Imports Autodesk.Revit.DB.Structure
Imports RebarEngine
Imports BaseControlLib.PubModule
Imports BaseControlLib

Public Class ModifyComment

    Implements Autodesk.Revit.UI.IExternalEventHandler

    ''' <summary>
    ''' 传入的模式
    ''' </summary>
    ''' <remarks></remarks>
    Public gjMode As SteelModuleDb = Nothing

    ''' <summary>
    ''' 传入对象
    ''' </summary>
    ''' <remarks></remarks>
    Public list As List(Of String)


    Public doc As Document = Nothing


    Public Sub Execute(app As UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute

        Using ts2 As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(doc, "修改注释")
        ts2.Start()
        For Each ss As String In list

            ' Each string in list is converted with CInt, so it must hold a whole-number element
            ' id or the conversion throws.
            Dim pa1 As Parameter = doc.GetElement(New ElementId(CInt(ss))).get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS)


            pa1.Set(gjMode.Th)

        Next


        ' All parameter writes in the loop commit together in this single transaction.
        ts2.Commit()
        End Using
    End Sub


    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        ' Revit uses this name to identify the external event.
        Return "ModifyData"
    End Function


End Class
