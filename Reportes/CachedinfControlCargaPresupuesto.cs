/*
 * Registers infControlCargaPresupuesto with the Crystal Reports cache through ICachedReport.
 * CreateReport returns a newly built report bound to this component's Site, and the remaining
 * members report a fixed policy: cacheable, default timeout, unshared logon info, null custom key.
 */
namespace Reportes
{
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.ReportSource;
    using CrystalDecisions.Shared;
    using System;
    using System.ComponentModel;
    using System.Drawing;

    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedinfControlCargaPresupuesto : Component, ICachedReport
    {
        public CachedinfControlCargaPresupuesto()
        {
        }

        public virtual ReportDocument CreateReport()
        {
            // A new instance per call means callers share no report state through this factory.
            infControlCargaPresupuesto reporte = new infControlCargaPresupuesto();
            reporte.Site = this.Site;
            return reporte;
        }

        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            return null;
        }

        public virtual TimeSpan CacheTimeOut
        {
            get
            {
                return CachedReportConstants.DEFAULT_TIMEOUT;
            }
            // Assignments are dropped; override the property to use another timeout.
            set
            {
            }
        }

        public virtual bool IsCacheable
        {
            get
            {
                return true;
            }
            set
            {
            }
        }

        public virtual bool ShareDBLogonInfo
        {
            get
            {
                return false;
            }
            set
            {
            }
        }
    }
}
