namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    /// <summary>
    /// Typed wrapper for the testing order report (impOrdenTesteo.rpt); it shows the DataSet the caller gives it.
    /// </summary>
    public class impOrdenTesteo : ReportClass
    {
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override bool NewGenerator { get { return true; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string FullResourceName { get { return "Reportes.impOrdenTesteo.rpt"; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName { get { return "impOrdenTesteo.rpt"; } set { } }
    }
}
