using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using EncryptionClass;
using NUnit.Framework;

namespace CsTests
{
    /// <summary>
    /// 054 EncryptionLogin (族加密), run from its start on a model with one family: the family is encrypted with a
    /// password; decrypting it with another password is refused with the command's own message, and only the
    /// password it was encrypted with decrypts it. An empty password is refused before anything is done.
    /// </summary>
    [TestFixture]
    public class EncryptionLoginTests
    {
        private string modelFile;
        private Document doc;

        [SetUp]
        public void OpenModel()
        {
            modelFile = Path.Combine(Path.GetTempPath(), "encryption-" + Guid.NewGuid() + ".rvt");
            File.WriteAllText(modelFile,
                "<Model version=\"2019\"><Level id=\"2\" name=\"F1\" elevation=\"0\"/>" +
                "<Family id=\"3\" name=\"检修口\" category=\"OST_GenericModel\"><Symbol id=\"4\" name=\"600x600\"/></Family></Model>");
            doc = new Autodesk.Revit.ApplicationServices.Application("2019").OpenDocumentFile(modelFile);
        }

        [TearDown]
        public void CloseWindows()
        {
            foreach (var form in Application.OpenForms.OfType<EncryptionForm>().ToList()) form.Close();
            File.Delete(modelFile);
        }

        /// <summary>Runs the command as the host does; it leaves its window open.</summary>
        private EncryptionForm Start()
        {
            var message = "";
            var result = new EncryptionLogin().Execute(new ExternalCommandData(new UIApplication(doc.Application)), ref message, new ElementSet());
            Assert.That(result, Is.EqualTo(Result.Succeeded));
            return Application.OpenForms.OfType<EncryptionForm>().Single();
        }

        /// <summary>Types the password, chooses 加密 or 解密 and presses 执行; gives the messages it shows.</summary>
        private static List<string> Run(EncryptionForm form, string password, bool encrypt)
        {
            ((TextBox)form.Controls.Find("textBox1", true)[0]).Text = password;
            ((RadioButton)form.Controls.Find(encrypt ? "radioButton1" : "radioButton2", true)[0]).Checked = true;
            using (var boxes = new MessageBoxes())
            {
                ((Button)form.Controls.Find("bntOk", true)[0]).PerformClick();
                return boxes.Texts;
            }
        }

        [Test]
        public void WrongPasswordIsRefusedAndOnlyTheRightOneDecrypts()
        {
            var form = Start();
            Assert.That(Run(form, "secret", true), Is.EqualTo(new[] { "加密成功！" }));
            Assert.That(StoredPassword(), Is.Not.Empty.And.Not.EqualTo("secret"));

            Assert.That(Run(form, "wrong", false), Is.EqualTo(new[] { "部分族解密失败！" }));
            // starting the command again brings the same window back; it decrypts nothing either
            Assert.That(Start(), Is.SameAs(form));
            Assert.That(Run(form, "Secret", false), Is.EqualTo(new[] { "部分族解密失败！" }));

            Assert.That(Run(form, "secret", false), Is.EqualTo(new[] { "解密成功！" }));
        }

        [Test]
        public void EmptyPasswordIsRefusedBeforeAnything()
        {
            var form = Start();
            Assert.That(Run(form, "", true), Is.EqualTo(new[] { "密码不能为空！" }));
            Assert.That(StoredPassword(), Is.Empty);
        }

        /// <summary>What the family holds as its password, as the command reads it.</summary>
        private string StoredPassword()
        {
            var family = new FilteredElementCollector(doc).OfClass(typeof(Family)).First();
            var famDoc = doc.EditFamily((Family)family);
            var dimensionType = new FilteredElementCollector(famDoc).OfClass(typeof(DimensionType)).First();
            return PubClass.GetPropertyValue(dimensionType, "psd", famDoc);
        }

        /// <summary>Answers the message boxes shown meanwhile with OK and keeps their text (Mono's MessageBox is a
        /// form of class MessageBoxForm with its text in msgbox_text).</summary>
        private sealed class MessageBoxes : IDisposable
        {
            public readonly List<string> Texts = new List<string>();
            private readonly Timer timer = new Timer { Interval = 50 };

            public MessageBoxes()
            {
                timer.Tick += (s, e) =>
                {
                    foreach (var f in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm" && f.Visible).ToList())
                    {
                        Texts.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f));
                        f.DialogResult = DialogResult.OK;
                    }
                };
                timer.Start();
            }

            public void Dispose() => timer.Dispose();
        }
    }
}
