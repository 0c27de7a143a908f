namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    /// <summary>
    /// Typed wrapper for the products returned from material orders report (infMovimientoDevolucionMateriales.rpt); it shows the DataSet the caller gives it.
    /// </summary>
    public class infMovimientoDevolucionMateriales : ReportClass
    {
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override bool NewGenerator { get { return true; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string FullResourceName { get { return "Reportes.infMovimientoDevolucionMateriales.rpt"; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName { get { return "infMovimientoDevolucionMateriales.rpt"; } set { } }
    }
}
