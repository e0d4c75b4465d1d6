/*
 * A Windows Forms dialog that picks a SQL Server Express setup executable and an optional sa
 * password, then starts that installer with a fixed command line. On load it looks for an
 * installer beside the running assembly and builds the base arguments in strPar. Browsing,
 * drag-and-drop and password edits each update one of two flags, and CheckInput enables Install
 * only when both are true. Install appends password switches when a password was typed, starts the
 * setup process on bgWork and closes the form.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace EVBETIX_Reports_Preparation
{
    public class frmDefaultSqlInstall : Form
    {
        public frmDefaultSqlInstall()
        {
            Load += frmDefaultSqlInstall_Load;
            InitializeComponent();
        }

        private bool MouseIsDown = false;
        /// <summary>
        /// Starts true because both password boxes start empty, which counts as a match; kept as a
        /// boxed bool and combined in CheckInput.
        /// </summary>
        private object bolPassOk = true;
        /// <summary>
        /// Starts false so Install stays disabled until txtFile holds a recognized installer path.
        /// </summary>
        private object bolFileOk = false;
        /// <summary>
        /// Copied from txtFile when Install is clicked and read by bgWork_DoWork as the program to
        /// run.
        /// </summary>
        private string strFile = "";
        /// <summary>
        /// Built in the Load handler, optionally extended with password switches on Install, then
        /// passed as the process arguments.
        /// </summary>
        private string strPar = "";

        private IContainer components;
        internal GroupBox GroupBox1;
        internal GroupBox GroupBox2;
        internal Button btnInstall;
        internal Button btnClose;
        internal Label Label1;
        internal Button btnBrowse;
        internal TextBox txtFile;
        internal Label Label3;
        internal Label Label2;
        internal TextBox txtPass2;
        internal TextBox txtPass1;
        internal OpenFileDialog dlgOpenFile;
        internal TextBox TextBox1;
        internal BackgroundWorker bgWork;

        [DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmDefaultSqlInstall));
            GroupBox1 = new GroupBox();
            TextBox1 = new TextBox();
            GroupBox2 = new GroupBox();
            Label3 = new Label();
            Label2 = new Label();
            txtPass2 = new TextBox();
            txtPass1 = new TextBox();
            Label1 = new Label();
            btnBrowse = new Button();
            txtFile = new TextBox();
            btnInstall = new Button();
            btnClose = new Button();
            dlgOpenFile = new OpenFileDialog();
            bgWork = new BackgroundWorker();
            GroupBox1.SuspendLayout();
            GroupBox2.SuspendLayout();
            SuspendLayout();
            // 
            // GroupBox1
            // 
            GroupBox1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            GroupBox1.BackColor = Color.Transparent;
            GroupBox1.Controls.Add(TextBox1);
            GroupBox1.Location = new Point(12, 12);
            GroupBox1.Name = "GroupBox1";
            GroupBox1.Size = new Size(528, 228);
            GroupBox1.TabIndex = 0;
            GroupBox1.TabStop = false;
            GroupBox1.Text = "Information";
            // 
            // TextBox1
            // 
            TextBox1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            TextBox1.BackColor = SystemColors.ButtonFace;
            TextBox1.Location = new Point(6, 19);
            TextBox1.Multiline = true;
            TextBox1.Name = "TextBox1";
            TextBox1.ReadOnly = true;
            TextBox1.Size = new Size(513, 203);
            TextBox1.TabIndex = 0;
            TextBox1.TabStop = false;
            TextBox1.Text = resources.GetString("TextBox1.Text");
            // 
            // GroupBox2
            // 
            GroupBox2.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            GroupBox2.BackColor = Color.Transparent;
            GroupBox2.Controls.Add(Label3);
            GroupBox2.Controls.Add(Label2);
            GroupBox2.Controls.Add(txtPass2);
            GroupBox2.Controls.Add(txtPass1);
            GroupBox2.Controls.Add(Label1);
            GroupBox2.Controls.Add(btnBrowse);
            GroupBox2.Controls.Add(txtFile);
            GroupBox2.Location = new Point(12, 246);
            GroupBox2.Name = "GroupBox2";
            GroupBox2.Size = new Size(528, 102);
            GroupBox2.TabIndex = 0;
            GroupBox2.TabStop = false;
            GroupBox2.Text = "Settings";
            // 
            // Label3
            // 
            Label3.AutoSize = true;
            Label3.Location = new Point(6, 75);
            Label3.Name = "Label3";
            Label3.Size = new Size(42, 13);
            Label3.TabIndex = 4;
            Label3.Text = "Confirm";
            // 
            // Label2
            // 
            Label2.AutoSize = true;
            Label2.Location = new Point(6, 49);
            Label2.Name = "Label2";
            Label2.Size = new Size(66, 13);
            Label2.TabIndex = 4;
            Label2.Text = "sa password";
            // 
            // txtPass2
            // 
            txtPass2.Location = new Point(85, 72);
            txtPass2.Name = "txtPass2";
            txtPass2.PasswordChar = '*';
            txtPass2.Size = new Size(100, 20);
            txtPass2.TabIndex = 2;
            txtPass2.TextChanged += txtPass_TextChanged;
            // 
            // txtPass1
            // 
            txtPass1.Location = new Point(85, 46);
            txtPass1.Name = "txtPass1";
            txtPass1.PasswordChar = '*';
            txtPass1.Size = new Size(100, 20);
            txtPass1.TabIndex = 1;
            txtPass1.TextChanged += txtPass_TextChanged;
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new Point(6, 22);
            Label1.Name = "Label1";
            Label1.Size = new Size(73, 13);
            Label1.TabIndex = 2;
            Label1.Text = "Installation file";
            // 
            // btnBrowse
            // 
            btnBrowse.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            btnBrowse.Location = new Point(497, 18);
            btnBrowse.Name = "btnBrowse";
            btnBrowse.Size = new Size(25, 20);
            btnBrowse.TabIndex = 0;
            btnBrowse.Text = "...";
            btnBrowse.UseVisualStyleBackColor = true;
            btnBrowse.Click += btnBrowse_Click;
            // 
            // txtFile
            // 
            txtFile.AllowDrop = true;
            txtFile.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            txtFile.Location = new Point(85, 19);
            txtFile.Name = "txtFile";
            txtFile.ReadOnly = true;
            txtFile.Size = new Size(406, 20);
            txtFile.TabIndex = 0;
            txtFile.TabStop = false;
            txtFile.TextChanged += txtFile_TextChanged;
            txtFile.DragEnter += txtFile_DragEnter;
            txtFile.DragDrop += txtFile_DragDrop;
            txtFile.MouseDown += txtFile_MouseDown;
            // 
            // btnInstall
            // 
            btnInstall.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnInstall.Enabled = false;
            btnInstall.Location = new Point(384, 354);
            btnInstall.Name = "btnInstall";
            btnInstall.Size = new Size(75, 23);
            btnInstall.TabIndex = 1;
            btnInstall.Text = "Install";
            btnInstall.UseVisualStyleBackColor = true;
            btnInstall.Click += btnInstall_Click;
            // 
            // btnClose
            // 
            btnClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnClose.Location = new Point(465, 354);
            btnClose.Name = "btnClose";
            btnClose.Size = new Size(75, 23);
            btnClose.TabIndex = 2;
            btnClose.Text = "Close";
            btnClose.UseVisualStyleBackColor = true;
            btnClose.Click += btnClose_Click;
            // 
            // dlgOpenFile
            // 
            dlgOpenFile.DefaultExt = "exe";
            dlgOpenFile.Title = "Select the SQL Server installation file";
            // 
            // bgWork
            // 
            bgWork.DoWork += bgWork_DoWork;
            // 
            // frmDefaultSqlInstall
            // 
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(552, 384);
            Controls.Add(btnClose);
            Controls.Add(btnInstall);
            Controls.Add(GroupBox2);
            Controls.Add(GroupBox1);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            Icon = (Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmDefaultSqlInstall";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "EVBETIX Reports Preparation - SQL Server Installation Helper";
            GroupBox1.ResumeLayout(false);
            GroupBox1.PerformLayout();
            GroupBox2.ResumeLayout(false);
            GroupBox2.PerformLayout();
            ResumeLayout(false);
        }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            try
            {
                Rectangle r = new Rectangle(new Point(0, 0), ClientSize);
                LinearGradientBrush b = new LinearGradientBrush(r, ControlPaint.LightLight(BackColor), BackColor, LinearGradientMode.Horizontal);
                // With focus 0 the ending colour (BackColor) sits at the left edge and fades to
                // the lighter shade at the right.
                b.SetBlendTriangularShape(0);
                e.Graphics.FillRectangle(b, ClientRectangle);
            }
            catch (Exception ex)
            {
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void txtFile_MouseDown(object sender, MouseEventArgs e)
        {
            MouseIsDown = true;
        }

        private void txtFile_DragEnter(object sender, DragEventArgs e)
        {
            // Only file drops get the Copy effect, so DragDrop only fires with FileDrop data
            // present.
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        private void txtFile_DragDrop(object sender, DragEventArgs e)
        {
            string[] fd = (string[])e.Data.GetData(DataFormats.FileDrop);
            int i;
            var loopTo = fd.Length - 1;
            // Each dropped path is tested in turn, so the last matching one wins: dropping
            // "a\setup.exe" then "b\sqlexpradv_x64_enu.exe" leaves the second in txtFile.
            for (i = 0; i <= loopTo; i++)
            {
                string fPath = fd[i];
                if (fPath.ToLower().EndsWith("setup.exe") | fPath.ToLower().EndsWith("sqlexpradv_x64_enu.exe"))
                {
                    txtFile.Text = fPath;
                }
            }
        }

        private void txtFile_TextChanged(object sender, EventArgs e)
        {
            // Comparison is case-insensitive through ToLower; every way of filling txtFile (load,
            // browse, drop) passes through this check.
            if (Operators.CompareString(txtFile.Text, "", false) != 0 && (txtFile.Text.ToLower().EndsWith("setup.exe") | txtFile.Text.ToLower().EndsWith("sqlexpradv_x64_enu.exe") | txtFile.Text.ToLower().EndsWith("sqlexpradvsp1_x64_enu.exe") | txtFile.Text.ToLower().EndsWith("sqlexpradvsp2_x64_enu.exe") | txtFile.Text.ToLower().EndsWith("sqlexpradvsp3_x64_enu.exe")))
            {
                bolFileOk = true;
            }
            else
            {
                bolFileOk = false;
            }
            CheckInput();
        }

        private void txtPass_TextChanged(object sender, EventArgs e)
        {
            // & binds tighter than |, so this reads as (both empty) or (both equal); any mismatch
            // paints both boxes salmon and blocks Install.
            if (Operators.CompareString(txtPass1.Text, "", false) == 0 & Operators.CompareString(txtPass2.Text, "", false) == 0 | Operators.CompareString(txtPass1.Text, txtPass2.Text, false) == 0)
            {
                bolPassOk = true;
                txtPass1.BackColor = Color.FromKnownColor(KnownColor.Window);
                txtPass2.BackColor = Color.FromKnownColor(KnownColor.Window);
            }
            else if (Operators.CompareString(txtPass1.Text, txtPass2.Text, false) != 0)
            {
                bolPassOk = false;
                txtPass1.BackColor = Color.Salmon;
                txtPass2.BackColor = Color.Salmon;
            }
            CheckInput();
        }

        private void CheckInput()
        {
            // AndObject on the two boxed flags yields a boxed bool, which ToBoolean unwraps.
            if (Conversions.ToBoolean(Operators.AndObject(bolFileOk, bolPassOk)))
            {
                btnInstall.Enabled = true;
            }
            else
            {
                btnInstall.Enabled = false;
            }
        }

        /// <summary>
        /// Prepares a value to sit inside double quotes on a Windows command line; null or empty
        /// input is returned unchanged.
        /// </summary>
        private static string EscapeArgument(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return value;
            }
            // Backslashes before a quote are doubled and the quote escaped: a\"b becomes a\\\"b,
            // and pa"ss becomes pa\"ss.
            string escaped = Regex.Replace(value, @"(\\*)""", @"$1$1\""");
            // Trailing backslashes are doubled so they cannot escape the closing quote added by
            // the caller: ab\ becomes ab\\.
            return Regex.Replace(escaped, @"(\\+)$", "$1$1");
        }

        private void btnInstall_Click(object sender, EventArgs e)
        {
            strFile = txtFile.Text;
            if (Operators.CompareString(txtPass1.Text, "", false) != 0)
            {
                // Only a non-empty password adds SQL security mode and the sa password to the
                // command line.
                strPar += " /SECURITYMODE=SQL /SAPWD=\"" + EscapeArgument(txtPass1.Text) + "\"";
            }
            // strFile and strPar are set before the worker starts because DoWork reads them.
            bgWork.RunWorkerAsync();
            Close();
        }

        private void btnBrowse_Click(object sender, EventArgs e)
        {
            // Cancelling the dialog leaves the current path untouched.
            if (dlgOpenFile.ShowDialog() == DialogResult.OK)
            {
                txtFile.Text = dlgOpenFile.FileName;
            }
        }

        private void frmDefaultSqlInstall_Load(object sender, EventArgs e)
        {
            string BasePath;
            // CodeBase is a file URI, so it is converted back to a local path before its folder is
            // listed.
            BasePath = new Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath;
            BasePath = System.IO.Path.GetDirectoryName(BasePath);
            try
            {
                string[] Files = System.IO.Directory.GetFiles(BasePath);
                int i;
                var loopTo = Files.Length - 1;
                for (i = 0; i <= loopTo; i++)
                {
                    string FileName = Files[i];
                    // This match is case-sensitive, and only the first matching file in the
                    // listing is used; listing errors are swallowed and leave txtFile empty.
                    if (FileName.EndsWith("SQLEXPRADV_x64_ENU.exe"))
                    {
                        txtFile.Text = FileName;
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
            }
            // The logged-in user from modVars.m_OsInfo is escaped, quoted and added as a second
            // sysadmin account after the administrators group.
            strPar = "/ACTION=\"Install\" /IAcceptSQLServerLicenseTerms /ENU=\"True\" /UIMODE=\"Normal\" /FEATURES=SQLENGINE,RS,SSMS " + "/HELP=\"False\" /INSTANCENAME=\"SQLEXPRESS\" /RSINSTALLMODE=\"DefaultNativeMode\" /ERRORREPORTING=\"0\" " + "/INSTANCEDIR=\"C:\\Program Files\\Microsoft SQL Server\" " + "/AGTSVCACCOUNT=\"NT AUTHORITY\\NETWORK SERVICE\" /AGTSVCSTARTUPTYPE=\"Disabled\" /RSSVCACCOUNT=\"NT AUTHORITY\\SYSTEM\" " + "/RSSVCSTARTUPTYPE=\"Automatic\" /SQLSVCSTARTUPTYPE=\"Automatic\" /SQLSVCACCOUNT=\"NT AUTHORITY\\SYSTEM\" " + "/SQLSYSADMINACCOUNTS=\"BUILTIN\\ADMINISTRATORS\" " + "\"" + EscapeArgument(modVars.m_OsInfo.LoggedInUser) + "\"" + " /BROWSERSVCSTARTUPTYPE=\"Automatic\"";
            // Both boxes are reset to empty, which the password check treats as matching.
            txtPass1.Text = "";
            txtPass2.Text = "";
        }

        private void bgWork_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                var pInst = new Process();
                var pStart = pInst.StartInfo;
                pStart.FileName = strFile;
                pStart.Arguments = strPar;
                // UseShellExecute must be false for standard input to be redirected;
                // CreateNoWindow suppresses a console window.
                pStart.UseShellExecute = false;
                pStart.CreateNoWindow = true;
                pStart.RedirectStandardInput = true;
                // The process is started and not awaited, so its exit code is never checked; a
                // failure to start is reported in a message box.
                pInst.Start();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "EVBETIX Reports Preparation", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
