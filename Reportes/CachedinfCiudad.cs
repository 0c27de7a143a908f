/*
 * Lets the Crystal Reports cache create infCiudad reports through ICachedReport; every
 * CreateReport call yields a separate instance carrying this component's Site.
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
    public class CachedinfCiudad : Component, ICachedReport
    {
        public CachedinfCiudad()
        {
        }

        public virtual ReportDocument CreateReport()
        {
            infCiudad reporte = new infCiudad();
            reporte.Site = this.Site;
            return reporte;
        }

        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            // Returning null supplies no per-request key.
            return null;
        }

        public virtual TimeSpan CacheTimeOut
        {
            get
            {
                // The setter below discards its value, so this default stays in force unless a
                // subclass overrides the property.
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
                // Constant, like ShareDBLogonInfo's false; changing either means overriding, not
                // assigning.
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
