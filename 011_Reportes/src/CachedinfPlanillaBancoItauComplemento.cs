namespace Reportes {
    /// <summary>
    /// Summary description for CachedinfPlanillaBancoItauComplemento.
    /// </summary>
    [global::System.Drawing.ToolboxBitmap(typeof(global::CrystalDecisions.Shared.ExportOptions), "report.bmp")]
    public class CachedinfPlanillaBancoItauComplemento : global::System.ComponentModel.Component, global::CrystalDecisions.ReportSource.ICachedReport {
        
        public CachedinfPlanillaBancoItauComplemento() {
        }
        
        public virtual bool IsCacheable {
            get {
                return true;
            }
            set {
            }
        }
        
        public virtual bool ShareDBLogonInfo {
            get {
                return false;
            }
            set {
            }
        }
        
        public virtual global::System.TimeSpan CacheTimeOut {
            get {
                return global::CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT;
            }
            set {
            }
        }
        
        public virtual global::CrystalDecisions.CrystalReports.Engine.ReportDocument CreateReport() {
            infPlanillaBancoItauComplemento rpt = new infPlanillaBancoItauComplemento();
            rpt.Site = this.Site;
            return rpt;
        }
        
        public virtual string GetCustomizedCacheKey(global::CrystalDecisions.Shared.RequestContext request) {
            string key = null;
            // The GetCustomizedCacheKey method is called by the Cache Server when 
            // attempting to find pages in its cache. By default, two pages are 
            // considered identical if all the parameter fields and logon 
            // information are the same. If this is not the desired behavior, 
            // this virtual method can be overriden to create a customized cache key.
            return key;
        }
    }
}
