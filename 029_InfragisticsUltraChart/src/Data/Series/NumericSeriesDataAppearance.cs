#region Using directives

using System;
using System.ComponentModel;
using System.Drawing.Design;

using Infragistics.UltraChart.Core;
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Shared.Styles;
using Infragistics.UltraChart.Version;
using Infragistics.Win.UltraWinChart;

#endregion // Using directives

namespace Infragistics.UltraChart.Data.Series
{
	/// <summary>
	/// An object that contains numeric series data appearance
	/// </summary>
	public class NumericSeriesDataAppearance : SeriesDataAppearance
	{
		#region Constructor
		/// <summary>
		/// Constructs the object
		/// </summary>
		public NumericSeriesDataAppearance( ) : this( null )
		{
		}

		/// <summary>
		/// Constructs the object
		/// </summary>
		public NumericSeriesDataAppearance( IChartComponent chartComponent ) : base( chartComponent )
		{
		}
		#endregion // Constructor
 
		#region Member Variables
		/// <summary>
		/// Starts as null, which matches the DefaultValue(null) attribute and means no value
		/// column, so InitializeData adds no points.
		/// </summary>
		private string _ValueColumn;
		#endregion // Member Variables

		#region Properties

		#region ValueColumn
		/// <summary>
		/// Gets/sets the column name from the <see cref="DataSeries.DataSource"/> to get the <see cref="NumericSeries.Points"/> <see cref="NumericDataPoint.Value"/>.
		/// </summary>
		/// <remarks>
		/// <p class="body">It is required that the DataSource have a table with a column 
		/// whose name matches this column name.   If the ValueColumn refers to a column
		/// and that column contains a data type that is not numeric, an exception is thrown.</p>
		/// </remarks>
		[NotifyParentProperty(true)]
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesNumericDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[PersistenceMode( PersistenceMode.Attribute ),]
		[DefaultValue(null)]
		public string ValueColumn
		{
			get
			{
				return this._ValueColumn;
			}
			set
			{
				// Stored as given; the column is only looked up, and can only fail, when
				// InitializeData reads the rows.
				this._ValueColumn = value;
			}
		}
		#endregion // ValueColumn

 		#endregion // Properties
	}
}
