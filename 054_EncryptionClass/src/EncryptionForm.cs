/*
 * Lists the editable families of a Revit project in a checkable tree grouped by category, and
 * gathers the user's targets from tree checks, instances picked in Revit, or local .rfa files.
 * Each click only fills the public fields of the nested EncryptionEvent and raises its
 * ExternalEvent, so the family edits run later inside Execute in Revit's API context. InitData
 * must run before any button is used, because it creates the handler, the event and the tree.
 * Encryption stores a salted PBKDF2 hash of the password on the family's first DimensionType, adds
 * hidden "cx_" shared parameters, moves dimension labels onto them, and hides dimensions,
 * reference planes and extrusions in plan and section views. Decryption checks the hash, moves
 * labels back to the names without the prefix, and unhides those elements.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Windows.Forms;
using Autodesk.Revit;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;

namespace EncryptionClass
{
    public partial class EncryptionForm : Form
    {
        #region 窗体
        /// <summary>
        /// Only builds the controls; the Revit document and the event handler are supplied later by
        /// InitData.
        /// </summary>
        public EncryptionForm()
        {
            InitializeComponent();
        }
        #endregion
        #region 变量
        //打开文件对话框
        OpenFileDialog openFile;
        /// <summary>
        /// Created anew on each export click.
        /// </summary>
        FolderBrowserDialog folder;
        //构建列表
        List<Element> eleList;
        /// <summary>
        /// Project document set by InitData; ForeachNode2 collects families from it again for every
        /// checked node.
        /// </summary>
        Document doc;
        //事件操作
        ExternalEvent m_Event;
        /// <summary>
        /// One handler shared by every raise; each button overwrites its public fields before
        /// Raise, and Execute reads whatever values are there when Revit runs it.
        /// </summary>
        EncryptionEvent m_Handle;
        /// <summary>
        /// Rebuilt on each execute or export click and filled by ForeachNode2 with the Family
        /// behind each checked leaf node.
        /// </summary>
        List<Element> newList;
        #endregion
        #region 辅助方法
        /// <summary>
        /// 初始化数据
        /// </summary>
        /// <param name="doc"></param>
        public void InitData(Document doc)
        {
            this.doc = doc;
            // The handler must exist before ExternalEvent.Create wraps it; the form keeps both so
            // clicks can set fields and then raise.
            m_Handle = new EncryptionEvent();
            m_Event = ExternalEvent.Create(m_Handle);
            eleList = new List<Element>();
            // Clearing first keeps a second InitData call from duplicating category and family
            // nodes.
            treeView1.Nodes.Clear();
            // Maps a category name to its top-level node, so all families of one category share a
            // single root.
            Dictionary<string, TreeNode> dic = new Dictionary<string, TreeNode>();
            var familyList = new FilteredElementCollector(doc).OfClass(typeof(Family)).ToList();
            foreach (Family item in familyList)
            {
                // Families that are not editable are left out of the tree, since later steps open
                // each family with EditFamily.
                if (!item.IsEditable)
                {
                    continue;
                }
                string key = item.FamilyCategory.Name;
                var fname = item.Name;
                TreeNode tn = null;
                if (dic.ContainsKey(key))
                {
                    tn = dic[key];
                }
                else
                {
                    // The first family seen in a category creates that category's root node.
                    tn = treeView1.Nodes.Add(key);
                    dic.Add(key, tn);
                }
                // The leaf text is the family name; ForeachNode2 finds the family again by this
                // text together with its parent's text.
                TreeNode tnode = tn.Nodes.Add(fname);
                // The Tag keeps the element id as text, while ForeachNode2 matches by node text
                // instead.
                tnode.Tag = item.Id.ToString();

            }
            // Hooked only after the tree is filled, so adding nodes does not run the cascade
            // logic.
            treeView1.AfterCheck += treeView1_AfterCheck;
            // Checking every root cascades to its children through treeView1_AfterCheck, so the
            // tree starts fully selected.
            ForeachNode(treeView1.Nodes, true);

        }
        #endregion
        #region 选择方法
        /// <summary>
        /// 执行加密/解密
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void bntOk_Click(object sender, EventArgs e)
        {
            // Every Revit action except export requires a password, since encryption hashes it and
            // decryption verifies against it.
            if (string.IsNullOrEmpty(textBox1.Text))
            {
                MessageBox.Show("密码不能为空！", "提示");
                return;
            }
            // The event name is the string that Execute's switch dispatches on.
            if (radioButton1.Checked)//加密
            {
                m_Handle.eventName = "Encryption";
            }
            else//解密
            {
                m_Handle.eventName = "Decrypt";
            }
            newList = new List<Element>();
            ForeachNode2(treeView1.Nodes);
            if (newList.Count == 0)
            {
                // With nothing checked no event is raised, and no message is shown.
                return;
            }
            m_Handle.eleList = newList;
            // isLocal and isSelect both false send EncryptionFunc or DecryptFunc down the branch
            // that uses eleList.
            m_Handle.isLocal = false;
            m_Handle.isSelect = false;
            m_Handle.passWord = textBox1.Text;
            m_Event.Raise();
        }
        /// <summary>
        /// 本地文件调用
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void brnFile_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(textBox1.Text))
            {
                MessageBox.Show("密码不能为空！", "提示");
                return;
            }
            // Multiselect lets one click queue several .rfa files.
            openFile = new OpenFileDialog();
            openFile.Title = "选择族文件";
            //文件筛选器
            openFile.Filter = "Revit Family文件 (*.rfa)|*.rfa";
            //是否可以多选
            openFile.Multiselect = true;
            //对话框返回值
            if (openFile.ShowDialog() == DialogResult.OK)
            {
                //文件地址
                string[] filepath = openFile.FileNames;
                // Names without extension are what LocalFileForm shows; a name chosen there is
                // matched back to a full path further down.
                List<string> list = new List<string>();
                foreach (var item in openFile.SafeFileNames)
                {
                    var name = Path.GetFileNameWithoutExtension(item);
                    list.Add(name);
                }
                LocalFileForm form = new LocalFileForm();
                form.nameList = list;
                // Modal; only OK continues, and the grid it filled is then read row by row.
                var result = form.ShowDialog();
                if (result == DialogResult.OK)
                {
                    // Paths left queued by an earlier run are dropped before new ones are added.
                    m_Handle.localPaths.Clear();
                    foreach (DataGridViewRow item in form.GetDataGridView().Rows)
                    {
                        // Column 0 holds the checkbox and column 1 the file name; rows whose
                        // checkbox is not a DataGridViewCheckBoxCell or is unchecked are skipped.
                        var cell = item.Cells[0] as DataGridViewCheckBoxCell;
                        if (cell != null && Convert.ToBoolean(cell.Value))
                        {
                            string name = item.Cells[1].Value.ToString();
                            foreach (var path in filepath)
                            {
                                // Matching is by substring, so the name "Door" is found in both
                                // "...\Door.rfa" and "...\Door2.rfa" and both paths get queued.
                                if (path.Contains(name))
                                {
                                    m_Handle.passWord = textBox1.Text;
                                    m_Handle.isSelect = false;
                                    m_Handle.isLocal = true;
                                    m_Handle.localPaths.Add(path);
                                    if (radioButton1.Checked)//加密
                                    {
                                        m_Handle.eventName = "Encryption";
                                    }
                                    else//解密
                                    {
                                        m_Handle.eventName = "Decrypt";
                                    }
                                    // Execute takes paths from the front of localPaths and calls
                                    // itself while any remain, so one run works through the whole
                                    // queue.
                                    m_Event.Raise();
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// 框选图元
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnSelect_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(textBox1.Text))
            {
                MessageBox.Show("密码不能为空！", "提示");
                return;
            }
            if (radioButton1.Checked)//加密
            {
                m_Handle.eventName = "Encryption";
            }
            else//解密
            {
                m_Handle.eventName = "Decrypt";
            }
            // The handler is given a reference to this form on this path only.
            m_Handle.form = this;
            m_Handle.passWord = textBox1.Text;
            m_Handle.isLocal = false;
            // isSelect makes EncryptionFunc or DecryptFunc prompt the user to pick family
            // instances in Revit instead of using the tree.
            m_Handle.isSelect = true;
            m_Event.Raise();
        }

        #endregion
        #region treeview方法
        /// <summary>
        /// Only root nodes are set here; treeView1_AfterCheck carries the state down to each family
        /// node.
        /// </summary>
        private void btnAll_Click(object sender, EventArgs e)
        {
            ForeachNode(treeView1.Nodes, true);
        }

        private void btnNotAll_Click(object sender, EventArgs e)
        {
            ForeachNode(treeView1.Nodes, false);
        }
        /// <summary>
        /// 遍历节点
        /// </summary>
        /// <param name="nodes"></param>
        /// <param name="isshow"></param>
        private void ForeachNode(TreeNodeCollection nodes, bool isshow)
        {
            // Touches only the nodes of the collection passed in, not their children.
            foreach (TreeNode node in nodes)
            {
                node.Checked = isshow;
            }
        }
        /// <summary>
        /// 遍历ID
        /// </summary>
        /// <param name="nodes"></param>
        private void ForeachNode2(TreeNodeCollection nodes)
        {
            foreach (TreeNode node in nodes)
            {

                // Children are visited before their own node is tested, so all checked leaves
                // anywhere in the tree are reached.
                if (node.Nodes.Count > 0)
                {
                    ForeachNode2(node.Nodes);
                }
                // Every family in the document is collected again for each checked node.
                if (node.Checked)
                {
                    var familyList = new FilteredElementCollector(doc).OfClass(typeof(Family)).ToList();
                    foreach (Family item in familyList)
                    {
                        // Root nodes have no parent, so checked category nodes add nothing; a leaf
                        // matches when both its text and its parent's text equal the family's name
                        // and category name.
                        if (node.Parent != null && node.Text == item.Name && node.Parent.Text == item.FamilyCategory.Name)
                        {
                            newList.Add(item);
                        }
                    }

                }

            }
        }
        /// <summary>
        /// 族导出
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnExport_Click(object sender, EventArgs e)
        {
            // Export runs straight from the click, not through the external event.
            folder = new FolderBrowserDialog();
            folder.Description = "选择导出文件夹";
            if (folder.ShowDialog() == DialogResult.OK)
            {
                string savepath = folder.SelectedPath;
                newList = new List<Element>();
                ForeachNode2(treeView1.Nodes);
                foreach (Family item in newList)
                {
                    Family family = item as Family;
                    // Families that are not editable are skipped before EditFamily is called.
                    if (!family.IsEditable)
                    {
                        continue;
                    }
                    try
                    {
                        // EditFamily opens the family as a separate family document that is saved
                        // and closed below.
                        Document famDocument = family.Document.EditFamily(family);
                        if (famDocument != null)
                        {
                            // The file name is the family name; an existing file at that path is
                            // deleted first so SaveAs can write it.
                            string path = savepath + "//" + item.Name + ".rfa";
                            if (File.Exists(path))
                            {
                                File.Delete(path);
                            }
                            famDocument.SaveAs(path);
                            // Closed without saving again, as SaveAs has already written the file.
                            famDocument.Close(false);
                        }
                    }
                    catch (Exception)
                    {
                        // A failure ends the export at that family, and the success message is not
                        // shown.
                        throw;
                    }
                }
                // Shown whenever the folder dialog returned OK, even if no family was checked.
                MessageBox.Show("导出族文件成功！", "提示");
            }
        }

        /// <summary>
        /// Set while the handler changes nodes itself, so that AfterCheck events caused by those
        /// changes return at once. Example: with leaves A and B checked under root R, unchecking A
        /// makes UpdateParentNodes set R unchecked while this flag is true, so R's handler returns
        /// and B stays checked.
        /// </summary>
        bool isCheck = false;
        #region 节点选中事件
        private void treeView1_AfterCheck(object sender, TreeViewEventArgs e)
        {
            if (isCheck) return;
            isCheck = true;
            if (e.Node.Checked)
            {
                foreach (TreeNode item in e.Node.Nodes)
                {
                    // Cleared before each child is set, so that child's own handler runs, cascades
                    // into its subtree and updates its parents.
                    isCheck = false;
                    item.Checked = true;
                }

            }
            else
            {
                foreach (TreeNode item in e.Node.Nodes)
                {
                    isCheck = false;
                    item.Checked = false;
                }
            }
            // A root has no parent to update, so only the flag is cleared.
            if (e.Node.Parent == null)
            {
                isCheck = false;
            }
            else
            {
                UpdateParentNodes(e.Node);
                isCheck = false;
            }
        }
        /// <summary>
        /// 节点是否全选中
        /// </summary>
        /// <param name="node"></param>
        private void UpdateParentNodes(TreeNode node)
        {
            // Blocks the AfterCheck that each parent change below raises, so changing a parent
            // does not push its state back down to its children.
            isCheck = true;
            int count = 0;
            // Reaching a root ends the recursion and releases the flag.
            if (node.Parent == null)
            {
                isCheck = false;
            }
            else
            {
                foreach (TreeNode treeNode in node.Parent.Nodes)
                {
                    if (treeNode.Checked)
                    {
                        count++;
                    }
                }
                // A parent is checked only when all of its children are checked; otherwise it is
                // unchecked, and the same rule is applied again one level up.
                if (count == node.Parent.Nodes.Count)
                {
                    node.Parent.Checked = true;
                    UpdateParentNodes(node.Parent);
                }
                else
                {
                    node.Parent.Checked = false;
                    UpdateParentNodes(node.Parent);
                }
            }
        }

        #endregion


        #endregion
        #region Event
        /// <summary>
        /// 事件
        /// </summary>
        public class EncryptionEvent : IExternalEventHandler
        {
            /// <summary>
            /// Either "Encryption" or "Decrypt"; any other value makes Execute do nothing besides
            /// opening a queued local file.
            /// </summary>
            public string eventName;
            public bool isSelect = false;
            /// <summary>
            /// Also changed inside Execute and the encrypt/decrypt methods: cleared after a local
            /// file is finished and set again while paths remain.
            /// </summary>
            public bool isLocal = false;
            /// <summary>
            /// Family document opened from savePath; the encrypt/decrypt methods close it, saving
            /// when the step succeeds.
            /// </summary>
            public Document localDocument;
            public List<Element> eleList;
            public Document m_doc;
            public UIApplication m_app;
            public EncryptionForm form = null;
            /// <summary>
            /// The plain text from the form; only its salted hash is written into a family.
            /// </summary>
            public string passWord = "";
            /// <summary>
            /// Holds the path currently being processed; if the queue is empty when Execute runs
            /// with isLocal, the previous path is opened again.
            /// </summary>
            public string savePath = "";
            /// <summary>
            /// A FIFO queue of .rfa paths filled by the form and drained one path per Execute call.
            /// </summary>
            public List<string> localPaths = new List<string>();
            /// <summary>
            /// Set by DecrypFamily when a password does not match; DecryptFunc clears it once per
            /// run, so one failing family anywhere gives the partial-failure message.
            /// </summary>
            public bool isWarrior = false;
            /// <summary>
            /// Set by EncryptionFamily when a family already has a dimension whose name contains
            /// "cx_".
            /// </summary>
            public bool isEncryption = false;
            public void Execute(UIApplication app)
            {
                m_app = app;
                // Each run works against the active document at the moment Revit executes the
                // event.
                m_doc = app.ActiveUIDocument.Document;
                if (isLocal)
                {
                    if (localPaths.Count > 0)
                    {
                        // Dequeues the first path; the rest stay queued for the recursive call at
                        // the end.
                        savePath = localPaths[0];
                        localPaths.RemoveAt(0);
                    }
                    // The open is wrapped in a transaction on the project document.
                    Transaction trans = new Transaction(m_doc, "载入族");
                    trans.Start();
                    localDocument = null;
                    localDocument = m_app.Application.OpenDocumentFile(savePath);
                    trans.Commit();

                }
                #region 功能实现
                switch (eventName)
                {

                    case "Encryption":
                        EncryptionFunc();
                        break;
                    case "Decrypt":
                        DecryptFunc();
                        break;
                    default:
                        break;
                }
                #endregion
                // With three queued paths this makes three nested Execute calls, one file each;
                // isLocal is set again because finishing a local file clears it.
                if (localPaths.Count > 0)
                {
                    isLocal = true;
                    Execute(app);
                }

            }
            /// <summary>
            /// The name IExternalEventHandler asks for; here an empty string.
            /// </summary>
            public string GetName()
            {
                return "";
            }
            #region 方法
            /// <summary>
            /// 加密
            /// </summary>
            private void EncryptionFunc()
            {
                List<Element> elements = new List<Element>();
                if (isSelect)
                {
                    IList<Reference> references = null;
                    try
                    {
                        SelectFilter filter = new SelectFilter();
                        // SelectFilter only lets family instances be picked; cancelling the pick
                        // throws, which is caught below.
                        references = m_app.ActiveUIDocument.Selection.PickObjects(Autodesk.Revit.UI.Selection.ObjectType.Element, filter, "选择实例");
                    }
                    catch (Exception)
                    {
                        MessageBox.Show("选择实例构件！", "提示");
                        return;
                    }

                    foreach (Reference reference in references)
                    {
                        Element element = m_doc.GetElement(reference.ElementId);
                        elements.Add(element);
                    }
                }
                else
                {
                    if (isLocal)
                    {
                        // The family argument is null on purpose: with isLocal set,
                        // EncryptionFamily works on localDocument and never reads it.
                        Family muFamily = null;
                        EncryptionFamily(muFamily);
                        // An already encrypted file gets no changes, and this branch does not
                        // close localDocument.
                        if (isEncryption)
                        {
                            MessageBox.Show("文件已加密！", "提示");
                            return;
                        }
                        try
                        {
                            // Close(true) saves the local family file with its new parameters and
                            // hidden elements.
                            localDocument.Close(true);
                        }
                        catch (Exception)
                        {
                            throw;
                        }
                        isLocal = false;
                        MessageBox.Show("加密成功！", "提示");
                        return;
                    }
                    else
                    {
                        // Uses the Family list built from the tree checks.
                        elements = eleList;
                    }
                }
                foreach (Element item in elements)
                {
                    Family family = null;
                    if (isSelect)
                    {
                        // A picked instance is mapped to its family through its symbol, so the
                        // whole family is encrypted, not only that instance.
                        family = (item as FamilyInstance).Symbol.Family;
                        EncryptionFamily(family);
                    }
                    else
                    {
                        family = item as Family;
                        EncryptionFamily(family);
                    }
                   
                }
                if (isEncryption)
                {
                    MessageBox.Show("部分文件已加密！", "提示");
                }
                else
                {
                    MessageBox.Show("加密成功！", "提示");
                }

            }
            private void EncryptionFamily(Family family)
            {
                
                // Reset on each call, so the flag describes only the family handled in this call.
                isEncryption = false;
                Document famDoc = null;
              
                   
                    // A local file is already open as a family document; a project family is
                    // opened with EditFamily.
                    if (isLocal)
                    {
                        famDoc = localDocument;
                    }
                    else
                    {
                        famDoc = m_doc.EditFamily(family);
                    }

                
                var parameters = PubClass.GetParasDic(famDoc);
                Transaction transaction = new Transaction(famDoc, "添加属性");
                // The first DimensionType of the family carries the password property written
                // below and read back by DecrypFamily.
                var ele = new FilteredElementCollector(famDoc).OfClass(typeof(DimensionType)).ToList();
                var element = ele[0];
                var dimensions = PubClass.GetDimensions(famDoc);

                // Any dimension whose name contains "cx_" counts as a mark of earlier encryption,
                // and the method returns before any transaction starts.
                foreach (Dimension item in dimensions)
                {
                    if(item.Name.Contains("cx_"))
                    {
                        isEncryption = true;
                        return;
                    }
                }

                // Revit allows only one open transaction per document, so the property is written
                // and committed before AddDefinitionGroup opens its own.
                transaction.Start();
                var entity = PubClass.NewSchemaBuilder(famDoc);

                PubClass.AddProperty(element, entity);
                // The stored value has the form base64(salt):base64(hash) made by HashPassword,
                // never the password itself.
                PubClass.SetPropertyValue(element, "psd", HashPassword(passWord), famDoc);

                transaction.Commit();
                // Adds a hidden "cx_" shared parameter for each labelled dimension, so the lookups
                // below can find them.
                AddDefinitionGroup(famDoc, dimensions);
                var dic = PubClass.GetParameterElementDic(famDoc);
                //关联尺寸
                Transaction trans2 = new Transaction(famDoc, "关联族参数");
                trans2.Start();
                Dictionary<string, string> temp = new Dictionary<string, string>();
                foreach (Dimension item in dimensions)
                {
                    // Only dimensions that have the "值" parameter and a "标签" parameter pointing to
                    // a valid element are relabelled.
                    var pars = item.GetParameters("值");
                    if (pars != null && pars.Count > 0)
                    {
                        double spot = pars[0].AsDouble();
                        var pars2 = item.GetParameters("标签");
                        if (pars2 != null && pars2.Count > 0)
                        {
                            Element e = famDoc.GetElement(pars2[0].AsElementId());
                            if (e != null && e.IsValidObject)
                            {
                                string cx = "cx_" + e.Name;
                                // The label's family parameter is unlocked before the dimension's
                                // label is moved away from it.
                                famDoc.FamilyManager.SetParameterLocked(famDoc.FamilyManager.get_Parameter(e.Name), false);
                                // If the matching "cx_" parameter exists, the dimension is
                                // relabelled to it; a label "Width" becomes "cx_Width".
                                if (dic.ContainsKey(cx))
                                {
                                    pars2[0].Set(dic[cx]);
                                    if (!temp.ContainsKey("cx_" + e.Name))
                                    {
                                        temp.Add("cx_" + e.Name, e.Name);
                                    }

                                }
                               
                                // Where the first lookup has an entry under the label name, it is
                                // associated with the "cx_" family parameter.
                                if (parameters.ContainsKey(e.Name))
                                    famDoc.FamilyManager.AssociateElementParameterToFamilyParameter(parameters[e.Name], famDoc.FamilyManager.get_Parameter(cx));

                            }
                        }
                    }
                }
                trans2.Commit();
                // Runs after trans2 commits, because SetElementHide starts and commits its own
                // transaction for each view.
                SetElementHide(famDoc, true);  
                // A family opened from a local file is saved by EncryptionFunc and not loaded into
                // the project.
                if (!isLocal)
                {
                    famDoc.LoadFamily(m_doc, new FamilyLoadOptionsClass());
                }
                Transaction trans3 = new Transaction(m_doc, "关联族参数");
                trans3.Start();
                foreach (var item in temp)
                {
                }
                trans3.Commit();
               
              
           }
            /// <summary>
            /// 解密
            /// </summary>
            private void DecryptFunc()
            {
                // Cleared once here so any failing family in this run is reported in the message
                // at the end.
                isWarrior = false;
                List<Element> elements = new List<Element>();

                if (isSelect)
                {
                    IList<Reference> references = null;
                    try
                    {
                        SelectFilter filter = new SelectFilter();
                        references = m_app.ActiveUIDocument.Selection.PickObjects(Autodesk.Revit.UI.Selection.ObjectType.Element, filter, "选择实例");
                    }
                    catch (Exception)
                    {

                        MessageBox.Show("选择实例构件！", "提示");
                        return;
                    }

                    foreach (Reference reference in references)
                    {
                        Element element = m_doc.GetElement(reference.ElementId);
                        elements.Add(element);
                    }
                }
                else
                {
                    if (isLocal)
                    {
                        Family muFamily = null;
                        // Null as in EncryptionFunc; with isLocal set, DecrypFamily uses
                        // localDocument.
                        DecrypFamily(muFamily);
                        if (isWarrior)
                        {
                            // On a wrong password the local file is closed without saving, so it
                            // stays encrypted.
                            localDocument.Close(false);
                            isLocal = false;
                            MessageBox.Show("解密失败！", "提示");
                            return;
                        }
                        try
                        {
                            // Saving writes the restored labels and visibility back to the .rfa
                            // file.
                            localDocument.Close(true);
                        }
                        catch (Exception)
                        {
                            throw;
                        }
                        isLocal = false;
                        MessageBox.Show("解密成功！", "提示");
                        return;
                    }
                    else
                    {
                        elements = eleList;
                    }
                    
                    
                }
                foreach (Element item in elements)
                {
                    Family family = null;
                    if (isSelect)
                    {
                        // Instances map to their family through the symbol, as in EncryptionFunc.
                        family = (item as FamilyInstance).Symbol.Family;
                        DecrypFamily(family);
                    }
                    else
                    {
                        family = item as Family;
                        DecrypFamily(family);
                    }

                }
                if (isWarrior)
                {
                    MessageBox.Show("部分族解密失败！", "提示");
                }
                else
                {
                    MessageBox.Show("解密成功！", "提示");
                }

            }
            private void DecrypFamily(Family family)
            {
                
                Document famDoc = null;
                    if (isLocal)
                    {
                        famDoc = localDocument;
                    }
                    else
                    {
                        famDoc = m_doc.EditFamily(family);
                    }

                
                var parameters = PubClass.GetParasDic(famDoc);
                var ele = new FilteredElementCollector(famDoc).OfClass(typeof(DimensionType)).ToList();
               
                // The stored "psd" value from the first DimensionType is checked before anything
                // changes; on a mismatch the family is left as it is.
                if (!VerifyPassword(Convert.ToString(PubClass.GetPropertyValue(ele[0], "psd", famDoc)), passWord))
                {
                    isWarrior = true;
                    return;
                }


                var dimensions = PubClass.GetDimensions(famDoc);
                var dic = PubClass.GetParameterElementDic(famDoc);
                //关联尺寸
                Transaction trans2 = new Transaction(famDoc, "关联族参数");
                trans2.Start();
                List<string> temp = new List<string>();
                foreach (Dimension item in dimensions)
                {
                    var pars2 = item.GetParameters("标签");
                    if (pars2 != null && pars2.Count > 0)
                    {
                        Element e = famDoc.GetElement(pars2[0].AsElementId());
                        if (e != null && e.IsValidObject)
                        {
                            string name = e.Name;
                            // Strips the prefix, so a label "cx_Width" leads back to the "Width"
                            // parameter.
                            if (name.Contains("cx_")) name = name.Replace("cx_", "");
                            if (dic.ContainsKey(name))
                            {
                                // The dimension is relabelled to the original parameter when the
                                // lookup has it.
                                pars2[0].Set(dic[name]);
                                temp.Add(name);

                            }
                            if (parameters.ContainsKey(name))
                                famDoc.FamilyManager.AssociateElementParameterToFamilyParameter(parameters[name], famDoc.FamilyManager.get_Parameter(name));
                        }
                    }
                }
                trans2.Commit();
                SetElementHide(famDoc, false);
                // Unlike encryption, the decrypted family is loaded into the project even when it
                // came from a local file.
                famDoc.LoadFamily(m_doc, new FamilyLoadOptionsClass());
                Transaction trans3 = new Transaction(m_doc, "关联族参数");
                trans3.Start();
                foreach (var item in temp)
                {
                }
                trans3.Commit();
              
               

            }
            private static string HashPassword(string password)
            {
                // A fresh 16-byte random salt each call, so hashing the same password twice gives
                // different stored strings.
                byte[] salt = new byte[16];
                using (var rng = new RNGCryptoServiceProvider())
                {
                    rng.GetBytes(salt);
                }
                // PBKDF2 through Rfc2898DeriveBytes with 10000 iterations; VerifyPassword must use
                // the same count.
                using (var kdf = new Rfc2898DeriveBytes(password, salt, 10000))
                {
                    // A 16-byte salt gives 24 base64 characters and the 32-byte key gives 44, so
                    // the stored string is 69 characters with the colon.
                    return Convert.ToBase64String(salt) + ":" + Convert.ToBase64String(kdf.GetBytes(32));
                }
            }
            private static bool VerifyPassword(string stored, string password)
            {
                // A family with no stored value fails verification.
                if (stored == null)
                {
                    return false;
                }
                // index > 0 requires a non-empty salt part before the colon.
                int index = stored.IndexOf(':');
                if (index > 0)
                {
                    try
                    {
                        byte[] salt = Convert.FromBase64String(stored.Substring(0, index));
                        byte[] expected = Convert.FromBase64String(stored.Substring(index + 1));
                        // Rfc2898DeriveBytes needs a salt of at least 8 bytes; other values fall
                        // through to the plain comparison at the end.
                        if (salt.Length >= 8 && expected.Length > 0)
                        {
                            using (var kdf = new Rfc2898DeriveBytes(password, salt, 10000))
                            {
                                // The key is derived to the stored length, so hashes of any length
                                // compare.
                                byte[] actual = kdf.GetBytes(expected.Length);
                                int diff = 0;
                                // OR-ing the XOR of every byte pair checks all bytes without
                                // stopping early; diff stays 0 only if every byte matches.
                                for (int i = 0; i < expected.Length; i++)
                                {
                                    diff |= expected[i] ^ actual[i];
                                }
                                return diff == 0;
                            }
                        }
                    }
                    catch (FormatException)
                    {
                    }
                }
                // Values that are not in the salt:hash form, or not valid base64, are compared
                // with the password as plain strings.
                return stored == password;
            }
            /// <summary>
            /// 创建共享参数
            /// </summary>
            /// <param name="doc"></param>
            /// <param name="dimensions"></param>
            public void AddDefinitionGroup(Document doc, List<Dimension> dimensions)
            {
                Transaction trans = new Transaction(doc, "asdadsa");
                try
                {
                    trans.Start();
                    Autodesk.Revit.ApplicationServices.Application app = doc.Application;
                    // Uses the shared parameter file currently set in Revit; the "cx_" definitions
                    // are written into it.
                    DefinitionFile newFile = app.OpenSharedParameterFile();
                    CategorySet catSet = app.Create.NewCategorySet();
                    catSet.Insert(doc.Settings.Categories.get_Item(BuiltInCategory.OST_StructConnections));
                    app.Create.NewInstanceBinding(catSet);
                    string groupName = "其他";
                    // The "其他" group is reused when the file already has it, otherwise created.
                    DefinitionGroup group = newFile.Groups.get_Item(groupName) == null ? newFile.Groups.Create(groupName) : newFile.Groups.get_Item(groupName);
                    foreach (Dimension item in dimensions)
                    {
                        //获取标签文字
                        if (item.Name.Contains("cx_")) continue;
                        var list = item.GetParameters("标签");
                        if (list != null && list.Count > 0)
                        {
                            var refer = doc.GetElement(list[0].AsElementId());
                            if (refer != null && refer.IsValidObject)
                            {
                                // A Length parameter named after the label with a "cx_" prefix,
                                // hidden and not user-modifiable.
                                ExternalDefinitionCreationOptions exOption = new ExternalDefinitionCreationOptions("cx_" + refer.Name, ParameterType.Length);
                               
                                exOption.Visible = false;
                                exOption.UserModifiable = false;
                                Definition eDefinition = null;
                                try
                                {
                                    // When a definition of that name already exists, Create throws
                                    // and the existing one is looked up by name.
                                    eDefinition = group.Definitions.Create(exOption);
                                }
                                catch (Exception)
                                {
                                    eDefinition = group.Definitions[exOption.Name];
                                }

                                if (eDefinition != null && eDefinition is ExternalDefinition)
                                {
                                    ExternalDefinition eExDefinition = eDefinition as ExternalDefinition;
                                    FamilyParameterSet parset = doc.FamilyManager.Parameters;
                                    bool isTrue = false;
                                    // The family gets the parameter only if it has none with that
                                    // name yet, so running twice adds no duplicates.
                                    foreach (FamilyParameter eitem in parset)
                                    {
                                        if (eitem.Definition.Name == eExDefinition.Name)
                                        {
                                            isTrue = true;
                                            break;
                                        }
                                    }
                                    if (!isTrue)
                                    {
                                        // Added as a type parameter, since the last argument is
                                        // false.
                                        doc.FamilyManager.AddParameter(eExDefinition, BuiltInParameterGroup.INVALID, false);
                                    }

                                }

                            }

                        }

                    }
                    trans.Commit();
                }
                catch (Exception)
                {

                    // A rethrow here leaves EncryptionFamily, which has no catch of its own, after
                    // the password property has already been committed.
                    trans.RollBack();
                    // 只在有带标签的尺寸（要建隐藏参数）时中止加密
                    if (dimensions.Exists(d => !d.Name.Contains("cx_") && d.GetParameters("标签")?.Count > 0
                        && doc.GetElement(d.GetParameters("标签")[0].AsElementId()) != null)) throw;
                }
            }
            /// <summary>
            /// 隐藏图元
            /// </summary>
            /// <param name="doc"></param>
            /// <param name="isHide"></param>
            public void SetElementHide(Document doc, bool isHide)
            {
                List<ElementId> ids = new List<ElementId>();
                var dim = new FilteredElementCollector(doc).OfClass(typeof(Dimension)).WhereElementIsNotElementType().ToElementIds().ToList();
                foreach (ElementId id in dim)
                {
                    Element e = doc.GetElement(id);
                    // Only dimensions owned by a view are collected.
                    if (e.OwnerViewId != null && e.OwnerViewId.IntegerValue > 0)
                    {
                        ids.Add(id);
                    }
                }
                // All reference planes and extrusions in the family are hidden or shown along with
                // the dimensions.
                ids.AddRange(new FilteredElementCollector(doc).OfClass(typeof(ReferencePlane)).WhereElementIsNotElementType().ToElementIds().ToList());
                ids.AddRange(new FilteredElementCollector(doc).OfClass(typeof(Extrusion)).WhereElementIsNotElementType().ToElementIds().ToList());
                // Plan and section views are the only views whose visibility is changed.
                var mus = new FilteredElementCollector(doc).OfClass(typeof(ViewPlan)).WhereElementIsNotElementType().ToElementIds().ToList();
                mus.AddRange(new FilteredElementCollector(doc).OfClass(typeof(ViewSection)).WhereElementIsNotElementType().ToElementIds().ToList());
                // One Transaction object is started and committed once per view, so each view's
                // change is committed on its own.
                Transaction trans = new Transaction(doc, "asas");
                foreach (ElementId item in mus)
                {
                    var view = doc.GetElement(item) as Autodesk.Revit.DB.View;
                    trans.Start();
                    if (isHide)
                    {

                        view.HideElements(ids);
                    }
                    else
                    {
                        view.UnhideElements(ids);
                    }
                    trans.Commit();
                }

            }

            #endregion
        }
        /// <summary>
        /// Restricts PickObjects to family instances, because the encrypt/decrypt methods read each
        /// picked element's symbol and family.
        /// </summary>
        public class SelectFilter : ISelectionFilter
        {
            public bool AllowElement(Element elem)
            {
                if (elem is FamilyInstance)
                {
                    return true;
                }
                return false;

            }

            /// <summary>
            /// Returns false for every reference; the pick asks for ObjectType.Element, so
            /// AllowElement decides what can be picked.
            /// </summary>
            public bool AllowReference(Reference reference, XYZ position)
            {
                return false;
            }
        }
        #endregion
    }
}
