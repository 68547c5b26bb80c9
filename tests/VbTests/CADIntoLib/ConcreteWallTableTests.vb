Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 墙表转化 (069 ConcreteWallTableCmd, once its licence check has passed): the user frames the wall table in the plan,
    ''' and the table window opens with the framed box, as the add-in's open window until the user closes it; a frame the
    ''' user cancels opens no window and leaves none registered. Either way the commands start again afterwards.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class ConcreteWallTableTests
        ''' <summary>What the command runs once its check has passed (its InitTableForm).</summary>
        Private Shared Sub RunPastTheCheck()
            GetType(CADIntoLibIxreVik.ConcreteWallTableCmd).GetMethod("InitTableForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(New CADIntoLibIxreVik.ConcreteWallTableCmd(), Nothing)
        End Sub

        <Test>
        Public Sub AFramedTableOpensTheWindowUntilItIsClosed_ACancelledFrameOpensNone()
            Dim drawing As New MepDrawing({})
            Dim data = CADIntoLibIxreVik.PubModule.commandData

            ' the user cancels the frame
            RunPastTheCheck()
            Assert.That(OpenFormsNow().OfType(Of CADIntoLibIxreVik.ConcreteWallTableFrm)(), [Is].Empty)
            Assert.That(CommandStart.Boxes(New CADIntoLibIxreVik.ConcreteWallTableCmd(), data), [Is].EqualTo({"没有检测到加密狗"}))

            ' the user frames the table
            data.Application.ActiveUIDocument.Selection.QueueBoxes(New XYZ(0, 0, 0), New XYZ(3000, 2000, 0) / 304.8)
            RunPastTheCheck()
            Dim form = OpenFormsNow().OfType(Of CADIntoLibIxreVik.ConcreteWallTableFrm)().Single()
            Assert.That(Math.Round(form.TableBox.Max.X * 304.8), [Is].EqualTo(3000))
            Assert.That(Math.Round(form.TableBox.Max.Y * 304.8), [Is].EqualTo(2000))
            Assert.That(CommandStart.Boxes(New CADIntoLibIxreVik.ConcreteWallTableCmd(), data), [Is].Empty)

            form.Close()
            Assert.That(CommandStart.Boxes(New CADIntoLibIxreVik.ConcreteWallTableCmd(), data), [Is].EqualTo({"没有检测到加密狗"}))
        End Sub
    End Class
End Namespace
