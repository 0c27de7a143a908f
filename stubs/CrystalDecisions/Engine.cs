// A plain stand-in for the Crystal Reports renderer: a report keeps the data it is given; nothing
// is laid out. Printing writes the printer's name and copies, then the viewer's text of the data,
// to the program's standard output.
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument : Component
    {
        public DataSet DataSource { get; private set; }
        public PrintOptions PrintOptions { get; } = new PrintOptions();

        public void SetDataSource(DataSet dataSet) { DataSource = dataSet; }

        public void PrintToPrinter(int nCopies, bool collated, int startPageN, int endPageN)
        {
            System.Console.WriteLine("Impresora: " + PrintOptions.PrinterName + ", copias: " + nCopies);
            System.Console.WriteLine(CrystalDecisions.Windows.Forms.CrystalReportViewer.Texto(DataSource));
        }
    }

    public class PrintOptions
    {
        public string PrinterName { get; set; } = "";
    }

    public class ReportClass : ReportDocument
    {
        public virtual bool NewGenerator { get; set; }
        public virtual string FullResourceName { get; set; }
        public virtual string ResourceName { get; set; }
        public ReportDefinition ReportDefinition { get; } = new ReportDefinition();
    }

    public class ReportDefinition
    {
        public Sections Sections { get; } = new Sections();
    }

    public class Sections
    {
        private readonly List<Section> lista = new List<Section>();

        public Section this[int index]
        {
            get
            {
                while (lista.Count <= index) lista.Add(new Section());
                return lista[index];
            }
        }
    }

    public class Section
    {
    }
}
