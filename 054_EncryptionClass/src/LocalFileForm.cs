using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace EncryptionClass
{
    /// <summary>
    /// 本地族文件: lists the family files picked on disk (by name), each with a box to tick, so that the user
    /// chooses which of them to encrypt or decrypt; 确定 closes with OK. Column 0 is the box, column 1 the name,
    /// as EncryptionForm reads them. Written from its caller; the first commit lacks the form.
    /// </summary>
    public class LocalFileForm : Form
    {
        /// <summary>the names of the picked files (without extension)</summary>
        public List<string> nameList = new List<string>();

        private readonly DataGridView dataGridView1 = new DataGridView();
        private readonly Button btnOk = new Button();
        private readonly Button btnCancel = new Button();

        public LocalFileForm()
        {
            Text = "本地族文件";
            Name = "LocalFileForm";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 300);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;

            dataGridView1.SetBounds(12, 12, 336, 236);
            dataGridView1.AllowUserToAddRows = false;
            dataGridView1.RowHeadersVisible = false;
            dataGridView1.Columns.Add(new DataGridViewCheckBoxColumn { HeaderText = "选择", Width = 50 });
            dataGridView1.Columns.Add(new DataGridViewTextBoxColumn { HeaderText = "族名称", ReadOnly = true, AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill });

            btnOk.Text = "确定";
            btnOk.SetBounds(178, 260, 80, 27);
            btnOk.DialogResult = DialogResult.OK;
            btnCancel.Text = "取消";
            btnCancel.SetBounds(268, 260, 80, 27);
            btnCancel.DialogResult = DialogResult.Cancel;
            Controls.AddRange(new Control[] { dataGridView1, btnOk, btnCancel });
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        /// <summary>the list of files, one row per name, each ticked to start with</summary>
        public DataGridView GetDataGridView() => dataGridView1;

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            dataGridView1.Rows.Clear();
            foreach (var name in nameList)
                dataGridView1.Rows.Add(true, name);
        }
    }
}
