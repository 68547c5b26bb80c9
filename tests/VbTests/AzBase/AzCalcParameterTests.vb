Imports NUnit.Framework
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzCommon3D.AzData.CalcParameter

''' <summary>
''' The air duct thickness table of the HVAC calculation parameters (007 AirDuctThicknessModelA), which the duct
''' quantities rest on: material → pressure level → the first row whose size range holds the duct's largest side.
''' </summary>
<TestFixture>
Public Class AzCalcParameterTests
    Private Shared Function Table() As AirDuctThicknessModelA
        Dim xml As New Xml.XmlDocument()
        xml.LoadXml("<风管厚度 规范名称=""GB50243"">" &
                    "<镀锌钢板>" &
                    "<Thickness Category=""低压、中压"" StartSize=""0"" EndSize=""320"" Value=""0.5""/>" &
                    "<Thickness Category=""低压、中压"" StartSize=""320"" EndSize=""630"" Value=""0.6""/>" &
                    "<Thickness Category=""低压"" CrossSection=""圆形"" StartSize=""630"" EndSize=""1000"" Value=""0.75""/>" &
                    "<Thickness Category=""低压"" StartSize=""630"" EndSize=""1000"" Value=""0.8""/>" &
                    "<Thickness Category=""超压、高压"" StartSize=""0"" EndSize=""320"" Value=""0.75""/>" &
                    "</镀锌钢板></风管厚度>")
        Dim model As New AirDuctThicknessModelA()
        Assert.That(model.InitByXmlNode(xml.DocumentElement), [Is].True)
        Return model
    End Function

    <Test>
    Public Sub TheFirstRowWhoseRangeHoldsTheLargestSideGivesTheThickness()
        Dim model = Table()
        Assert.That(model.CodeName, [Is].EqualTo("GB50243"))
        ' a range is open below and closed above: 320 belongs to 0＜L≤320
        Assert.That(model.GetThickness("镀锌钢板", AirDuctPressureLevel.低压, AirDuctCrossSectionType.矩形, 320), [Is].EqualTo(0.5))
        Assert.That(model.GetThickness("镀锌钢板", AirDuctPressureLevel.中压, AirDuctCrossSectionType.矩形, 321), [Is].EqualTo(0.6))
        ' a row for one cross-section only is passed over for the other
        Assert.That(model.GetThickness("镀锌钢板", AirDuctPressureLevel.低压, AirDuctCrossSectionType.圆形, 800), [Is].EqualTo(0.75))
        Assert.That(model.GetThickness("镀锌钢板", AirDuctPressureLevel.低压, AirDuctCrossSectionType.矩形, 800), [Is].EqualTo(0.8))
    End Sub

    <Test>
    Public Sub NoFittingRowNoLevelOrNoMaterialGivesZero()
        Dim model = Table()
        Assert.That(model.GetThickness("镀锌钢板", AirDuctPressureLevel.中压, AirDuctCrossSectionType.矩形, 800), [Is].EqualTo(0))
        Assert.That(model.GetThickness("镀锌钢板", AirDuctPressureLevel.微压, AirDuctCrossSectionType.矩形, 100), [Is].EqualTo(0))
        Assert.That(model.GetThickness("不锈钢板", AirDuctPressureLevel.低压, AirDuctCrossSectionType.矩形, 100), [Is].EqualTo(0))
        ' an unknown level name in a row's list is skipped, the known one kept
        Assert.That(model.GetThickness("镀锌钢板", AirDuctPressureLevel.高压, AirDuctCrossSectionType.矩形, 100), [Is].EqualTo(0.75))
    End Sub
End Class
