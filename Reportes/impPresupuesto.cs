namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    /// <summary>
    /// Typed wrapper for the sales quotation report (impPresupuesto.rpt); it shows the DataSet the caller gives it.
    /// </summary>
    public class impPresupuesto : ReportClass
    {
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override bool NewGenerator { get { return true; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string FullResourceName { get { return "Reportes.impPresupuesto.rpt"; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName { get { return "impPresupuesto.rpt"; } set { } }
    }
}
