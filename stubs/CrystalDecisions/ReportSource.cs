// A plain stand-in for the Crystal Reports renderer: the report cache contract the cached report
// classes implement.
using System;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace CrystalDecisions.ReportSource
{
    public interface ICachedReport
    {
        ReportDocument CreateReport();
        string GetCustomizedCacheKey(RequestContext request);
        TimeSpan CacheTimeOut { get; set; }
        bool IsCacheable { get; set; }
        bool ShareDBLogonInfo { get; set; }
    }

    public static class CachedReportConstants
    {
        public static readonly TimeSpan DEFAULT_TIMEOUT = TimeSpan.FromHours(6);
    }
}

namespace CrystalDecisions.Shared
{
    public class ExportOptions
    {
    }

    public class RequestContext
    {
    }
}
