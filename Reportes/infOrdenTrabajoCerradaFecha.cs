namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    /// <summary>
    /// Typed wrapper for the work orders closed by date report (infOrdenTrabajoCerradaFecha.rpt); it shows the DataSet the caller gives it.
    /// </summary>
    public class infOrdenTrabajoCerradaFecha : ReportClass
    {
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override bool NewGenerator { get { return true; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string FullResourceName { get { return "Reportes.infOrdenTrabajoCerradaFecha.rpt"; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName { get { return "infOrdenTrabajoCerradaFecha.rpt"; } set { } }
    }
}
