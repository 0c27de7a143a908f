// A plain stand-in for the Crystal Reports renderer: the viewer shows the data the report was
// given as read-only text, table by table (the header, then the lines), each row with the columns
// that hold a value.
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace CrystalDecisions.Windows.Forms
{
    public class CrystalReportViewer : UserControl
    {
        private object reportSource;
        private readonly TextBox texto = new TextBox
        {
            Multiline = true, ReadOnly = true, WordWrap = false, ScrollBars = ScrollBars.Both,
            Dock = DockStyle.Fill, Font = new System.Drawing.Font("Courier New", 9)
        };

        public CrystalReportViewer()
        {
            Controls.Add(texto);
        }

        public bool DisplayGroupTree { get; set; }

        public object ReportSource
        {
            get { return reportSource; }
            set { reportSource = value; texto.Text = Texto((value as ReportDocument)?.DataSource); }
        }

        internal static string Texto(DataSet ds)
        {
            StringBuilder sb = new StringBuilder();
            if (ds == null) return "";
            foreach (DataTable tabla in ds.Tables)
            {
                sb.AppendLine(tabla.TableName);
                foreach (DataRow fila in tabla.Rows)
                {
                    List<string> valores = new List<string>();
                    foreach (DataColumn col in tabla.Columns)
                        if (!fila.IsNull(col) && fila[col].ToString() != "") valores.Add(col.ColumnName + ": " + fila[col]);
                    sb.AppendLine("  " + string.Join(" | ", valores));
                }
                sb.AppendLine();
            }
            return sb.ToString();
        }
    }
}
