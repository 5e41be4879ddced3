/*
 * Builds its window in code: two text boxes hold an input folder and an output file, and each has
 * a Browse button that fills its box from a folder or save dialog. Merge checks that both boxes
 * are filled, then passes the two values to Program.Main as its two command-line arguments, so the
 * merge runs exactly as a console run would. Program.Main opens this window only when it gets no
 * arguments, so that call never opens a second window.
 */
using System;
using System.Windows.Forms;

namespace Torvirio.Lanmelix.XmlMerge
{
    /// <summary>
    /// Window shown when XMLMerge starts without arguments: the user picks the input folder and the
    /// output file, and Merge runs the same merge as the command line.
    /// </summary>
    public class MainForm : Form
    {
        private TextBox txtInputDir = new TextBox();
        private TextBox txtOutputFile = new TextBox();
        private Button btnInputDir = new Button();
        private Button btnOutputFile = new Button();
        private Button btnMerge = new Button();
        private Button btnClose = new Button();

        public MainForm()
        {
            Text = "XML Merge";
            ClientSize = new System.Drawing.Size(480, 130);
            // The rows sit at top 10 and 50, and AddRow offsets each control from that value. For
            // the second row, the label is at y 53, the box at y 50 and the button at y 48.
            AddRow("Input files folder:", txtInputDir, btnInputDir, 10);
            AddRow("Output file:", txtOutputFile, btnOutputFile, 50);
            btnMerge.Text = "Merge";
            btnMerge.SetBounds(300, 92, 80, 25);
            btnClose.Text = "Close";
            btnClose.SetBounds(390, 92, 80, 25);
            Controls.Add(btnMerge);
            Controls.Add(btnClose);
            // Enter clicks Merge and Escape clicks Close.
            AcceptButton = btnMerge;
            CancelButton = btnClose;
            btnInputDir.Click += btnInputDir_Click;
            btnOutputFile.Click += btnOutputFile_Click;
            btnMerge.Click += btnMerge_Click;
            btnClose.Click += delegate { Close(); };
        }

        private void AddRow(string caption, TextBox textBox, Button browse, int top)
        {
            Label label = new Label();
            label.Text = caption;
            label.SetBounds(10, top + 3, 110, 20);
            textBox.SetBounds(120, top, 270, 20);
            browse.Text = "Browse...";
            browse.SetBounds(390, top - 2, 80, 25);
            Controls.Add(label);
            Controls.Add(textBox);
            Controls.Add(browse);
        }

        private void btnInputDir_Click(object sender, EventArgs e)
        {
            using (FolderBrowserDialog dialog = new FolderBrowserDialog())
            {
                // The dialog opens at the folder already typed, and the box changes only when the
                // user confirms with OK.
                dialog.SelectedPath = txtInputDir.Text;
                if (dialog.ShowDialog(this) == DialogResult.OK)
                    txtInputDir.Text = dialog.SelectedPath;
            }
        }

        private void btnOutputFile_Click(object sender, EventArgs e)
        {
            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                dialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*";
                dialog.FileName = txtOutputFile.Text;
                if (dialog.ShowDialog(this) == DialogResult.OK)
                    txtOutputFile.Text = dialog.FileName;
            }
        }

        private void btnMerge_Click(object sender, EventArgs e)
        {
            // Only empty boxes are rejected. The text goes to Main as typed, without trimming or
            // any check that the folder or file exists.
            if (txtInputDir.Text == "" || txtOutputFile.Text == "")
            {
                MessageBox.Show(this, "Input files folder and output file must be specified.", Text);
                return;
            }
            // Main reports load failures or an empty folder only through Console, so the message
            // below still says the operation is done.
            Program.Main(new string[] { txtInputDir.Text, txtOutputFile.Text });
            MessageBox.Show(this, "Operation done. Result file: " + txtOutputFile.Text, Text);
        }
    }
}
