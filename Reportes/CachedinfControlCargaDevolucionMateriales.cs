/*
 * Wraps infControlCargaDevolucionMateriales for the Crystal Reports cache through ICachedReport.
 * CreateReport makes a new report per call and passes on this component's Site. The cache members
 * return constants (default timeout, cacheable, no shared logon, null key), and their setters
 * neither store nor check what is assigned.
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
    public class CachedinfControlCargaDevolucionMateriales : Component, ICachedReport
    {
        public CachedinfControlCargaDevolucionMateriales()
        {
        }

        public virtual ReportDocument CreateReport()
        {
            infControlCargaDevolucionMateriales reporte = new infControlCargaDevolucionMateriales();
            // Without this line the new report keeps a null Site even when this component sits in
            // a container.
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
