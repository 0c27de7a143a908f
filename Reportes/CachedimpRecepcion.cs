/*
 * Exposes impRecepcion to the Crystal Reports cache via ICachedReport. Each CreateReport call
 * returns a new report that shares this component's Site. Caching is fixed by constant getters:
 * always cacheable, library default timeout, logon info not shared, null custom key. Assignments
 * to these properties are ignored, so the policy changes only by overriding the virtual members.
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
    public class CachedimpRecepcion : Component, ICachedReport
    {
        public CachedimpRecepcion()
        {
        }

        public virtual ReportDocument CreateReport()
        {
            impRecepcion reporte = new impRecepcion();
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
