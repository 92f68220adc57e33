/*
 * Accumulates running statistics over a stream of cell strings so a grid column aggregate can be
 * shown as a number, a date or a string. Each call to Add feeds one value into three parallel
 * tracks: date min/max while every value so far has parsed as a date, string min/max by
 * culture-sensitive comparison, and numeric sum, sum of squares, min and max for values
 * ParseNumber accepts. GetValue derives the numeric aggregates from those totals. FormatValue
 * picks the numeric track first, then dates, then strings, to produce display text. Being a
 * struct, its state lives only in the copy Add is called on.
 */
using System;
using System.Web.UI;

namespace C1.Web.C1WebGrid
{
	internal struct AggregateStats
	{
		private double _sumOfSquares;
		private double _sumOfValues;
		/// <summary>
		/// Count of values that parsed as numbers; it is a double so the average and variance
		/// divisions below stay floating point.
		/// </summary>
		private double _countOfValues;

		private double _maxValue;
		private double _minValue;

		/// <summary>
		/// _countRows counts every non-empty value passed to Add; _countDateRows counts dates and
		/// equals _countRows only while no value has failed date parsing.
		/// </summary>
		private double _countRows;
		private double _countDateRows;

		private string _stringMin;
		private string _stringMax;

		private DateTime _dateMin;
		private DateTime _dateMax;


		public string FormatString;

		public bool HasNumericValues
		{
			get
			{
				return _countOfValues > 0;
			}
		}

		public void Add(string val)
		{
			if (val != null && val.Length > 0)
			{
				#region Dates
				// Dates are tried only while every earlier value was a date; one failure sets
				// _countDateRows to 0 while _countRows keeps growing, so the two never match again
				// and date tracking stops for good.
				if (_countDateRows == _countRows)
				{
					try
					{
						DateTime datetime = DateTime.Parse(val);

						// _countRows is still 0 for the first value here, so that value seeds both
						// date bounds.
						if ((_countRows == 0) || (datetime < _dateMin))
						{
							_dateMin = datetime;
						}

						if ((_countRows == 0) || (datetime > _dateMax))
						{
							_dateMax = datetime;
						}

						_countDateRows++;
					}
					catch
					{
						_countDateRows = 0;
					}
				}
				_countRows++;
				#endregion

				#region min-max strings
				if ((_stringMin == null) || (string.Compare(val, _stringMin) < 0))
				{
					_stringMin = val;
				}
				if ((_stringMax == null) || (string.Compare(val, _stringMax) > 0))
				{
					_stringMax = val;
				}
				#endregion

				#region Numbers
				double parsedValue = ParseNumber(val);

				// Non-numeric text still counts toward Count and the string and date bounds, but
				// adds nothing to the numeric totals.
				if (double.IsNaN(parsedValue))
				{
					return;
				}

				// Seeding min and max from the first number keeps the default 0 out of them.
				if (_countOfValues == 0)
					_minValue = _maxValue = parsedValue;

				_countOfValues++;

				_sumOfSquares += parsedValue * parsedValue;
				_sumOfValues += parsedValue;

				if (parsedValue < _minValue)
				{
					_minValue = parsedValue;
				}
				if (parsedValue > _maxValue)
				{
					_maxValue = parsedValue;
				}
				#endregion
			}
		}

		public static double ParseNumber(string str)
		{
			// A trailing percent sign scales the result: "50%" parses as 50 and returns 0.5.
			bool strHasPercent = str.EndsWith("%");

			if (strHasPercent)
			{
				str = str.Substring(0, str.Length - 1);
			}

			double v1;

			// NumberStyles.Any with a null provider uses the current culture, so thousands
			// separators, currency symbols and exponents are accepted; a failed parse returns NaN,
			// which Add treats as non-numeric.
			if (!Double.TryParse(str, System.Globalization.NumberStyles.Any, null, out v1)) // same parser settings as Parse() uses without exceptions overhead
			{
				return double.NaN;
			}
			else if (strHasPercent)
			{
				v1 /= 100.0;
			}

			return v1;
		}

		public double GetValue(AggregateEnum aggregate)
		{
			switch (aggregate)
			{
				case AggregateEnum.Sum:
					return _sumOfValues;

				case AggregateEnum.Count:
					// Count is all non-empty values, numeric or not.
					return _countRows;
				case AggregateEnum.Average:
					return _countOfValues == 0.0 ? 0.0 : (_sumOfValues / this._countOfValues);

				case AggregateEnum.Max:
					return _maxValue;

				case AggregateEnum.Min:
					return _minValue;

				case AggregateEnum.VarPop:
					{
						// Population variance is the mean of squares minus the squared mean:
						// values 2 and 4 give sums 6 and 20, mean 3, and 20/2 - 9 = 1.
						if (_countOfValues <= 1)
						{
							return 0.0;
						}
						double temp = _sumOfValues / _countOfValues;
						temp = _sumOfSquares / _countOfValues - temp * temp;
						return temp;
					}

				case AggregateEnum.StdPop:
					{
						if (_countOfValues <= 1)
						{
							return 0.0;
						}

						return Math.Sqrt(GetValue(AggregateEnum.VarPop));
					}

				case AggregateEnum.Var:
					{
						if (_countOfValues <= 1)
						{
							return 0.0;
						}

						// Sample variance rescales the population variance by n/(n-1): for 2 and 4
						// this is 1 * 2 / 1 = 2, so Std is the square root of 2.
						return GetValue(AggregateEnum.VarPop) * _countOfValues / (_countOfValues - 1);
					}

				case AggregateEnum.Std:
					{
						if (_countOfValues <= 1)
						{
							return 0.0;
						}

						return Math.Sqrt(GetValue(AggregateEnum.Var));
					}
			}
			// Any other aggregate, including None, Custom and Percent, yields 0.
			return .0;
		}

		public string FormatValue(AggregateEnum aggregate)
		{
			if (_countOfValues > 0)
			{
				//if we actually have numeric aggregates
				string dataStr = FormatString;

				if (dataStr == null || dataStr.Length == 0)
				{
					dataStr = "{0:#,##0.00}";
				}

				// Count ignores FormatString and prints as a plain number.
				if (aggregate == AggregateEnum.Count)
				{
					dataStr = "{0}";
				}

				return String.Format(dataStr, GetValue(aggregate));
			}
			else if (_countDateRows > 0)
			{
				//dates
				string dataStr = FormatString;

				if (dataStr == null || dataStr.Length == 0)
				{
					dataStr = "{0:d}";
				}

				// The date track is reached only when no value was numeric and every value parsed
				// as a date; only Max, Min and Count have a date form, and the rest fall through
				// to an empty string.
				switch (aggregate)
				{
					case AggregateEnum.Max:
						return String.Format(dataStr, _dateMax);
					case AggregateEnum.Min:
						return String.Format(dataStr, _dateMin);
					case AggregateEnum.Count:
						return _countDateRows.ToString();
				}
			}
			else if (_countRows > 0)
			{
				//strings
				switch (aggregate)
				{
					case AggregateEnum.Max:
						return _stringMax;
					case AggregateEnum.Min:
						return _stringMin;
					case AggregateEnum.Count:
						return _countRows.ToString();
				}
			}
			// Returned when nothing non-empty was added or the chosen track has no form for this
			// aggregate.
			return string.Empty;
		}
	}
}
