/*
 * Binds the layout embedded as Reportes.infControlCargaPedidoMateriales.rpt to a ReportClass and
 * exposes thirteen section properties. Each SectionN getter returns a fixed slot of
 * ReportDefinition.Sections; the thirteen getters cover positions 0 to 12 once each, but the
 * numbers in the names are not positions. NewGenerator and the two resource names are constants,
 * and their setters ignore assignments.
 */
namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    public class infControlCargaPedidoMateriales : ReportClass
    {
        /// <summary>
        /// Index to name: 0 Section1, 1 Section2, 2 Section6, 3 Section10, 4 Section12, 5 Section8,
        /// 6 Section3, 7 Section9, 8 Section13, 9 Section11, 10 Section7, 11 Section4, 12 Section5.
        /// Because the getters hold positions, inserting or moving a section in the .rpt changes
        /// what every later name returns.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section1
        {
            get
            {
                return base.ReportDefinition.Sections[0];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section10
        {
            get
            {
                // Section10 is the fourth slot (index 3), right after Section6.
                return base.ReportDefinition.Sections[3];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section11
        {
            get
            {
                // Index 9, after Section13 (8) and before Section7 (10).
                return base.ReportDefinition.Sections[9];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section12
        {
            get
            {
                // Index 4; the similar infControlCargaPresupuesto puts Section12 at 5, so these
                // maps cannot be copied between the two classes.
                return base.ReportDefinition.Sections[4];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section13
        {
            get
            {
                return base.ReportDefinition.Sections[8];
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

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section3
        {
            get
            {
                // Section3 lands at index 6, the seventh slot.
                return base.ReportDefinition.Sections[6];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section4
        {
            get
            {
                // Section4 and Section5 hold the last two slots, 11 and 12.
                return base.ReportDefinition.Sections[11];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section5
        {
            get
            {
                return base.ReportDefinition.Sections[12];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section6
        {
            get
            {
                return base.ReportDefinition.Sections[2];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section7
        {
            get
            {
                // Index 10, between Section11 (9) and Section4 (11).
                return base.ReportDefinition.Sections[10];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section8
        {
            get
            {
                // Index 5, the slot infControlCargaPresupuesto gives to Section12.
                return base.ReportDefinition.Sections[5];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section9
        {
            get
            {
                // Index 7, between Section3 (6) and Section13 (8).
                return base.ReportDefinition.Sections[7];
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

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string FullResourceName
        {
            get
            {
                // Must match the embedded resource name the .rpt gets in this assembly.
                return "Reportes.infControlCargaPedidoMateriales.rpt";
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
                return "infControlCargaPedidoMateriales.rpt";
            }
            set
            {
            }
        }
    }
}
