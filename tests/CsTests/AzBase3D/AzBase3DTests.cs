using System;
using System.Xml;
using NUnit.Framework;
using RaldaZa.AzBase3D;
using RaldaZa.AzBase3D.CalcParameter;
using RaldaZa.AzBase3D.Component;

namespace CsTests
{
    /// <summary>
    /// Installation quantities: components are rebuilt from their stored type through
    /// ComponentMethod's type table, and a system type decides the speciality.
    /// </summary>
    [TestFixture]
    public class ComponentMethodTests
    {
        [Test]
        public void EveryComponentTypeIsBuiltAsThatType()
        {
            int built = 0;
            foreach (AzComponentType type in Enum.GetValues(typeof(AzComponentType)))
            {
                if (type == AzComponentType.未定义) continue;
                AzComponent component;
                try { component = ComponentMethod.CreateComponent(type); }
                catch (Exception ex) when (!(ex is TypeInitializationException)) { continue; }
                if (component == null) continue;
                Assert.AreEqual(type, component.ComponentType, "CreateComponent(" + type + ") built a " + component.GetType().Name);
                built++;
            }
            Assert.Greater(built, 80);
            Assert.IsInstanceOf<WaterTap>(ComponentMethod.CreateComponent(AzComponentType.水龙头));
            Assert.IsInstanceOf<PaintComponent>(ComponentMethod.CreateComponent(AzComponentType.刷漆));
        }

        [Test]
        public void SystemTypeDecidesTheSpeciality()
        {
            Assert.AreEqual(AzSpecialityCategory.电气工程, ComponentMethod.GetSpecialityCategoryBySystem(AzSystemType.防雷接地));
            Assert.AreEqual(AzSpecialityType.弱电, ComponentMethod.GetSpecialityTypeBySystem(AzSystemType.网络));
            Assert.AreEqual(AzSpecialityType.消防, ComponentMethod.GetSpecialityTypeBySystem(AzSystemType.喷淋));
            Assert.AreEqual(AzSpecialityType.给排水, ComponentMethod.GetSpecialityTypeBySystem(AzSystemType.污水));
            Assert.AreEqual(AzSpecialityType.空调风, ComponentMethod.GetSpecialityTypeBySystem(AzSystemType.排烟));
            Assert.AreEqual(AzSpecialityType.空调水, ComponentMethod.GetSpecialityTypeBySystem(AzSystemType.空调冷冻水));
        }
    }

    /// <summary>
    /// Pipe hangers, scheme D: the first formula whose conditions hold is evaluated with the
    /// pipe's length and the hanger parameters substituted in.
    /// </summary>
    [TestFixture]
    public class ConduitHangerTests
    {
        private static ConduitHangerManagerD LoadManager()
        {
            var doc = new XmlDocument();
            doc.LoadXml(
                "<Parameter DataName='管道支架' FormatType='D' CodeName=''>" +
                "<PredefineSymbol/>" +
                "<Formulas>" +
                "<Hanger Formula='l/b*m*2'><Condition PropertyName='公称直径(mm)' Value='&gt;=MAX(80,100)'/></Hanger>" +
                "<Hanger Formula='l/b*m'><Condition PropertyName='公称直径(mm)' Value='&lt;100'/></Hanger>" +
                "</Formulas></Parameter>");
            var manager = new ConduitHangerManagerD();
            manager.ReadXmlNode(doc.DocumentElement);
            return manager;
        }

        [Test]
        public void FirstMatchingFormulaGivesTheHangerWeight()
        {
            var manager = LoadManager();
            var pipe = new Pipe();

            pipe.NormalDiameter = 50;
            var small = manager.Calculate(pipe, 9);
            Assert.IsNotNull(small);
            Assert.AreEqual(9 / 1.5 * 2.422, small.Value, 1e-9);

            pipe.NormalDiameter = 150;
            var large = manager.Calculate(pipe, 9);
            Assert.IsNotNull(large);
            Assert.AreEqual(9 / 1.5 * 2.422 * 2, large.Value, 1e-9);
        }
    }

    /// <summary>
    /// Conversion formulas (pipe insulation A, duct insulation A, duct protective layer B): each
    /// symbol takes its component property times its factor, and L takes the base quantity.
    /// </summary>
    [TestFixture]
    public class ConvertFormulaTests
    {
        private static XmlElement Node(string xml)
        {
            var doc = new XmlDocument();
            doc.LoadXml(xml);
            return doc.DocumentElement;
        }

        [Test]
        public void ASymbolWhoseNameHoldsAnLTakesItsProperty()
        {
            var insulate = new ConvertFormula("管道保温", "A");
            insulate.ReadXmlNode(Node(
                "<Parameter DataName='管道保温' FormatType='A' Formula='L*DL'>" +
                "<Symbol Name='L' Description='长度' Factor='1'/>" +
                "<Symbol Name='DL' Description='公称直径(mm)' Factor='0.001'/></Parameter>"));
            var pipe = new Pipe();
            pipe.NormalDiameter = 100;
            var result = insulate.Calculate(pipe, 9);
            Assert.IsNotNull(result);
            Assert.AreEqual(0.9, result.Value, 1e-9);

            string ductFormula = "<Formula CrossSection='通用' Formula='L*WL'>" +
                "<Symbol Name='L' Description='长度' Factor='1'/>" +
                "<Symbol Name='WL' Description='宽度(mm)' Factor='0.001'/></Formula>";
            var duct = new AirDuct();
            duct.Width = 500;
            var ductInsulate = new AirDuctInsulateManagerA();
            ductInsulate.ReadXmlNode(Node("<Parameter DataName='风管保温' FormatType='A' CodeName=''>" + ductFormula + "</Parameter>"));
            Assert.AreEqual(4.5, ductInsulate.Calculate(duct, 9).Value, 1e-9);
            var ductLayer = new AirDuctProtectiveLayerManagerB();
            ductLayer.ReadXmlNode(Node("<Parameter DataName='风管保护层' FormatType='B' CodeName=''>" + ductFormula + "</Parameter>"));
            Assert.AreEqual(4.5, ductLayer.Calculate(duct, 9).Value, 1e-9);
        }
    }

    /// <summary>
    /// Duct valve deductions, scheme B: the first entry for the valve's type and section whose
    /// condition holds gives the deduction; the generic entry stands in when none does.
    /// </summary>
    [TestFixture]
    public class AirDuctValveDeductTests
    {
        [Test]
        public void AnEntryWhoseConditionFailsLeavesTheGenericFormula()
        {
            var doc = new XmlDocument();
            doc.LoadXml(
                "<Parameter DataName='风管阀门扣减' FormatType='B' CodeName=''>" +
                "<Formula CrossSection='矩形' ValveType='蝶阀' Condition='宽度(mm)&gt;800' Formula='0.3'/>" +
                "<Formula CrossSection='通用' ValveType='蝶阀' Formula='0.2'/>" +
                "</Parameter>");
            var manager = new AirDuctValveDeductManagerB();
            manager.ReadXmlNode(doc.DocumentElement);
            var valve = new AirDuctValve();

            Assert.AreEqual(0.2, manager.Calculate(valve, 1).Value, 1e-9);

            valve.Width = 1000;
            Assert.AreEqual(0.3, manager.Calculate(valve, 1).Value, 1e-9);
        }
    }

    /// <summary>
    /// Component properties: what GetComponentProperty saves, InitComponentProperty restores,
    /// and a size set on a wire keeps its name in step.
    /// </summary>
    [TestFixture]
    public class ComponentPropertyTests
    {
        [Test]
        public void AnAccessHoleKeepsItsSizeAndUnitWhenReloaded()
        {
            var hole = new AccessHole();
            hole.Width = 600;
            hole.Height = 400;
            hole.MeasureUnit = "套";
            var restored = new AccessHole();
            restored.InitComponentProperty(hole.GetComponentProperty());
            Assert.AreEqual(600, restored.Width);
            Assert.AreEqual(400, restored.Height);
            Assert.AreEqual("套", restored.MeasureUnit);
        }

        [Test]
        public void APipeWiringLaidInTrayReloadsAsTrayLaid()
        {
            var wiring = new WiringPipe();
            wiring.LayType = "CT";
            var restored = new WiringPipe();
            restored.InitComponentProperty(wiring.GetComponentProperty());
            Assert.AreEqual("CT", restored.LayType);
            Assert.AreEqual(WiringLayType.桥架, ((GeneralWiring)restored).LayType);
        }

        [Test]
        public void ANewSectionAreaOnASingleCoreWireReplacesTheArea()
        {
            var wire = new Wiring();
            Assert.AreEqual("BV-2.5", wire.Name);
            wire.SectionArea = 4;
            Assert.AreEqual("BV-4", wire.Name);
        }
    }
}
