/*
 * Binds the layout embedded as Reportes.infCiudad.rpt to a ReportClass and exposes seven section
 * properties. Each SectionN property reads a fixed position in ReportDefinition.Sections, but the
 * numbers in the names do not follow the positions. NewGenerator and both resource names are
 * constants; their setters ignore assignments.
 */
namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    public class infCiudad : ReportClass
    {
        /// <summary>
        /// Position to name, as the getters below give it: 0 Section1, 1 Section2, 2 Section6, 3
        /// Section3, 4 Section7, 5 Section4, 6 Section5. So Section3 is the fourth section, not the
        /// third, and adding a section to the layout shifts what every later position returns.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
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

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section3
        {
            get
            {
                return base.ReportDefinition.Sections[3];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section4
        {
            get
            {
                return base.ReportDefinition.Sections[5];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section5
        {
            get
            {
                return base.ReportDefinition.Sections[6];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section6
        {
            // Index 2, between Section2 and Section3 in layout order despite its higher number.
            get
            {
                return base.ReportDefinition.Sections[2];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section7
        {
            // Index 4 sits between Section3 (3) and Section4 (5).
            get
            {
                return base.ReportDefinition.Sections[4];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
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

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public override string FullResourceName
        {
            get
            {
                // Must equal the embedded resource name of the .rpt in this assembly.
                return "Reportes.infCiudad.rpt";
            }
            set
            {
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string ResourceName
        {
            get
            {
                return "infCiudad.rpt";
            }
            set
            {
            }
        }
    }
}
