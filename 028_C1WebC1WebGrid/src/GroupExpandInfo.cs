/*
 * Describes one group's row range, expanded state, header or footer position and aggregate value,
 * with -1 meaning unset for the numeric fields. Contains tests whether one range nests in another,
 * and ToString renders the range as start-end. The nested TypeConverter turns an instance to and
 * from a string that carries only Expanded.
 */
using System.ComponentModel;

namespace C1.Web.C1WebGrid
{
	[TypeConverter(typeof(GroupExpandInfo.GroupExpandInfoConverter))]
	internal class GroupExpandInfo
	{
		/// <summary>
		/// True when rowThis lies inside rowThat with inclusive bounds: 4..6 is inside 3..9, and a
		/// range contains itself.
		/// </summary>
		public static bool Contains(GroupExpandInfo rowThis, GroupExpandInfo rowThat)
		{
			return rowThis.StartIndex >= rowThat.StartIndex &&
				rowThis.EndIndex <= rowThat.EndIndex;
		}

		public double Ratio = -1;
		public int EndIndex = -1;
		public int StartIndex = -1;
		/// <summary>
		/// FindNearestAggregate skips entries whose AggregateValue is still -1.
		/// </summary>
		public double AggregateValue = -1;
	    public bool Expanded;
	    public GroupPositionEnum Position = GroupPositionEnum.None;

        public GroupExpandInfo()
        {

        }

        public GroupExpandInfo(bool expanded)
        {
            Expanded = expanded;
        }


        public GroupExpandInfo(bool expanded, int header, int footer, double offset, GroupPositionEnum position)
        {
            Expanded = expanded;
            StartIndex = header;
            EndIndex = footer;
            AggregateValue = offset;
            Position = position;
        }

        #region converter

        #region groupRow converter
        internal class GroupExpandInfoConverter : TypeConverter
        {
            public GroupExpandInfoConverter()
            {
            }

            public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
            {
                return (sourceType == typeof(string) || base.CanConvertFrom(context, sourceType));
            }

            public override bool CanConvertTo(ITypeDescriptorContext context, System.Type destinationType)
            {
                return base.CanConvertTo(context, destinationType);
            }

            public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
            {
                if (value is string)
                {
                    return FromText((string)value);
                }
                return base.ConvertFrom(context, culture, value);
            }

            public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
            {
                if (destinationType == typeof(System.String))
                {
                    return ToText((GroupExpandInfo)value);
                }
                return base.ConvertTo(context, culture, value, destinationType);
            }

            /// <summary>
            /// Only Expanded survives a round trip: FromText rebuilds through the one-argument
            /// constructor, so the indices and AggregateValue come back as -1 and Position as None,
            /// and bool.Parse rejects any text other than true or false.
            /// </summary>
            public static string ToText(GroupExpandInfo value)
            {
                return value.Expanded.ToString();
            }


            public static GroupExpandInfo FromText(string value)
            {
                return new GroupExpandInfo(bool.Parse(value));
            }
        }
        #endregion

        public override string ToString()
        {
            // Gives, for example, 3-9; an unset range prints as -1--1.
            return StartIndex.ToString() + "-" + EndIndex;
        }

        #endregion
    }
}
