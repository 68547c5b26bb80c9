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

    ''' <summary>
    ''' The pipe insulation thickness table of the plumbing calculation parameters (007 ConduitInsulateThicknessModelA):
    ''' per system, ranges StartSize＜D≤EndSize of the pipe diameter.
    ''' </summary>
    Private Shared Function InsulationTable() As ConduitInsulateThicknessModelA
        Dim xml As New Xml.XmlDocument()
        xml.LoadXml("<管道保温厚度>" &
                    "<给水><Thickness StartSize=""0"" EndSize=""200"" Value=""30""/><Thickness StartSize=""200"" EndSize=""300"" Value=""40""/></给水>" &
                    "<采暖供水><Thickness StartSize=""200"" EndSize=""300"" Value=""40""/></采暖供水>" &
                    "</管道保温厚度>")
        Dim model As New ConduitInsulateThicknessModelA()
        Assert.That(model.InitByXmlNode(xml.DocumentElement), [Is].True)
        Return model
    End Function

    <Test>
    Public Sub AStoredInsulationRangeAboveTheDefaultEndLoadsAsStored()
        Dim model = InsulationTable()
        Assert.That(model.GetSystemData(AzSystemType.采暖供水).InsulateThicknessItem(0).SizeRange, [Is].EqualTo("200＜D≤300"))
        ' the system's only range starts at 200, so a 150 pipe finds none
        Assert.That(model.GetThickness(AzSystemType.采暖供水, 150), [Is].EqualTo(0))
        Assert.That(model.GetThickness(AzSystemType.采暖供水, 250), [Is].EqualTo(40))
    End Sub

    <Test>
    Public Sub AddingAnInsulationRangeGivesItsRowInThatSystem()
        Dim model = InsulationTable()
        ' 给水 is not the last system; its new range 300＜D≤310 is its third row, which the editor focuses
        Assert.That(model.Add(AzSystemType.给水), [Is].EqualTo(2))
        Assert.That(model.GetSystemData(AzSystemType.给水).InsulateThicknessItem(2).SizeRange, [Is].EqualTo("300＜D≤310"))
    End Sub
End Class
