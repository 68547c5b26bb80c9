using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using NUnit.Framework;
using RaldaZa.AzRevitBase.Tools;

namespace CsTests
{
    /// <summary>011 PipeAvoid: runs that clash are found, and a run is led round a clash with elbows.</summary>
    [TestFixture]
    public class PipeAvoidTests
    {
        private const double Mm = 1 / 304.8;

        /// <summary>Opens a model (lengths in mm) written to a file of its own.</summary>
        private static Document Open(params XElement[] elements)
        {
            var path = Path.Combine(Path.GetTempPath(), "revit-model-" + Guid.NewGuid().ToString("N") + ".xml");
            new XElement("Model", new XAttribute("version", "2019"), new XElement("Level", new XAttribute("id", 2), new XAttribute("name", "F1"),
                new XAttribute("elevation", 0)), elements).Save(path);
            return new Application("2019").OpenDocumentFile(path);
        }

        private static XElement Run(string kind, int id, string from, string to, string size = "diameter=100") =>
            XElement.Parse($"<{kind} id=\"{id}\" level=\"2\" from=\"{from}\" to=\"{to}\" {size.Replace("=", "=\"").Replace(" ", "\" ")}\"/>");

        private static T Change<T>(Document doc, Func<T> work)
        {
            using (var t = new Transaction(doc, "test"))
            {
                t.Start();
                var result = work();
                t.Commit();
                return result;
            }
        }

        private static Line LineOf(Element e) => (Line)((LocationCurve)e.Location).Curve;
        private static Connector End(MEPCurve run, int id) => run.ConnectorManager.Connectors.Cast<Connector>().Single(c => c.Id == id);

        [Test]
        public void ClashingRunsAreReportedOncePerPair()
        {
            var doc = Open(Run("Pipe", 10, "0,0,3000", "6000,0,3000"), Run("Pipe", 11, "3000,-2000,3000", "3000,2000,3000"),
                           Run("Pipe", 12, "0,5000,3000", "6000,5000,3000"));
            var runs = new[] { 10, 11, 12 }.Select(i => doc.GetElement(new ElementId(i))).ToList();
            var pairs = new PipeAvoid(doc).GetInterElementList(doc, runs);
            Assert.That(pairs.Select(p => p.Elem1.Id.IntegerValue + "-" + p.Elem2.Id.IntegerValue), Is.EqualTo(new[] { "10-11" }));
        }

        [Test]
        public void WhichRunGivesWayDependsOnTheirKinds()
        {
            var doc = Open(Run("Pipe", 10, "0,0,3000", "6000,0,3000"), Run("Pipe", 11, "3000,0,0", "3000,0,6000"),
                           Run("Pipe", 12, "0,1000,3000", "0,7000,3000"), Run("Duct", 13, "0,2000,3000", "6000,2000,3000", "width=400 height=200"));
            var avoid = new PipeAvoid(doc);
            Element E(int id) => doc.GetElement(new ElementId(id));
            Assert.That(avoid.IsConditionPipe(E(10), E(12)), Is.True, "pipe and level pipe");
            Assert.That(avoid.IsConditionPipe(E(10), E(11)), Is.False, "pipe and upright pipe");
            Assert.That(avoid.IsConditionPipe(E(13), E(10)), Is.True, "a duct gives way to anything");
            Assert.That(avoid.IsConditionPipe(E(10), E(13)), Is.False, "a pipe gives way only to conduit");
        }

        [Test]
        public void DoubleAvoidLiftsTheMiddleAndJoinsTheChainWithElbows()
        {
            var doc = Open(Run("Pipe", 10, "0,0,3000", "6000,0,3000"), Run("Pipe", 9, "-2000,0,3000", "0,0,3000"));
            var pipe = (MEPCurve)doc.GetElement(new ElementId(10));
            var before = (MEPCurve)doc.GetElement(new ElementId(9));
            Change(doc, () => { End(before, 1).ConnectTo(End(pipe, 0)); return 0; });

            var pieces = Change(doc, () => new PipeAvoid(doc).DoubleAvoidPipe(pipe, new XYZ(4000 * Mm, 0, 3000 * Mm), new XYZ(2000 * Mm, 0, 3000 * Mm),
                                                                               300, 0.3, AvoidDirectionEnum.Up));
            Assert.That(pieces.Count, Is.EqualTo(5));
            var middle = LineOf(pieces[2]);
            var lean = Math.Cos(0.3) * 300;
            Assert.That(new[] { middle.GetEndPoint(0).X, middle.GetEndPoint(1).X, middle.GetEndPoint(0).Z }.Select(v => v / Mm),
                        Is.EqualTo(new[] { 2000 + lean, 4000 - lean, 3300 }).Within(1e-6));
            Assert.That(LineOf(pieces[0]).GetEndPoint(1).X / Mm, Is.EqualTo(2000).Within(1e-6));
            Assert.That(LineOf(pieces[4]).GetEndPoint(1).X / Mm, Is.EqualTo(6000).Within(1e-6));
            // every joint of the chain is an elbow joined to both neighbours, and the run before is joined again
            for (int i = 0; i + 1 < pieces.Count; i++)
            {
                var shared = pieces[i].ConnectorManager.Connectors.Cast<Connector>()
                    .SelectMany(c => c.AllRefs.Cast<Connector>()).Select(c => c.Owner)
                    .Intersect(pieces[i + 1].ConnectorManager.Connectors.Cast<Connector>().SelectMany(c => c.AllRefs.Cast<Connector>()).Select(c => c.Owner));
                Assert.That(shared.Count(), Is.EqualTo(1), "joint " + i);
            }
            Assert.That(End(before, 1).AllRefs.Cast<Connector>().Single().Owner.Id, Is.EqualTo(pipe.Id));
        }

        [Test]
        public void SingleAvoidLiftsTheRunBeyondTheClash()
        {
            var doc = Open(Run("Pipe", 10, "0,0,3000", "6000,0,3000"));
            var pipe = (MEPCurve)doc.GetElement(new ElementId(10));
            var pieces = Change(doc, () => new PipeAvoid(doc).SingleAvoidPipe(pipe, new XYZ(3000 * Mm, 0, 3000 * Mm), new XYZ(3000 * Mm, 0, 3300 * Mm),
                                                                               300, 0.3, AvoidDirectionEnum.Up));
            Assert.That(pieces.Count, Is.EqualTo(3));
            var start = LineOf(pieces[0]); var rise = LineOf(pieces[1]); var lifted = LineOf(pieces[2]);
            Assert.That(new[] { start.GetEndPoint(0).X, start.GetEndPoint(1).X, start.GetEndPoint(0).Z }.Select(v => v / Mm),
                        Is.EqualTo(new[] { 3000, 0, 3000 }).Within(1e-6));
            Assert.That(new[] { lifted.GetEndPoint(0).X, lifted.GetEndPoint(1).X, lifted.GetEndPoint(1).Z }.Select(v => v / Mm),
                        Is.EqualTo(new[] { 3000 + Math.Cos(0.3) * 300, 6000, 3300 }).Within(1e-6));
            Assert.That(rise.GetEndPoint(1).DistanceTo(start.GetEndPoint(0)), Is.LessThan(1e-9));
            Assert.That(new FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_PipeFitting).GetElementCount(), Is.EqualTo(2));
        }

        [Test]
        public void DoubleAvoidThatCannotLeanLeavesTheRunAsItWas()
        {
            var doc = Open(Run("Pipe", 10, "0,0,3000", "6000,0,3000"), Run("Pipe", 9, "-2000,0,3000", "0,0,3000"));
            var pipe = (MEPCurve)doc.GetElement(new ElementId(10));
            var before = (MEPCurve)doc.GetElement(new ElementId(9));
            Change(doc, () => { End(before, 1).ConnectTo(End(pipe, 0)); return 0; });

            // the clashes are 400 apart, too close for a lean of cos(0.3) x 300 at each end
            var pieces = Change(doc, () => new PipeAvoid(doc).DoubleAvoidPipe(pipe, new XYZ(2400 * Mm, 0, 3000 * Mm), new XYZ(2000 * Mm, 0, 3000 * Mm),
                                                                               300, 0.3, AvoidDirectionEnum.Up));
            Assert.That(pieces, Is.Empty);
            Assert.That(new FilteredElementCollector(doc).OfClass(typeof(MEPCurve)).GetElementCount(), Is.EqualTo(2));
            Assert.That(End(before, 1).AllRefs.Cast<Connector>().Single().Owner.Id, Is.EqualTo(pipe.Id));
        }
    }
}
