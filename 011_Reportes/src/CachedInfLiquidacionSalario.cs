/*
 * Supplies InfLiquidacionSalario reports to the Crystal Reports caching layer through
 * ICachedReport. Each CreateReport call builds a fresh report that shares this component's Site,
 * while the fixed properties mark it cacheable with the default timeout and no shared database
 * logon.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.Shared;
using CrystalDecisions.CrystalReports.Engine;

namespace Reportes
{
	[ToolboxBitmapAttribute(typeof(CrystalDecisions.Shared.ExportOptions), "report.bmp")]	
	public class CachedInfLiquidacionSalario : System.ComponentModel.Component, CrystalDecisions.ReportSource.ICachedReport
	{
		public CachedInfLiquidacionSalario()
		{
		}
		
		public virtual bool IsCacheable
		{
			get { return true; }
			set {}
		}
		
		public virtual bool ShareDBLogonInfo
		{
			get { return false; }
			set {}
		}
		
		public virtual TimeSpan CacheTimeOut
		{
			get { return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT; }
			set {}
		}

		public virtual ReportDocument CreateReport()
		{
			InfLiquidacionSalario rpt = new InfLiquidacionSalario();
			// Copying Site places the new report in the same component site as this wrapper.
			rpt.Site = this.Site;		
			return rpt;
		}
		
		public virtual string GetCustomizedCacheKey(RequestContext request)
		{
			string key = null;
			
			return key;
		}
	}
}
