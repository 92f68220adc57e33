// Stand-in for the base types of the UltraChart library (not served by any registry) that part 029's
// series classes build on: only the members they call. A plain data model, no chart engine.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Globalization;
using Infragistics.UltraChart.Data.Series;
using Infragistics.UltraChart.Resources;

namespace Infragistics.UltraChart.Resources
{
	/// <summary>The chart that owns a series; the series only hand it on.</summary>
	public interface IChartComponent { }
}

namespace Infragistics.UltraChart.Data.Series
{
	public interface ISeries { }

	/// <summary>A series' point collection; data binding first drops the points it bound before.</summary>
	public interface IProvideDataPoints
	{
		void RemoveDataBoundPoints();
	}

	public abstract class SeriesDataAppearance
	{
		protected SeriesDataAppearance(IChartComponent chartComponent) { }

		public object DataSource { get; set; }
		public string LabelColumn { get; set; }
	}
}

namespace Infragistics.UltraChart.Data
{
	public static class Util
	{
		public static DateTime DateTimeFromObject(object value)
		{
			if (value == null || value is DBNull)
				return DateTime.MinValue;
			return Convert.ToDateTime(value, CultureInfo.CurrentCulture);
		}
	}
}

namespace Infragistics.UltraChart.Resources.Appearance
{
	using Infragistics.UltraChart.Shared.Styles;

	public abstract class SeriesBase : ISeries
	{
		private PEList _PEs = new PEList();

		protected SeriesBase(IChartComponent chartComponent)
		{
			ChartComponent = chartComponent;
			Key = "";
			Label = "";
			Visible = true;
		}

		public IChartComponent ChartComponent { get; private set; }
		public string Key { get; set; }
		public string Label { get; set; }
		public bool Visible { get; set; }
		public PEList PEs { get { return _PEs; } }

		public void SetPEs(PEList pes) { _PEs = pes; }

		protected abstract SeriesDataAppearance GetDataAppearance();
		public abstract IProvideDataPoints ProvidePoints();
		protected abstract ISeries OnClone();

		/// <summary>Drops the points of an earlier binding; the series then add the new ones.</summary>
		protected virtual void InitializeData()
		{
			ProvidePoints().RemoveDataBoundPoints();
		}

		public void DataBind()
		{
			InitializeData();
		}
	}

	public abstract class DataPoint
	{
		public string Label { get; set; }
		public bool Empty { get; set; }
		public bool DataBound { get; set; }
	}

	public class NumericDataPoint : DataPoint
	{
		public double Value { get; set; }
		public NumericDataPoint Clone() { return (NumericDataPoint)MemberwiseClone(); }
	}

	public class NumericTimeDataPoint : DataPoint
	{
		public double NumericValue { get; set; }
		public DateTime TimeValue { get; set; }
		public NumericTimeDataPoint Clone() { return (NumericTimeDataPoint)MemberwiseClone(); }
	}

	public class DataPointCollection<T> : Collection<T>, IProvideDataPoints where T : DataPoint
	{
		public DataPointCollection(IChartComponent chartComponent) { }

		public void RemoveDataBoundPoints()
		{
			for (int i = Count - 1; i >= 0; i--)
				if (this[i].DataBound)
					RemoveAt(i);
		}
	}

	public class NumericDataPointCollection : DataPointCollection<NumericDataPoint>
	{
		public NumericDataPointCollection(IChartComponent chartComponent) : base(chartComponent) { }
	}

	public class NumericTimeDataPointCollection : DataPointCollection<NumericTimeDataPoint>
	{
		public NumericTimeDataPointCollection(IChartComponent chartComponent) : base(chartComponent) { }
	}
}

namespace Infragistics.UltraChart.Shared.Styles
{
	/// <summary>A series' paint elements (fills, strokes); a clone is a list of its own.</summary>
	public class PEList : List<object>, ICloneable
	{
		public object Clone()
		{
			PEList copy = new PEList();
			copy.AddRange(this);
			return copy;
		}
	}
}

namespace Infragistics.Win.UltraWinChart
{
	public enum PersistenceMode { Attribute, InnerProperty }

	[AttributeUsage(AttributeTargets.Property)]
	public sealed class PersistenceModeAttribute : Attribute
	{
		public PersistenceModeAttribute(PersistenceMode mode) { Mode = mode; }
		public PersistenceMode Mode { get; private set; }
	}

	/// <summary>A description named by its resource key.</summary>
	public sealed class LocalizedDescriptionAttribute : DescriptionAttribute
	{
		public LocalizedDescriptionAttribute(string key) : base(key) { }
	}
}

// Namespaces that 029's files import but take nothing from; an assembly holds a namespace only with a type in it.
namespace Infragistics.UltraChart.Core { internal static class NamespaceHolder { } }
namespace Infragistics.UltraChart.Version { internal static class NamespaceHolder { } }
namespace Infragistics.UltraChart.Shared.Serialization { internal static class NamespaceHolder { } }
