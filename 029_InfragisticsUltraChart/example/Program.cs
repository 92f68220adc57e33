// Example for part 029: binds a table of rentals to a numeric and a numeric time series and prints the
// chart points, then a clone. Run: mono 029_InfragisticsUltraChart/example/bin/Debug/net48/ChartExample.exe
using System;
using System.Data;
using Infragistics.UltraChart.Resources.Appearance;

static class Program
{
	static void Main()
	{
		DataTable rentals = new DataTable("Rentals");
		rentals.Columns.Add("Month", typeof(DateTime));
		rentals.Columns.Add("Article", typeof(string));
		rentals.Columns.Add("Amount", typeof(string));
		rentals.Rows.Add(new DateTime(2024, 1, 1), "Beamer", "120.5");
		rentals.Rows.Add(new DateTime(2024, 2, 1), "Zelt", DBNull.Value);
		rentals.Rows.Add(new DateTime(2024, 3, 1), "Tisch", "980");

		NumericSeries amounts = new NumericSeries();
		amounts.Label = "Amount per article";
		amounts.DataBind(rentals, "Amount", "Article");
		foreach (NumericDataPoint p in amounts.Points)
			Console.WriteLine("{0}: {1}{2}", p.Label, p.Value, p.Empty ? " (empty)" : "");

		NumericTimeSeries months = new NumericTimeSeries();
		months.DataBind(rentals, "Month", "Amount");
		foreach (NumericTimeDataPoint p in months.Points)
			Console.WriteLine("{0:yyyy-MM}: {1}", p.TimeValue, p.NumericValue);

		NumericSeries copy = amounts.Clone();
		Console.WriteLine("Clone \"{0}\": {1} points", copy.Label, copy.Points.Count);
	}
}
