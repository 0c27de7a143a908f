namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    /// <summary>
    /// Typed wrapper for the work order solution report (impOrdenTrabajoSolucion.rpt); it shows the DataSet the caller gives it.
    /// </summary>
    public class impOrdenTrabajoSolucion : ReportClass
    {
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override bool NewGenerator { get { return true; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string FullResourceName { get { return "Reportes.impOrdenTrabajoSolucion.rpt"; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName { get { return "impOrdenTrabajoSolucion.rpt"; } set { } }
    }
}
