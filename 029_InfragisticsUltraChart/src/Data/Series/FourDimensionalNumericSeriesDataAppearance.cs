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
	/// An object that contains four dimensional numeric data series appearance
	/// </summary>
	public class FourDimensionalNumericSeriesDataAppearance : SeriesDataAppearance
	{
		#region Constructor
		/// <summary>
		/// Constructs a four dimensional numeric series appearance object.
		/// </summary>
		public FourDimensionalNumericSeriesDataAppearance( ) : this( null )
		{
		}

		/// <summary>
		/// Constructs a four dimensional numeric series appearance object.
		/// </summary>
		public FourDimensionalNumericSeriesDataAppearance( IChartComponent chartComponent ) : base( chartComponent )
		{
		}
		#endregion // Constructor
 
		#region Member Variables

		/// <summary>
		/// Each column name starts as an empty string, which matches both the DefaultValue("")
		/// attribute on its property and the value its Reset method restores, so a new object
		/// serializes nothing for the four columns.
		/// </summary>
		private string _ValueWColumn = "";
		private  string _ValueXColumn = "";
		private  string _ValueYColumn = "";
		private string _ValueZColumn = "";

		#endregion // Member Variables		

		#region Properties

		#region ValueWColumn
		/// <summary>
		/// Gets/sets the column name from the data source to get the data value for the fourth dimension for position W.
		/// </summary>
		/// <remarks>
		/// <p class="body">It is required that the DataSource have a table with a column 
		/// whose name matches this column name.   If the ValueWColumn refers to a column
		/// and that column contains a data type that is not numeric, an exception is thrown.</p>
		/// </remarks>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesNumericDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		[DefaultValue("")]
		public string ValueWColumn
		{
			get
			{
				// Returns whatever was last assigned, including null, since the setter does not
				// replace null with an empty string.
				return _ValueWColumn;
			}
			set
			{
				// Stored as given, with no check that the table has such a column or that the
				// column is numeric.
				_ValueWColumn = value;
			}
		}

		#region ShouldSerializeValueWColumn
		/// <summary>
		/// This method is used at design time to determine if the component should serialize it's state.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeValueWColumn()
		{
			// Both null and the empty string count as unset, so neither is written by the designer
			// serializer.
			return this.ValueWColumn != null && this.ValueWColumn.Length > 0;
		}
		#endregion // ShouldSerializeValueWColumn

		#region ResetValueWColumn
		/// <summary>
		/// This method is used at design time as the mechanism to explicitly clear a value set on the property.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void ResetValueWColumn()
		{
			// Restores the same empty string the field starts with, so ShouldSerializeValueWColumn
			// returns false after a reset.
			this.ValueWColumn = "";
		}
		#endregion // ResetValueWColumn

		#endregion // ValueWColumn

		#region ValueXColumn
		/// <summary>
		/// Gets/sets the column name from the data source to get the data value for the first dimension for position X.
		/// </summary>
		/// <remarks>
		/// <p class="body">It is required that the DataSource have a table with a column 
		/// whose name matches this column name.   If the ValueXColumn refers to a column
		/// and that column contains a data type that is not numeric, an exception is thrown.</p>
		/// </remarks>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesNumericDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		[DefaultValue("")]
		public string ValueXColumn
		{
			get
			{
				return _ValueXColumn;
			}
			set
			{
				_ValueXColumn = value;
			}
		}

		#region ShouldSerializeValueXColumn
		/// <summary>
		/// This method is used at design time to determine if the component should serialize it's state.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeValueXColumn()
		{
			// Null and empty both count as unset, which keeps the designer from writing a blank X
			// column name.
			return this.ValueXColumn != null && this.ValueXColumn.Length > 0;
		}
		#endregion // ShouldSerializeValueXColumn

		#region ResetValueXColumn
		/// <summary>
		/// This method is used at design time as the mechanism to explicitly clear a value set on the property.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void ResetValueXColumn()
		{
			// Matches the field's initial value, so a reset X column is no longer serialized.
			this.ValueXColumn = "";
		}
		#endregion // ResetValueXColumn

		#endregion // ValueXColumn

		#region ValueYColumn
		/// <summary>
		/// Gets/sets the column name from the data source to get the data value for the second dimension for position Y.
		/// </summary>
		/// <remarks>
		/// <p class="body">It is required that the DataSource have a table with a column 
		/// whose name matches this column name.   If the ValueYColumn refers to a column
		/// and that column contains a data type that is not numeric, an exception is thrown.</p>
		/// </remarks>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesNumericDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		[DefaultValue("")]
		public string ValueYColumn
		{
			get
			{
				return _ValueYColumn;
			}
			set
			{
				_ValueYColumn = value;
			}
		}

		#region ShouldSerializeValueYColumn
		/// <summary>
		/// This method is used at design time to determine if the component should serialize it's state.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeValueYColumn()
		{
			// Null and empty both count as unset, which keeps the designer from writing a blank Y
			// column name.
			return this.ValueYColumn != null && this.ValueYColumn.Length > 0;
		}
		#endregion // ShouldSerializeValueYColumn

		#region ResetValueYColumn
		/// <summary>
		/// This method is used at design time as the mechanism to explicitly clear a value set on the property.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void ResetValueYColumn()
		{
			// Matches the field's initial value, so a reset Y column is no longer serialized.
			this.ValueYColumn = "";
		}
		#endregion // ResetValueYColumn

		#endregion // ValueYColumn

		#region ValueZColumn

		/// <summary>
		/// Gets/sets the column name from the data source to get the data value for the third dimension for position Z.
		/// </summary>
		/// <remarks>
		/// <p class="body">It is required that the DataSource have a table with a column 
		/// whose name matches this column name.   If the ValueZColumn refers to a column
		/// and that column contains a data type that is not numeric, an exception is thrown.</p>
		/// </remarks>
		[Editor("Infragistics.UltraChart.Resources.Editor.SeriesNumericDataColumnEditor, Pelvalio.Win.UltraChart.v9.1.Design, Version=9.1.20091.2050, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb", typeof(System.Drawing.Design.UITypeEditor))]
		[DefaultValue("")]
		public string ValueZColumn
		{
			get
			{
				return _ValueZColumn;
			}
			set
			{
				_ValueZColumn = value;
			}
		}

		#region ShouldSerializeValueZColumn
		/// <summary>
		/// This method is used at design time to determine if the component should serialize it's state.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected virtual bool ShouldSerializeValueZColumn()
		{
			// Null and empty both count as unset, which keeps the designer from writing a blank Z
			// column name.
			return this.ValueZColumn != null && this.ValueZColumn.Length > 0;
		}
		#endregion // ShouldSerializeValueZColumn

		#region ResetValueZColumn
		/// <summary>
		/// This method is used at design time as the mechanism to explicitly clear a value set on the property.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void ResetValueZColumn()
		{
			// Matches the field's initial value, so a reset Z column is no longer serialized.
			this.ValueZColumn = "";
		}
		#endregion // ResetValueZColumn

		#endregion // ValueZColumn

		#endregion // Properties
	}
}
