namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    /// <summary>
    /// Typed wrapper for the work order report (impOrdenTrabajo.rpt); it shows the DataSet the caller gives it.
    /// </summary>
    public class impOrdenTrabajo : ReportClass
    {
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override bool NewGenerator { get { return true; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string FullResourceName { get { return "Reportes.impOrdenTrabajo.rpt"; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName { get { return "impOrdenTrabajo.rpt"; } set { } }
    }
}
