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
	/// An object that contains numeric series  appearance.
	/// </summary>
	public class NumericSeries : SeriesBase
	{
		#region Member Variables
		private NumericDataPointCollection _Points;
		private NumericSeriesDataAppearance _Data;
		#endregion // Member Variables

		#region Base Class Overrides

		#region GetDataAppearance
		/// <summary>
		/// Retrieves the series data appearance object portion of the series object.
		/// </summary>
		/// <returns></returns>
		protected override SeriesDataAppearance GetDataAppearance()
		{
			// Exposes the typed Data object through the base class's untyped accessor, so base
			// code reads the same instance that InitializeData uses.
			return this.Data;
		}
		#endregion GetDataAppearance

		#endregion // Base Class Overrides

		#region Constructor
		/// <summary>
		/// Constructs the NumericSeries.
		/// </summary>
		public NumericSeries( ) : this( null )
		{
		}

		/// <summary>
		/// Constructs the NumericSeries.
		/// </summary>
		public NumericSeries( IChartComponent chartComponent ) : base( chartComponent )
		{
			// The point collection and the data appearance both get the same chart component that
			// was passed to the base constructor.
			this._Points = new NumericDataPointCollection( chartComponent );
			this.Data = new NumericSeriesDataAppearance( chartComponent );
		}
		#endregion // Constructor
 

		#region Properties

		#region Points
		/// <summary>
		///  Returns a Infragistics.UltraChart.Data.DataPointCollection object that represents all of the data points in a single series.
		/// </summary>
		[LocalizedDescription("SR_20053_34")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[PersistenceMode(PersistenceMode.InnerProperty),]
		public NumericDataPointCollection Points
		{
			get
			{
				return this._Points;
			} 
		}
		#endregion // Points

		#region Data
		/// <summary>
		/// Returns a object that represents the series data appearance.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[PersistenceMode(PersistenceMode.InnerProperty),]
		[NotifyParentProperty(true)]
		public NumericSeriesDataAppearance Data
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

		#endregion // Properties

		#region Methods

		#region ProvidePoints
		/// <summary>
		///  Returns a Infragistics.UltraChart.Data.DataPointCollection object that represents all of the data points in a single series.
		/// </summary>
		/// <returns></returns>
		/// <remarks>If data-binding took place, this collection is <b>always</b> 
		/// empty.</remarks>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override IProvideDataPoints ProvidePoints()
		{
			return this.Points;
		}
		#endregion // ProvidePoints

		#region Clone
		/// <summary>
		/// Clones this series.
		/// </summary>
		/// <returns>A clone of this <see>NumericSeries</see> object</returns>
		public NumericSeries Clone( )
		{
			// The new series is built with a fresh points collection and data appearance, and the
			// data settings are copied into it right after this.
			NumericSeries newSeries = new NumericSeries( this.ChartComponent );

			// The data settings are copied into the clone's own NumericSeriesDataAppearance, so a
			// change to its columns or DataSource does not show in this series.
			if ( this.Data != null )
			{
				newSeries.Data.DataSource	= this.Data.DataSource;
				newSeries.Data.ValueColumn	= this.Data.ValueColumn;
				newSeries.Data.LabelColumn	= this.Data.LabelColumn;
			}
			newSeries.Key = this.Key;
			newSeries.Label = this.Label;
			newSeries.Visible = this.Visible;

			// The PE list is cloned, so style entries can be changed on the clone without touching
			// this series.
			newSeries.SetPEs( ( Infragistics.UltraChart.Shared.Styles.PEList ) this.PEs.Clone( ) );

			// Each point is cloned one by one, so points added by InitializeData are copied too,
			// including their DataBound flag.
			foreach ( NumericDataPoint dp in this.Points )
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


		#region InitializeData
		/// <summary>
		/// Initializes the appearance data using the provided data the user set on the object.
		/// </summary>
		protected override void InitializeData()
		{
			// The base step runs first, before this method adds points from the bound table.
			base.InitializeData();

			// Only a DataTable source with a value column produces points; any other source type,
			// or a null value column, leaves Points as it is.
			if (	this.Data            != null					&&
					this.Data.DataSource != null					&&
					this.Data.ValueColumn  != null					&&
					this.Data.DataSource is DataTable	)
			{
				System.Data.DataTable dataTable = (System.Data.DataTable)this.Data.DataSource;

				for(int idx = 0; idx < dataTable.Rows.Count; idx++)
				{
					NumericDataPoint point = new NumericDataPoint( );
					// Deleted rows are skipped because reading their fields through the indexer
					// throws; skipped rows add no point.
					if (	dataTable.Rows[idx].RowState != System.Data.DataRowState.Deleted	) 
					{
						object val    = dataTable.Rows[idx][this.Data.ValueColumn];
						
						string label  = "" ;
						// Only null is checked here, so a label column name that is not in the
						// table throws when it is read.
						if ( this.Data.LabelColumn != null )
							label = dataTable.Rows[idx][this.Data.LabelColumn].ToString();

						// A point is empty when the value is DBNull, null, or a SqlTypes value
						// whose IsNull is true.
						point.Empty = val is System.DBNull || val == null || ( val is System.Data.SqlTypes.INullable && ((System.Data.SqlTypes.INullable)val).IsNull );
						point.Label =  label  ;
				

						double valAsDouble = 0.0;
						// The TryParse result is ignored, so text that does not parse leaves the
						// value at 0.0. For example "12.5" gives 12.5, and an empty cell gives 0.0
						// together with Empty set to true. Because NumberStyles.Any is used and
						// the provider is null, the current culture decides the separators, and
						// currency symbols and thousands separators are accepted.
						double.TryParse(val.ToString(), NumberStyles.Any, null, out valAsDouble);

						point.Value =  valAsDouble;

						
						// this is important - do not remove
						point.DataBound = true;

						this.Points.Add(point);
					}
				}
			}
		}
		#endregion // InitializeData

		#region DataBind
		/// <summary>
		/// Databinds data from the datatable provided into the series' data appearance object.
		/// </summary>
		/// <param name="dataTable"></param>
		/// <param name="valueColumn"></param>
		/// <param name="labelColumn"></param>
		public void DataBind( DataTable dataTable, string valueColumn, string labelColumn )
		{
			// The columns are assigned before DataBind runs, because DataBind reads them through
			// InitializeData.
			this.Data.DataSource	= dataTable;
			this.Data.ValueColumn	= valueColumn;
			this.Data.LabelColumn	= labelColumn;
			this.DataBind();
		}
		
		/// <summary>
		/// Databinds data from the datatable provided into the series' data appearance object.
		/// </summary>
		/// <param name="dataTable"></param>
		/// <param name="valueColumn"></param>
		public void DataBind( DataTable dataTable, string valueColumn )
		{
			// LabelColumn is left as it was, so any label column set earlier is still used.
			this.Data.DataSource	= dataTable;
			this.Data.ValueColumn	= valueColumn;

			this.DataBind();
		}

		/// <summary>
		/// Databinds data from the dataset provided into the series' data appearance object.
		/// </summary>
		/// <param name="dataSet"></param>
		/// <param name="tableIndex"></param>
		/// <param name="valueColumn"></param>
		/// <param name="labelColumn"></param>
		public void DataBind( DataSet dataSet, int tableIndex, string valueColumn, string labelColumn )
		{
			// A null dataSet fails here with a named argument exception and not later inside
			// Tables.
			if (dataSet == null)
				throw new ArgumentNullException("dataSet");

			// An out-of-range tableIndex throws from Tables before any column is changed.
			this.Data.DataSource	= dataSet.Tables[tableIndex];
			this.Data.ValueColumn	= valueColumn;
			this.Data.LabelColumn	= labelColumn;

			this.DataBind();
		}

		/// <summary>
		/// Databinds data from the dataset provided into the series' data appearance object.
		/// </summary>
		/// <param name="dataSet"></param>
		/// <param name="tableIndex"></param>
		/// <param name="valueColumn"></param>
		public void DataBind( DataSet dataSet, int tableIndex, string valueColumn )
		{
			if (dataSet == null)
				throw new ArgumentNullException("dataSet");

			this.Data.DataSource	= dataSet.Tables[tableIndex];
			this.Data.ValueColumn	= valueColumn;

			this.DataBind();
		}
		#endregion // DataBind


		#endregion // Methods

	}
}
