#region Using directives

using System;
using System.ComponentModel;
using System.Drawing.Design;

using Infragistics.UltraChart.Core;
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Shared.Styles;
using Infragistics.UltraChart.Version;

#endregion // Using directives

namespace Infragistics.UltraChart.Data.Series
{
	/// <summary>
	/// An object that contains numeric time series data appearance
	/// </summary>
	public class NumericTimeSeriesDataAppearance : SeriesDataAppearance
	{
		#region Constructor
		/// <summary>
		/// Constructs a NumericTimeSeriesDataAppearance object.
		/// </summary>
		public NumericTimeSeriesDataAppearance( ) : this( null )
		{
		}

		/// <summary>
		/// Constructs a NumericTimeSeriesDataAppearance object.
		/// </summary>
		public NumericTimeSeriesDataAppearance( IChartComponent chartComponent ) : base( chartComponent )
		{
		}
		#endregion // Constructor
 
		#region Member Variables
		/// <summary>
		/// Starts as null; while it is null, InitializeData produces no points.
		/// </summary>
		private string _ValueColumn;
		/// <summary>
		/// Starts as null and is not guarded in InitializeData, so it must name a column whenever
		/// ValueColumn is set and the source is a DataTable.
		/// </summary>
		private string _TimeValueColumn;
		#endregion // Member Variables

		#region Properties

		#region ValueColumn
		/// <summary>
		/// Gets/sets the column name from the <see cref="DataSeries.DataSource"/> to get the <see cref="NumericTimeSeries.Points"/>.<see cref="NumericTimeDataPoint.NumericValue"/>.
		/// </summary>
		/// <remarks>
		/// <p class="body">It is required that the DataSource have a table with a column 
		/// whose name matches this column name.   If the ValueColumn refers to a column
		/// and that column contains a data type that is not numeric, an exception is thrown.</p>
		/// </remarks>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesNumericDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		public string ValueColumn
		{
			get
			{
				return this._ValueColumn;
			}
			set
			{
				// Stored without validation; the column type only matters when the rows are read.
				this._ValueColumn = value;
			}
		}
		#endregion // ValueColumn

		#region TimeValueColumn
		/// <summary>
		/// Gets/sets the column name from the <see cref="DataSeries.DataSource"/> to get the <see cref="NumericTimeSeries.Points"/>.<see cref="NumericTimeDataPoint.TimeValue"/>.
		/// </summary>
		/// <remarks>
		/// <p class="body">It is required that the DataSource have a table with a column 
		/// whose name matches this column name.   If the TimeValueColumn refers to a column
		/// and that column contains a data type that is not a date/time value, an exception is thrown.</p>
		/// </remarks>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesDateTimeDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		public string TimeValueColumn
		{
			get
			{
				return this._TimeValueColumn;
			}
			set
			{
				// Stored without validation; the lookup happens for each row during data binding.
				this._TimeValueColumn = value;
			}
		}
		#endregion // TimeValueColumn

 		#endregion // Properties
	}
}
