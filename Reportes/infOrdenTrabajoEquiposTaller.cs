namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    /// <summary>
    /// Typed wrapper for the equipment in the workshop report (infOrdenTrabajoEquiposTaller.rpt); it shows the DataSet the caller gives it.
    /// </summary>
    public class infOrdenTrabajoEquiposTaller : ReportClass
    {
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override bool NewGenerator { get { return true; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string FullResourceName { get { return "Reportes.infOrdenTrabajoEquiposTaller.rpt"; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName { get { return "infOrdenTrabajoEquiposTaller.rpt"; } set { } }
    }
}
