namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    /// <summary>
    /// Typed wrapper for the test results report (ImpTesteo.rpt); it shows the DataSet the caller gives it.
    /// </summary>
    public class ImpTesteo : ReportClass
    {
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override bool NewGenerator { get { return true; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string FullResourceName { get { return "Reportes.ImpTesteo.rpt"; } set { } }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName { get { return "ImpTesteo.rpt"; } set { } }
    }
}
