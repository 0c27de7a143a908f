/*
 * Binds the layout embedded as Reportes.impRecepcion.rpt to a ReportClass and exposes five section
 * properties. Section1 to Section5 read positions 0 to 4 of ReportDefinition.Sections, in the same
 * order as their numbers. NewGenerator and the two resource names are constants whose setters drop
 * assigned values.
 */
namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    public class impRecepcion : ReportClass
    {
        /// <summary>
        /// Each SectionN getter reads position N minus 1; the getters hold positions, not section
        /// names, so reordering sections in the .rpt changes which section each property returns.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section1
        {
            get
            {
                return base.ReportDefinition.Sections[0];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section2
        {
            get
            {
                return base.ReportDefinition.Sections[1];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section3
        {
            get
            {
                return base.ReportDefinition.Sections[2];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section4
        {
            get
            {
                return base.ReportDefinition.Sections[3];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section5
        {
            get
            {
                return base.ReportDefinition.Sections[4];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public override bool NewGenerator
        {
            get
            {
                return true;
            }
            set
            {
            }
        }

        /// <summary>
        /// Namespace-qualified name of the embedded .rpt; it has to match the resource name the
        /// file gets in this assembly, here the Reportes namespace plus the file name.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public override string FullResourceName
        {
            get
            {
                return "Reportes.impRecepcion.rpt";
            }
            set
            {
            }
        }

        /// <summary>
        /// The bare file name, without the namespace.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName
        {
            get
            {
                return "impRecepcion.rpt";
            }
            set
            {
            }
        }
    }
}
