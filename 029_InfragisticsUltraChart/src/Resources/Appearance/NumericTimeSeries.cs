#region Using directives

using System;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using Infragistics.UltraChart.Data.Series;
using Infragistics.Win.UltraWinChart;

#endregion // Using directives

namespace Infragistics.UltraChart.Resources.Appearance
{
	/// <summary>
	/// An object that contains numeric time series data appearance
	/// </summary>
	public class NumericTimeSeries : SeriesBase
	{
		#region Member Variables
		private NumericTimeDataPointCollection _Points;
		private NumericTimeSeriesDataAppearance _Data;
		#endregion // Member Variables

		#region Base Class Overrides

		#region GetDataAppearance
		/// <summary>
		/// Retrieves the series' data appearance object.
		/// </summary>
		/// <returns></returns>
		protected override SeriesDataAppearance GetDataAppearance()
		{
			// Exposes the typed Data object to the base class, so base code reads the same
			// instance that InitializeData uses.
			return this.Data;
		}
		#endregion // GetDataAppearance

		#endregion // Base Class Overrides

		#region Constructor
		/// <summary>
		/// Constructs the object.
		/// </summary>
		public NumericTimeSeries( ) : this( null )
		{
		}

		/// <summary>
		/// Constructs the object.
		/// </summary>
		/// <param name="chartComponent"></param>
		public NumericTimeSeries( IChartComponent chartComponent ) : base( chartComponent )
		{
			this._Points = new NumericTimeDataPointCollection( chartComponent );
			this.Data = new NumericTimeSeriesDataAppearance( chartComponent );
		}
		#endregion // Constructor
 
		#region Properties

		#region Points
		/// <summary>
		///  Returns a DataPointCollection object that represents all of the data points in a single NumericTimeSeries.
		/// </summary>
		[LocalizedDescription("SR_20053_34")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[PersistenceMode(PersistenceMode.InnerProperty),]
		public NumericTimeDataPointCollection Points
		{
			get
			{
				return this._Points;
			} 
		}
		#endregion // Points

		#endregion // Properties

		#region ProvidePoints
		/// <summary>
		///  Returns a <see cref="Infragistics.UltraChart.Data.Series.DataPointCollection"/> object that represents 
		///  all of the data points in a single series.
		/// </summary>
		/// <returns></returns>
		public override IProvideDataPoints ProvidePoints()
		{
			return this.Points;
		}
		#endregion // ProvidePoints

		#region Clone
		/// <summary>
		/// Clones this object
		/// </summary>
		/// <returns>NumericTimeSeries</returns>
		public NumericTimeSeries Clone( )
		{
			NumericTimeSeries newSeries = new NumericTimeSeries( this.ChartComponent );

			// The data settings are copied into the clone's own NumericTimeSeriesDataAppearance, so
			// a change to its columns or DataSource does not show in this series.
			if ( this.Data != null )
			{
				newSeries.Data.DataSource		= this.Data.DataSource;
				newSeries.Data.ValueColumn		= this.Data.ValueColumn;
				newSeries.Data.TimeValueColumn	= this.Data.TimeValueColumn;
				newSeries.Data.LabelColumn		= this.Data.LabelColumn;
			}
			newSeries.Key = this.Key;
			newSeries.Label = this.Label;
			newSeries.Visible = this.Visible;

			// The PE list is cloned, so the two series' styles stay independent.
			newSeries.SetPEs( ( Infragistics.UltraChart.Shared.Styles.PEList ) this.PEs.Clone( ) );

			// Each point is cloned one by one, so bound points are copied along with their time
			// and numeric values.
			foreach ( NumericTimeDataPoint dp in this.Points )
				newSeries.Points.Add( dp.Clone( ) );

			return newSeries;
		}
		#endregion // Clone

		#region On Clone
		/// <summary>
		/// Returns a clone of this instance
		/// </summary>
		/// <returns></returns>
		protected override Infragistics.UltraChart.Data.Series.ISeries OnClone()
		{
			return this.Clone();
		}
		#endregion // On Clone

		#region Data
		/// <summary>
		/// Returns an object that represents the series data appearance.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[PersistenceMode(PersistenceMode.InnerProperty),]
		public NumericTimeSeriesDataAppearance Data
		{
			get
			{
				return this._Data;
			}
			set
			{
				this._Data = value;
			}
		}
		#endregion // Data

		#region InitializeData
		/// <summary>
		/// Initializes the data appearance
		/// </summary>
		protected override void InitializeData()
		{
			base.InitializeData();

			// Only a DataTable source with a value column produces points. TimeValueColumn is not
			// checked here and is read on every row when it is set.
			if (	this.Data													!= null					&&
					this.Data.DataSource								!= null					&&
					this.Data.ValueColumn									!= null					&&
					this.Data.DataSource is DataTable							)
			{
				System.Data.DataTable dataTable = (System.Data.DataTable)this.Data.DataSource;

				// Checked once before the loop: a label column that is missing from the table
				// gives empty labels and does not throw.
				bool hasLabelColumn = this.Data.LabelColumn != null && dataTable.Columns.Contains(this.Data.LabelColumn);

				for(int idx = 0; idx < dataTable.Rows.Count; idx++)
				{
					// Deleted rows are skipped because their fields cannot be read through the
					// indexer.
					if (dataTable.Rows[idx].RowState == System.Data.DataRowState.Deleted)
						continue;

					NumericTimeDataPoint point = new NumericTimeDataPoint( );
					object val    = dataTable.Rows[idx][this.Data.ValueColumn];

					string label;

					if (hasLabelColumn)
						label = dataTable.Rows[idx][this.Data.LabelColumn].ToString();
					else
						label = "";

					// A point is empty for DBNull, null, or a SqlTypes value whose IsNull is true.
					point.Empty = val is System.DBNull || val == null || ( val is System.Data.SqlTypes.INullable && ((System.Data.SqlTypes.INullable)val).IsNull );
					point.Label =  label  ;
				
					double valAsDouble = 0.0;
					// The parse result is ignored, so an empty or unparsable value gives 0.0.
					// NumberStyles.Any with the current culture decides which formats parse.
					double.TryParse(val.ToString(), NumberStyles.Any, null, out valAsDouble);

					point.NumericValue =  valAsDouble;

					// The time comes from TimeValueColumn for every row, even when the numeric
					// value is empty.
					if (this.Data.TimeValueColumn != null)
						point.TimeValue = Infragistics.UltraChart.Data.Util.DateTimeFromObject(dataTable.Rows[idx][this.Data.TimeValueColumn]);

					// this is important - do not remove
					point.DataBound = true;

					this.Points.Add(point);
				}
			}
		}
		#endregion // InitializeData

		#region DataBind
		/// <summary>
		/// Databinds data from the datatable into the series' data appearance object.
		/// </summary>
		/// <param name="dataTable"></param>
		/// <param name="timeValueColumn"></param>
		/// <param name="valueColumn"></param>
		/// <param name="labelColumn"></param>
		public void DataBind( DataTable dataTable, string timeValueColumn, string valueColumn, string labelColumn )
		{
			// All columns are set before DataBind, which reads them when it rebuilds the points.
			this.Data.DataSource	= dataTable;
			this.Data.TimeValueColumn = timeValueColumn;
			this.Data.ValueColumn = valueColumn;
			this.Data.LabelColumn = labelColumn;
			this.DataBind();
		}
		
		/// <summary>
		/// Databinds data from the datatable into the series' data appearance object.
		/// </summary>
		/// <param name="dataTable"></param>
		/// <param name="timeValueColumn"></param>
		/// <param name="valueColumn"></param>
		public void DataBind( DataTable dataTable, string timeValueColumn, string valueColumn)
		{
			// LabelColumn is left untouched, so an earlier label setting still applies.
			this.Data.DataSource	= dataTable;
			this.Data.TimeValueColumn = timeValueColumn;
			this.Data.ValueColumn = valueColumn;

			this.DataBind();
		}

		/// <summary>
		/// Databinds data from the dataset into the series' data appearance object.
		/// </summary>
		/// <param name="dataSet"></param>
		/// <param name="tableIndex"></param>
		/// <param name="timeValueColumn"></param>
		/// <param name="valueColumn"></param>
		/// <param name="labelColumn"></param>
		public void DataBind( DataSet dataSet, int tableIndex, string timeValueColumn, string valueColumn, string labelColumn )
		{
			// No null check is made on dataSet, so a null here fails while reading Tables.
			this.Data.DataSource	= dataSet.Tables[tableIndex];
			this.Data.TimeValueColumn = timeValueColumn;
			this.Data.ValueColumn = valueColumn;
			this.Data.LabelColumn = labelColumn;

			this.DataBind();
		}

		/// <summary>
		/// Databinds data from the dataset into the series' data appearance object.
		/// </summary>
		/// <param name="dataSet"></param>
		/// <param name="tableIndex"></param>
		/// <param name="timeValueColumn"></param>
		/// <param name="valueColumn"></param>
		public void DataBind( DataSet dataSet, int tableIndex, string timeValueColumn, string valueColumn )
		{
			// No null check is made on dataSet, so a null here fails while reading Tables.
			this.Data.DataSource	= dataSet.Tables[tableIndex];
			this.Data.TimeValueColumn = timeValueColumn;
			this.Data.ValueColumn = valueColumn;

			this.DataBind();
		}
		#endregion // DataBind

	}
}
