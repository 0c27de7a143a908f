/*
 * Hands impPresupuesto reports to the Crystal Reports cache through ICachedReport. CreateReport
 * builds a fresh report on each call and gives it this component's Site. The getters fix the cache
 * policy: cacheable, library default timeout, no shared logon info and no custom key, while every
 * setter drops the value assigned to it.
 */
namespace Reportes
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.Shared;
    using CrystalDecisions.ReportSource;

    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedimpPresupuesto : Component, ICachedReport
    {
        public CachedimpPresupuesto()
        {
        }

        public virtual ReportDocument CreateReport()
        {
            impPresupuesto reporte = new impPresupuesto();
            // A component without a site passes null here.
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
