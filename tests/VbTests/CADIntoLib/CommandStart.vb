Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' A 069 command started by the user (its start, RevitInit and its twins): while a window is registered as the
    ''' add-in's open window (FuncIxreVik's m_Handler.m_Form) it refuses with no word; else it goes on to its licence
    ''' check, which the lock refuses with its box (its server the refusing stand-in on this machine). Gives back the
    ''' boxes that the start shows.
    ''' </summary>
    Friend Module CommandStart
        Friend Function Boxes(command As IExternalCommand, data As ExternalCommandData) As List(Of String)
            Dim texts As List(Of String) = Nothing
            RefusedLicence.Run(Sub()
                                   Using watcher As New MessageBoxWatcher()
                                       Assert.That(command.Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Failed))
                                       texts = watcher.Texts.ToList()
                                   End Using
                               End Sub)
            Return texts
        End Function
    End Module
End Namespace
