#region Using directives

using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using Infragistics.UltraChart.Shared.Serialization;
using Infragistics.UltraChart.Shared.Styles;
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Data;
using Infragistics.UltraChart.Core;
using Infragistics.UltraChart.Version;
using Infragistics.Win.UltraWinChart;
using Infragistics.UltraChart.Data.Series;
using Infragistics.UltraChart.Resources.Appearance;

#endregion // Using directives

namespace Infragistics.UltraChart.Data.Series
{
	/// <summary>
	/// An object that contains Gantt Chart data series appearance
	/// </summary>
	public class GanttSeriesDataAppearance : SeriesDataAppearance
	{
		#region Member Variables

		/// <summary>
		/// Unlike the four-dimensional appearance, these column names start as null, and no
		/// DefaultValue, ShouldSerialize or Reset members are declared for them here.
		/// </summary>
		private string _StartTimeColumn;
		private string _EndTimeColumn;
		private string _TimeEntryIDColumn;
		private string _LinkToIDColumn;
		private string _PercentCompleteColumn;
		private string _OwnerColumn;

		#endregion // Member Variables


		#region Constructor
		/// <summary>
		/// Constructs a Gantt chart data appearance.
		/// </summary>
		public GanttSeriesDataAppearance( ) : this( null )
		{
		}

		/// <summary>
		/// Constructs a Gantt chart data appearance.
		/// </summary>
		public GanttSeriesDataAppearance( IChartComponent chartComponent ) : base( chartComponent )
		{
		}
		#endregion // Constructor 
 
		#region Properties


		#region StartTimeColumn
		/// <summary>
		/// Gets or sets the column name from the data source to extract the start time for each time entry
		/// </summary>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesDateTimeDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		public string StartTimeColumn
		{
			// Returns null until a column name has been assigned.
			get
			{
				return this._StartTimeColumn;
			}
			// Stored as given, with no check against the bound table or its column type.
			set
			{
				this._StartTimeColumn = value;
			}
		}
		#endregion // StartTimeColumn

		#region EndTimeColumn
		/// <summary>
		/// Gets or sets the column name from the data source to extract the end time for each time entry
		/// </summary>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesDateTimeDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		public string EndTimeColumn
		{
			get
			{
				return this._EndTimeColumn;
			}
			set
			{
				this._EndTimeColumn = value;
			}
		}
		#endregion // EndTimeColumn

		#region TimeEntryIDColumn
		/// <summary>
		/// Gets or sets the column name from the data source to extract the time entry IDs
		/// </summary>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesInt32DataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		public string TimeEntryIDColumn
		{
			// The editor attribute offers Int32 columns for the entry IDs.
			get
			{
				return this._TimeEntryIDColumn;
			}
			set
			{
				this._TimeEntryIDColumn = value;
			}
		}
		#endregion // TimeEntryIDColumn

		#region LinkToIDColumn
		/// <summary>
		/// Gets or sets the column name from the data source to extract the LinkToID for each time entry.		
		/// </summary>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesInt32DataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		public string LinkToIDColumn
		{
			// The editor attribute offers Int32 columns here as well, the same kind as
			// TimeEntryIDColumn.
			get
			{
				return this._LinkToIDColumn;
			}
			set
			{
				this._LinkToIDColumn = value;
			}
		}
		#endregion // LinkToIDColumn

		#region PercentCompleteColumn
		/// <summary>
		/// Gets or sets the column name from the data source to extract the percent completed for each time entry.
		/// </summary>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesNumericDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		public string PercentCompleteColumn
		{
			// The editor attribute offers numeric columns, and nothing here limits the range of
			// the values.
			get
			{
				return this._PercentCompleteColumn;
			}
			set
			{
				this._PercentCompleteColumn = value;
			}
		}
		#endregion // PercentCompleteColumn

		#region OwnerColumn
		/// <summary>
		/// Gets or sets the column name from the data source to extract the client which owns the task
		/// </summary>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesStringDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		public string OwnerColumn
		{
			// The editor attribute offers string columns for the owner.
			get
			{
				return this._OwnerColumn;
			}
			set
			{
				this._OwnerColumn = value;
			}
		}
		#endregion // OwnerColumn
		#endregion // Properties
	}
}
