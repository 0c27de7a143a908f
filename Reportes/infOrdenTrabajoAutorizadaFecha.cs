namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    /// <summary>
    /// Typed wrapper for the work orders authorized by date report (infOrdenTrabajoAutorizadaFecha.rpt); it shows the DataSet the caller gives it.
    /// </summary>
    public class infOrdenTrabajoAutorizadaFecha : ReportClass
    {
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override bool NewGenerator { get { return true; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string FullResourceName { get { return "Reportes.infOrdenTrabajoAutorizadaFecha.rpt"; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName { get { return "infOrdenTrabajoAutorizadaFecha.rpt"; } set { } }
    }
}
