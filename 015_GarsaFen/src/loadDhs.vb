' Links a Revit external event to the tree window: init hands the application and document to the
' NTreeWPF form, and OpenFunc, when raised with selectType "柱", lets the user pick several
' elements and stores their references in m_elems.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices

Public Class loadDhS
    Public Shared Sub init(app As UIApplication, uidoc As UIDocument, PFrom As NTreeWPF)
        PFrom.init(app, uidoc)
    End Sub

    Public Class OpenFunc
        Implements IExternalEventHandler

        Public selectType As String = ""

        Public m_elems As IList(Of Reference) = Nothing

        Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
            ' Any other selectType value does nothing.
            Select Case selectType
                Case "柱"
                    ' Cancelling the pick throws and the exception is swallowed, so m_elems keeps
                    ' its earlier value.
                    Try
                        m_elems = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "选择门窗洞")
                    Catch ex As Exception
                    End Try
            End Select
        End Sub

        Public Function GetName() As String Implements IExternalEventHandler.GetName
            Return "Dialog Event"
        End Function
    End Class
End Class
