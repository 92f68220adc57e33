/*
 * Binds NumericSeries and NumericTimeSeries from a DataTable or a DataSet and checks the points,
 * labels and empty flags this produces. Other tests check the exceptions for missing columns or a
 * null DataSet, and that clones keep their settings and points but do not share them with the
 * source. Rentals gives each test a fresh table with a null amount, an unparsable amount and a
 * deleted row.
 */
using System;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Threading;
using Infragistics.UltraChart.Resources.Appearance;
using Xunit;

public class SeriesTests
{
	/// <summary>
	/// xUnit builds a new instance for each test, so every test runs with the invariant culture and
	/// "120.5" parses with a dot.
	/// </summary>
	public SeriesTests() { Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture; }

	/// <summary>
	/// The last row is accepted and then deleted, so it stays in the table in the Deleted state,
	/// and binding has to skip it.
	/// </summary>
	static DataTable Rentals()
	{
		DataTable t = new DataTable();
		t.Columns.Add("Month", typeof(DateTime));
		t.Columns.Add("Article", typeof(string));
		t.Columns.Add("Amount", typeof(string));
		t.Rows.Add(new DateTime(2024, 1, 1), "Beamer", "120.5");
		t.Rows.Add(new DateTime(2024, 2, 1), "Zelt", DBNull.Value);
		t.Rows.Add(new DateTime(2024, 3, 1), "Tisch", "n/a");
		t.Rows.Add(new DateTime(2024, 4, 1), "Gone", "1");
		t.AcceptChanges();
		t.Rows[3].Delete();
		return t;
	}

	[Fact]
	public void NumericSeries_DataBind_OnePointPerLiveRow()
	{
		NumericSeries s = new NumericSeries();
		s.DataBind(Rentals(), "Amount", "Article");
		// Binding twice still gives three points, so a second bind replaces the points instead of
		// adding to them.
		s.DataBind(Rentals(), "Amount", "Article");

		Assert.Equal(new[] { "Beamer", "Zelt", "Tisch" }, s.Points.Select(p => p.Label));
		Assert.Equal(new[] { 120.5, 0.0, 0.0 }, s.Points.Select(p => p.Value));
		// Both the null and the unparsable amount become 0, but only the null one marks its point
		// Empty.
		Assert.Equal(new[] { false, true, false }, s.Points.Select(p => p.Empty));
		Assert.All(s.Points, p => Assert.True(p.DataBound));
	}

	[Fact]
	public void NumericTimeSeries_DataBind_FromDataSetTable()
	{
		DataSet ds = new DataSet();
		ds.Tables.Add(Rentals());
		NumericTimeSeries s = new NumericTimeSeries();
		// The table is picked from the DataSet by index 0.
		s.DataBind(ds, 0, "Month", "Amount", "Article");

		Assert.Equal(new[] { 1, 2, 3 }, s.Points.Select(p => p.TimeValue.Month));
		Assert.Equal(new[] { 120.5, 0.0, 0.0 }, s.Points.Select(p => p.NumericValue));
		Assert.Equal("Zelt", s.Points[1].Label);
	}

	[Fact]
	public void DataBind_MissingColumnsAndDataSet()
	{
		Assert.Throws<ArgumentException>(() => new NumericSeries().DataBind(Rentals(), "Price"));
		Assert.Throws<ArgumentException>(() => new NumericSeries().DataBind(Rentals(), "Amount", "Name"));
		Assert.Throws<ArgumentException>(() => new NumericTimeSeries().DataBind(Rentals(), "Day", "Amount"));
		// A missing value, label or time column throws ArgumentException, and a null DataSet
		// throws ArgumentNullException.
		Assert.Throws<ArgumentNullException>(() => new NumericSeries().DataBind((DataSet)null, 0, "Amount"));

		// The time series checks its label column once and leaves labels empty.
		NumericTimeSeries s = new NumericTimeSeries();
		// A missing label column does not throw here; every point just gets an empty label.
		s.DataBind(Rentals(), "Month", "Amount", "Name");
		Assert.All(s.Points, p => Assert.Equal("", p.Label));
	}

	[Fact]
	public void Clone_EqualAndIndependent()
	{
		NumericSeries s = new NumericSeries { Key = "k", Label = "Amount", Visible = false };
		s.PEs.Add("red");
		s.DataBind(Rentals(), "Amount", "Article");
		// The clone gets copies of the points, the PEs list and the Data settings, so the changes
		// below leave the source unchanged.
		NumericSeries c = s.Clone();
		c.Points[0].Value = 7;
		c.PEs.Add("blue");
		c.Data.ValueColumn = "Article";

		Assert.Equal(new object[] { "k", "Amount", false, 3 }, new object[] { c.Key, c.Label, c.Visible, c.Points.Count });
		Assert.Equal(120.5, s.Points[0].Value);
		Assert.Single(s.PEs);
		Assert.Equal("Amount", s.Data.ValueColumn);

		NumericTimeSeries t = new NumericTimeSeries();
		t.DataBind(Rentals(), "Month", "Amount");
		NumericTimeSeries tc = t.Clone();
		tc.Points[2].TimeValue = DateTime.MinValue;
		tc.Data.TimeValueColumn = "Article";
		// The time-series clone has the same values, and changing its point time or its time
		// column does not reach the source.
		Assert.Equal(t.Points.Select(p => p.NumericValue), tc.Points.Select(p => p.NumericValue));
		Assert.Equal(3, t.Points[2].TimeValue.Month);
		Assert.Equal("Month", t.Data.TimeValueColumn);
	}
}
