Imports System.IO
Imports NUnit.Framework

Namespace ProjectXmlAndImgeTests

    ''' <summary>
    ''' The rule every configuration reader rests on: a plain XML file reads as it is, and a file that can't be read
    ''' as XML (missing, or encrypted) gives Nothing, on which the callers fall back ("If doc Is Nothing").
    ''' </summary>
    <TestFixture>
    Public Class DocConfigLibTests

        <Test>
        Public Sub APlainFileReadsAsItIsAndAnUnreadableOneGivesNothing()
            Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            Directory.CreateDirectory(dir)
            Try
                Dim plain As String = Path.Combine(dir, "TabConfiguration.xml")
                File.WriteAllText(plain, "<root><Tab Name=""T1"" jor=""a""/></root>")
                Dim cipher As String = Path.Combine(dir, "encrypted.xml")
                File.WriteAllBytes(cipher, {&H8F, &H3A, &H0, &HC1, &H7E})

                Dim lib1 As New ProjectXmlAndImge.docConfigLib()
                Dim doc = lib1.loadXml(plain)
                Assert.That(doc.SelectSingleNode("/root/Tab").Attributes("Name").Value, [Is].EqualTo("T1"))
                Assert.That(lib1.loadNewXml(plain).DocumentElement.Name, [Is].EqualTo("root"))

                Assert.That(lib1.loadXml(cipher), [Is].Null, "not XML")
                lib1.EncryptionXml(cipher)
                Assert.That(lib1.loadXml(cipher), [Is].Null, "still unread: nothing decrypts it")
                Assert.That(lib1.loadXml(Path.Combine(dir, "missing.xml")), [Is].Null, "no file")
            Finally
                Directory.Delete(dir, True)
            End Try
        End Sub
    End Class
End Namespace
