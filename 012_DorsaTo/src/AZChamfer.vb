' Revit command that chamfers pipe connections after a license-lock check and an AZChamferForm
' dialog. In single mode the user picks two pipes. In the other mode the user picks one pipe,
' GetAllConneElemList gathers its connected elements, and the elements are chamfered pair by pair.
' Any failed validation jumps back to label L1, which builds and shows a fresh dialog so the
' options can be changed. ConnetTwoPipe handles each pair inside its own TransactionGroup, so a
' pair either becomes one undo step or is rolled back.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports RaldaZa.AzRevitBase.Common

<Transaction(TransactionMode.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
<Regeneration(RegenerationOption.Manual)>
Public Class AZChamfer
    Implements IExternalCommand

    Dim m_application As Autodesk.Revit.ApplicationServices.Application
    Dim m_document As Document
    Dim _exEvent As ExternalEvent
    Dim _pipeConnectionCommon As PipeConnectionCommon

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim lockResult = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.RevitGJ)
        If lockResult.Item1 = False Then

            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        Dim AZChamferFunc As AZChamferForm
' Every GoTo L1 below lands here, so each retry creates a new form and calls Init again before the
' dialog reappears.
L1:     AZChamferFunc = New AZChamferForm()
        AZChamferFunc.Init()
        Dim uiapp As UIApplication = commandData.Application
        m_application = uiapp.Application
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        m_document = uidoc.Document

        PubModule.m_app = commandData.Application.Application
        PubModule.m_doc = commandData.Application.ActiveUIDocument.Document

        AZChamferFunc.ShowDialog()
        ' IsReturn, IsOnly and Dic are read through the type name rather than the AZChamferFunc
        ' instance. IsReturn True after the dialog closes ends the command as Failed.
        If AZChamferForm.IsReturn = True Then
            Return Result.Failed
        End If
        Dim selfilter As ISelectionFilter = New GDPipeSelectionFilter
        Dim sel As Autodesk.Revit.UI.Selection.Selection = uidoc.Selection
        If AZChamferForm.IsOnly = True Then
            Dim elem1 As Element = Nothing
            Dim elem2 As Element = Nothing
            ' A cancelled or failed pick throws. The empty Catch leaves the element Nothing, and
            ' the check below then ends the command as Succeeded with no changes.
            Try
                Dim ref1 As Reference = sel.PickObject(ObjectType.Element, selfilter, "请选择第一根")
                elem1 = uidoc.Document.GetElement(ref1.ElementId)
                Dim ref2 As Reference = sel.PickObject(ObjectType.Element, selfilter, "请选择第二根")
                elem2 = uidoc.Document.GetElement(ref2.ElementId)
            Catch ex As Exception

            End Try

            If elem1 Is Nothing = True Or elem2 Is Nothing = True Then
                Return Result.Succeeded
            End If
            ' If IsConnFine rejects the picked pair, control returns to L1 and the options dialog
            ' is shown again.
            If AZChamferFunc.IsConnFine(elem1, elem2, True) = False Then
                GoTo L1
            End If

            ConnetTwoPipe(AZChamferFunc, elem1, elem2, AZChamferForm.IsOnly)
        Else

            Dim pipe As Element = Nothing
            Try
                Dim reff1 As Reference = sel.PickObject(ObjectType.Element, selfilter, "请选择一根管")
                pipe = uidoc.Document.GetElement(reff1.ElementId)
            Catch ex As Exception

            End Try

            If pipe Is Nothing = True Then
                Return Result.Succeeded
            End If
            Dim allpipelist = New List(Of Element)()
            AZChamferFunc.GetAllConneElemList(pipe, allpipelist)
            ' Searches the pairs i<j of still-valid connected elements and stops at the first pair
            ' IsConnFine accepts. Len is read right after this search, and nothing in this method
            ' sets it.
            For i = 0 To allpipelist.Count - 1
                Dim itemi As Element = allpipelist(i)
                If itemi.IsValidObject = False Then
                    Continue For
                End If
                Dim flag = False
                For j = i + 1 To allpipelist.Count - 1
                    Dim itemj As Element = allpipelist(j)
                    If itemj.IsValidObject = False Then
                        Continue For
                    End If

                    If AZChamferFunc.IsConnFine(itemi, itemj, False) = True Then
                        flag = True
                        Exit For
                    End If
                Next
                If flag = True Then
                    Exit For
                End If
            Next
            If AZChamferFunc.Len = 0 Then
                TaskDialog.Show("提示", "选择的管长度太短，因此无法倒角")
                GoTo L1
            Else
                ' Worked example: with Len 100, 100*2/√2 ≈ 141.42, plus 1 plus 100 gives 242.42.
                ' CInt rounds that to 242, so Dic must be at least 242, which the message shows as
                ' mm.
                Dim dist = CInt((AZChamferFunc.Len) * 2 / Math.Sqrt(2) + 1 + AZChamferFunc.Len)
                If dist <= AZChamferForm.Dic Then
                    ' Every pair i<j goes to ConnetTwoPipe, so 4 connected elements give 6
                    ' attempts. Validity is checked again for each element, so one that is no
                    ' longer valid when its turn comes is skipped.
                    For i As Integer = 0 To allpipelist.Count - 1 Step +1
                        Dim itemi As Element = allpipelist(i)
                        If itemi.IsValidObject = False Then
                            Continue For
                        End If
                        For j As Integer = i + 1 To allpipelist.Count - 1 Step +1
                            Dim itemj As Element = allpipelist(j)
                            If itemj.IsValidObject = False Then
                                Continue For
                            End If

                            ConnetTwoPipe(AZChamferFunc, itemi, itemj, AZChamferForm.IsOnly)
                        Next
                    Next
                Else
                    TaskDialog.Show("提示", "填写的倒角距离过小(请大于" & dist & "mm)，因此无法倒角")
                    GoTo L1
                End If

            End If


        End If

        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' 倒角操作
    ''' </summary>
    ''' <param name="AZChamferFunc">AZChamferForm类</param>
    ''' <param name="elem1">第一根管</param>
    ''' <param name="elem2">第二根管</param>
    Public Sub ConnetTwoPipe(ByVal AZChamferFunc As AZChamferForm, ByVal elem1 As Element, ByVal elem2 As Element, Optional ByVal IsShow As Boolean = True)
        ' strPartName, intpipeType and inhelper go first to IsConnElemet and then to ChamferPipe.
        ' AndAlso runs ChamferPipe only when IsConnElemet returns True.
        Dim strPartName As String = ""
        Dim intpipeType As Integer = 1
        Dim inhelper As Element = Nothing
        Using dsty As TransactionGroup = New TransactionGroup(m_document, "倒角")
            If dsty.Start = TransactionStatus.Started Then

                ' Assimilate merges the group's transactions into one undo entry named by the
                ' group. If either call returns False, RollBack discards everything done inside
                ' the group.
                If AZChamferFunc.IsConnElemet(elem1, elem2, inhelper, strPartName, intpipeType, IsShow, True) = True AndAlso AZChamferFunc.ChamferPipe(elem1, elem2, inhelper, strPartName, intpipeType, IsShow) = True Then
                    dsty.Assimilate()
                Else
                    dsty.RollBack()
                End If
            End If
        End Using

    End Sub


End Class
