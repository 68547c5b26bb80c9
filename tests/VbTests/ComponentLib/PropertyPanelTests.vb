Imports ComponentLib
Imports NUnit.Framework

Namespace ComponentLibTests

    ''' <summary>
    ''' S1 (DALVONO) 查看构件属性 (CKCPTProperClass): the panel beside a picked component shows 超高次数, the count of
    ''' started metres by which its height over the support point passes 3600.
    ''' </summary>
    <TestFixture>
    Public Class PropertyPanelTests

        <Test>
        Public Sub TheOverHeightCountCountsEveryStartedMetre()
            Dim tool As New CKCPTProperClass()
            Assert.That({tool.GetCGCount(3000, 3600), tool.GetCGCount(3600, 3600), tool.GetCGCount(5000, 3600),
                         tool.GetCGCount(5600, 3600), tool.GetCGCount(6500, 3600)}, [Is].EqualTo({0, 0, 2, 2, 3}))
        End Sub
    End Class
End Namespace
