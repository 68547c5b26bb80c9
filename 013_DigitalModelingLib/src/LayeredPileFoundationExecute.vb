' Opens the layered pile foundation window as a Revit external command, once two gate checks pass.
' The command fails when WELSAVIOLockClass.IsCheckMajor reports False for EHV, or when the shared
' handler in FuncIxreVik.PubModule already holds a form. Otherwise it registers ExterEventHandler,
' initialises RevitData from the command data, keeps the active document, and shows a new
' LayeredPileFoundationFrm.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports LockClass
Imports RevitDevHelper

''' <summary>
'''     ๅคๆฎต็ญๆพๅผๅค็
''' </summary>
<Transaction(TransactionMode.Manual)>
<Journaling(JournalingMode.NoCommandData)>
<Regeneration(RegenerationOption.Manual)>
Public Class LayeredPileFoundationExecute
    Implements IExternalCommand

    Dim doc As Document
    Dim uiDoc As UIDocument

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String,
                            elements As ElementSet) As Result Implements IExternalCommand.Execute

        If WELSAVIOLockClass.IsCheckMajor(SpecialtyProductEnum.EHV).Item1 = False Then
            Return Result.Failed
        End If

        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then


            Return Result.Failed

        End If

        ExterEventHandler.Register()
        RevitData.Revit.InitData(commandData)

        doc = commandData.Application.ActiveUIDocument.Document

        uiDoc = commandData.Application.ActiveUIDocument
        Dim LayeredPileFoundationFrm As New LayeredPileFoundationFrm()

        ' When IsFromOpen returns True, the new form is neither initialised nor shown, yet the
        ' command still reports success rather than failure.
        If GeometryClass.IsFromOpen(LayeredPileFoundationFrm) Then

            Return Result.Succeeded
        End If

        LayeredPileFoundationFrm.Init()

        LayeredPileFoundationFrm.Show(New PeltaTia.WindowsHandler())


        Return Result.Succeeded
    End Function
End Class
