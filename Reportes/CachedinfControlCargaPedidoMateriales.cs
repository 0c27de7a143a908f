/*
 * Serves infControlCargaPedidoMateriales to the Crystal Reports cache via ICachedReport. Each
 * CreateReport call constructs its own report and copies this component's Site onto it, so no
 * instance is reused here.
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
    public class CachedinfControlCargaPedidoMateriales : Component, ICachedReport
    {
        public CachedinfControlCargaPedidoMateriales()
        {
        }

        public virtual ReportDocument CreateReport()
        {
            infControlCargaPedidoMateriales reporte = new infControlCargaPedidoMateriales();
            reporte.Site = this.Site;
            return reporte;
        }

        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            // No customized key is offered; null comes back for every request, whatever it
            // contains.
            return null;
        }

        public virtual TimeSpan CacheTimeOut
        {
            get
            {
                // Read-only in effect: the empty setter means assigning a timeout changes nothing,
                // and the same holds for IsCacheable (true) and ShareDBLogonInfo (false).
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
