using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlServerCe;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using NUnit.Framework;
using SqlDbOperating;

namespace CsTests.SqlDbOperatingTests
{
    /// <summary>
    /// 022 SqlDbOperating, the add-in's database operations, on a project database that the test makes (SQL Server
    /// Compact through its stand-in) and a model in the Revit stand-in: naming and reading back a component item,
    /// removing a room with what it made, and the one project database that it shares with the CAD library (078 Func).
    /// </summary>
    [TestFixture]
    public class SqlDbOperatingTests
    {
        private string _folder;
        private SqlDB.DbClass _db;

        [SetUp]
        public void CreateProjectDatabase()
        {
            _folder = Path.Combine(Path.GetTempPath(), "sqldbop-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_folder);
            var file = Path.Combine(_folder, "MainDB.sdf");
            using (var engine = new SqlCeEngine("Data Source=" + file)) engine.CreateDatabase();
            _db = new SqlDB.DbClass();
            _db.DbLogin(file, "");
            Exec("create table Pub_cpt_item (ClassId int, ID int, ItemName nvarchar(50), Description nvarchar(50), ParentItemID int, OrderId int, RevitId int)");
            Exec("create table Pub_cpt_item_property (ParentItemID int, ID int, Name nvarchar(50), value nvarchar(50), Flag int)");
            // the add-in's start (069 Init, 058 FormulaClass) hands the database over like this
            SqlPublicModule.g_db = _db;
        }

        [TearDown]
        public void RemoveProjectDatabase()
        {
            SqlPublicModule.g_db = null;
            _db.Dispose();
            Directory.Delete(_folder, true);
        }

        private void Exec(string sql) => Assert.That(_db.ExecSQLPara(sql, true, ""), Is.True, sql);

        private int Count(string sql)
        {
            DataSet ds = null;
            Assert.That(_db.QueryInterfacePara(sql, ref ds, ""), Is.True, sql);
            return Convert.ToInt32(ds.Tables[0].Rows[0][0]);
        }

        [Test]
        public void NewItemsGetTheNextNumberOfTheirPrefix()
        {
            Exec("insert into Pub_cpt_item values (3, 4, 'Room7', 'x', 0, 0, 0)");
            Exec("insert into Pub_cpt_item values (3, 5, 'RoomA', 'x', 0, 0, 0)");

            int id = DBOperationClass.Insertpub_cpt_item(3, "Room", true, "卧室");
            Assert.That(id, Is.EqualTo(6));
            Assert.That(DBOperationClass.Getpub_cpt_item(id), Is.EqualTo(new[] { "6", "Room8", "卧室" }));

            // without the suffix the prefix is the name, and the id still follows the table
            int plain = DBOperationClass.Insertpub_cpt_item(3, "Hall", false);
            Assert.That(DBOperationClass.Getpub_cpt_item(plain), Is.EqualTo(new[] { "7", "Hall", "无描述" }));
            Assert.That(DBOperationClass.Getpub_cpt_item(99), Is.Null);
        }

        [Test]
        public void RemovingARoomRemovesWhatItMadeInTheModelAndTheDatabase()
        {
            var path = Path.Combine(_folder, "model.xml");
            new XElement("Model", new XAttribute("version", "2019"),
                new XElement("Level", new XAttribute("id", 2), new XAttribute("name", "F1"), new XAttribute("elevation", 0)),
                new XElement("FloorType", new XAttribute("id", 7), new XAttribute("name", "120"), new XAttribute("thickness", 120)),
                new XElement("Floor", new XAttribute("id", 8), new XAttribute("type", 7), new XAttribute("level", 2), new XAttribute("offset", 0),
                    new XElement("Line", new XAttribute("from", "0,0,0"), new XAttribute("to", "3000,0,0")),
                    new XElement("Line", new XAttribute("from", "3000,0,0"), new XAttribute("to", "3000,3000,0")),
                    new XElement("Line", new XAttribute("from", "3000,3000,0"), new XAttribute("to", "0,3000,0")),
                    new XElement("Line", new XAttribute("from", "0,3000,0"), new XAttribute("to", "0,0,0")))).Save(path);
            var doc = new Application("2019").OpenDocumentFile(path);

            // room item 20 made floor 8 (an element and an item of its own); a missing element 88 is skipped
            Exec("insert into Pub_cpt_item values (1, 20, 'Room1', '', 0, 0, 0)");
            Exec("insert into Pub_cpt_item values (1, 8, 'Floor1', '', 20, 0, 8)");
            DBOperationClass.InsertPub_cpt_item_property(20, "floors", "8");
            DBOperationClass.InsertPub_cpt_item_property(20, "floors", "88");
            DBOperationClass.InsertPub_cpt_item_property(8, "thickness", "120");

            using (var t = new Transaction(doc, "删除房间"))
            {
                t.Start();
                DBOperationClass.DeleteRoom(doc, 20, true);
                t.Commit();
            }
            Assert.That(doc.GetElement(new ElementId(8)), Is.Null);
            Assert.That(Count("select count(*) from Pub_cpt_item"), Is.EqualTo(0));
            Assert.That(Count("select count(*) from Pub_cpt_item_property"), Is.EqualTo(0));
        }

        [Test]
        public void RemovingARoomWithoutItsRecordsKeepsThemButNotTheRoom()
        {
            var doc = new Application("2019").NewProjectDocument(UnitSystem.Metric);
            Exec("insert into Pub_cpt_item values (1, 20, 'Room1', '', 0, 0, 0)");
            Exec("insert into Pub_cpt_item values (1, 8, 'Floor1', '', 20, 0, 8)");
            DBOperationClass.InsertPub_cpt_item_property(20, "rm_walls", "8");
            using (var t = new Transaction(doc, "删除房间"))
            {
                t.Start();
                DBOperationClass.DeleteRoom(doc, 20);
                t.Commit();
            }
            Assert.That(Count("select count(*) from Pub_cpt_item where ID = 8"), Is.EqualTo(1));
            Assert.That(Count("select count(*) from Pub_cpt_item where ID = 20"), Is.EqualTo(0));
            Assert.That(Count("select count(*) from Pub_cpt_item_property"), Is.EqualTo(0));
        }

        [Test]
        public void TheAddInAndTheCadLibraryShareOneProjectDatabase()
        {
            // Func.Init (the CAD library's start) and SqlPublicModule.g_db name the same connection
            var other = new SqlDB.DbClass();
            new Func.Init().Init(other, _folder);
            Assert.That(SqlPublicModule.g_db, Is.SameAs(other));
            SqlPublicModule.g_db = _db;

            // the shared helpers read the database through it: the next id of a table, the program's own (negative) ids
            Exec("insert into Pub_cpt_item values (1, 41, 'A', '', 0, 0, 0)");
            Exec("insert into Pub_cpt_item values (1, -3, 'B', '', 0, 0, 0)");
            Assert.That(DBOperationClass.GetTableNextID("Pub_cpt_item"), Is.EqualTo(42));
            Assert.That(DBOperationClass.GetMinTableNextID("Pub_cpt_item"), Is.EqualTo(-4));
            Exec("delete from Pub_cpt_item where ID < 0");
            Assert.That(DBOperationClass.GetMinTableNextID("Pub_cpt_item"), Is.EqualTo(-1));
        }
    }
}
