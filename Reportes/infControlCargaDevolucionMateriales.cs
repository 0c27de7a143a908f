/*
 * Binds the layout embedded as Reportes.infControlCargaDevolucionMateriales.rpt to a ReportClass
 * and exposes eleven section properties. Every SectionN getter returns one fixed slot of
 * ReportDefinition.Sections; the eleven getters together cover positions 0 to 10, each exactly
 * once, yet the numbers in their names follow no positional order. NewGenerator and the resource
 * names are fixed values whose setters discard input.
 */
namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    public class infControlCargaDevolucionMateriales : ReportClass
    {
        /// <summary>
        /// Layout order by index: 0 Section1, 1 Section2, 2 Section6, 3 Section12, 4 Section8, 5
        /// Section3, 6 Section9, 7 Section13, 8 Section7, 9 Section4, 10 Section5. When editing the
        /// .rpt, recheck this map, because the getters hold positions and a moved section silently
        /// comes back under another name.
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
        public Section Section12
        {
            // Section12 is the fourth slot (index 3), before Section3 at index 5.
            get
            {
                return base.ReportDefinition.Sections[3];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section13
        {
            get
            {
                // Index 7, between Section9 (6) and Section7 (8).
                return base.ReportDefinition.Sections[7];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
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
                return base.ReportDefinition.Sections[5];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section4
        {
            get
            {
                // Section4 and Section5 take the last two slots, 9 and 10.
                return base.ReportDefinition.Sections[9];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section5
        {
            get
            {
                return base.ReportDefinition.Sections[10];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section6
        {
            get
            {
                // Index 2 directly follows Section2, ahead of Section12.
                return base.ReportDefinition.Sections[2];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section7
        {
            get
            {
                return base.ReportDefinition.Sections[8];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section8
        {
            get
            {
                // Section8 sits at index 4, between Section12 and Section3.
                return base.ReportDefinition.Sections[4];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section9
        {
            get
            {
                return base.ReportDefinition.Sections[6];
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
            // Name of the embedded .rpt resource; it has to agree with the resource name the file
            // gets in this assembly.
            get
            {
                return "Reportes.infControlCargaDevolucionMateriales.rpt";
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
                return "infControlCargaDevolucionMateriales.rpt";
            }
            set
            {
            }
        }
    }
}
