/*
 * Binds the layout embedded as Reportes.infControlCargaPresupuesto.rpt to a ReportClass and
 * exposes thirteen section properties. The getters map names to fixed slots 0 to 12 of
 * ReportDefinition.Sections, one slot each, with numbers that differ both from the positions and
 * from the similar infControlCargaPedidoMateriales map. NewGenerator and the resource names are
 * constants; their setters ignore assignments.
 */
namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using System.ComponentModel;

    public class infControlCargaPresupuesto : ReportClass
    {
        /// <summary>
        /// Empty; all setup comes from the base ReportClass constructor.
        /// </summary>
        public infControlCargaPresupuesto()
        {
        }

        /// <summary>
        /// Index to name: 0 Section1, 1 Section2, 2 Section6, 3 Section8, 4 Section10, 5 Section12,
        /// 6 Section3, 7 Section13, 8 Section11, 9 Section9, 10 Section7, 11 Section4, 12 Section5.
        /// The getters hold positions, so any section inserted or moved in the .rpt shifts what the
        /// later names return.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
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
                // Index 4 here, against 3 in infControlCargaPedidoMateriales.
                return base.ReportDefinition.Sections[4];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section11
        {
            get
            {
                // Index 8, the slot infControlCargaPedidoMateriales gives to Section13.
                return base.ReportDefinition.Sections[8];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section12
        {
            get
            {
                // Index 5, between Section10 (4) and Section3 (6).
                return base.ReportDefinition.Sections[5];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section13
        {
            get
            {
                // Index 7, directly after Section3 (6).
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

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section3
        {
            get
            {
                // Section3 is the seventh slot, index 6.
                return base.ReportDefinition.Sections[6];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section4
        {
            get
            {
                // Section4 and Section5 take the final slots, 11 and 12, as in
                // infControlCargaPedidoMateriales.
                return base.ReportDefinition.Sections[11];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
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
                return base.ReportDefinition.Sections[10];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section8
        {
            get
            {
                // Section8 is the fourth slot, index 3, right after Section6.
                return base.ReportDefinition.Sections[3];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section9
        {
            get
            {
                // Index 9, between Section11 (8) and Section7 (10).
                return base.ReportDefinition.Sections[9];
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
                // Must match the embedded resource name of the .rpt in this assembly.
                return "Reportes.infControlCargaPresupuesto.rpt";
            }
            set
            {
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public override string ResourceName
        {
            get
            {
                return "infControlCargaPresupuesto.rpt";
            }
            set
            {
            }
        }
    }
}
