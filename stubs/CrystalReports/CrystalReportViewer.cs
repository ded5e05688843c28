// Stand-in for the Crystal Reports viewer control (not to be had here). No layout is rendered: it
// shows each table of the report's data in a grid, with a toolbar to export (Excel workbook) and
// print (plain text, see ReportDocument.PrintToPrinter), a tree of the tables and a status bar.
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace CrystalDecisions.Windows.Forms
{
    public class CrystalReportViewer : UserControl
    {
        private readonly ToolStrip toolbar = new ToolStrip();
        private readonly StatusStrip statusbar = new StatusStrip();
        private readonly ToolStripStatusLabel statusLabel = new ToolStripStatusLabel();
        private readonly TreeView groupTree = new TreeView();
        private readonly TabControl pages = new TabControl();
        private readonly ToolStripButton exportButton = new ToolStripButton("Exportar");
        private readonly ToolStripButton printButton = new ToolStripButton("Imprimir");
        private object reportSource;

        public CrystalReportViewer()
        {
            pages.Dock = DockStyle.Fill;
            groupTree.Dock = DockStyle.Left;
            groupTree.Width = 160;
            groupTree.HideSelection = false;
            groupTree.AfterSelect += (s, e) =>
            {
                if (e.Node != null && e.Node.Tag is TabPage page) pages.SelectedTab = page;
            };
            toolbar.Dock = DockStyle.Top;
            toolbar.GripStyle = ToolStripGripStyle.Hidden;
            toolbar.Items.Add(exportButton);
            toolbar.Items.Add(printButton);
            exportButton.Click += (s, e) => Export();
            printButton.Click += (s, e) => Print();
            statusbar.Dock = DockStyle.Bottom;
            statusbar.Items.Add(statusLabel);
            // Fill first, then the docked edges around it.
            Controls.Add(pages);
            Controls.Add(groupTree);
            Controls.Add(toolbar);
            Controls.Add(statusbar);
            ShowReport();
        }

        /// <summary>The report shown: a ReportDocument (Nothing clears the viewer).</summary>
        public object ReportSource
        {
            get { return reportSource; }
            set
            {
                reportSource = value;
                ShowReport();
            }
        }

        public bool DisplayGroupTree
        {
            get { return groupTree.Visible; }
            set { groupTree.Visible = value; }
        }

        public bool DisplayToolbar
        {
            get { return toolbar.Visible; }
            set { toolbar.Visible = value; }
        }

        public bool DisplayStatusbar
        {
            get { return statusbar.Visible; }
            set { statusbar.Visible = value; }
        }

        private ReportDocument Report => reportSource as ReportDocument;

        private void ShowReport()
        {
            pages.TabPages.Clear();
            groupTree.Nodes.Clear();
            var report = Report;
            exportButton.Enabled = printButton.Enabled = report != null;
            if (report == null)
            {
                statusLabel.Text = "";
                return;
            }
            var root = groupTree.Nodes.Add(report.Name);
            int rows = 0;
            foreach (DataTable table in report.GetTables())
            {
                var grid = new DataGridView
                {
                    Dock = DockStyle.Fill,
                    ReadOnly = true,
                    AllowUserToAddRows = false,
                    AllowUserToDeleteRows = false,
                    AutoGenerateColumns = true,
                    DataSource = table
                };
                var page = new TabPage(string.IsNullOrEmpty(table.TableName) ? report.Name : table.TableName);
                page.Controls.Add(grid);
                pages.TabPages.Add(page);
                var node = root.Nodes.Add(page.Text);
                node.Tag = page;
                rows += table.Rows.Count;
            }
            root.Expand();
            statusLabel.Text = report.Name + ": " + rows + " registros";
        }

        private void Export()
        {
            var report = Report;
            if (report == null) return;
            using (var dialog = new SaveFileDialog())
            {
                dialog.Filter = "Excel (*.xls)|*.xls";
                dialog.FileName = report.Name + ".xls";
                if (dialog.ShowDialog(this) == DialogResult.OK)
                    report.ExportToDisk(ExportFormatType.Excel, dialog.FileName);
            }
        }

        private void Print()
        {
            Report?.PrintToPrinter(1, false, 0, 0);
        }
    }
}
