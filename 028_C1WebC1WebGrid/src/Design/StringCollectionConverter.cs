/*
 * Provides string converters that offer fixed lists of suggestions in the property grid: format
 * strings, link targets and group header texts. The abstract base stores the list and an
 * exclusivity flag, both set by a subclass constructor through SetStandardValues. Each override
 * falls back to StringConverter when no descriptor context is supplied. All three subclasses pass
 * false, so typed values outside the list are still accepted.
 */
using System.ComponentModel;

namespace C1.Web.C1WebGrid.Design
{
    // base class for string converters that implement standard value collections
    abstract class StandardValuesConverter : StringConverter
    {
        // members
        protected StandardValuesCollection standardValues;
        protected bool valuesExclusive;

        // initialization
        protected void SetStandardValues(bool exclusive, string[] items)
        {
            // Called from each subclass constructor; until then standardValues is null and
            // GetStandardValuesSupported reports false.
            standardValues = new StandardValuesCollection(items);
            valuesExclusive = exclusive;
        }

        // implement standard value collection
        public override bool GetStandardValuesSupported(ITypeDescriptorContext ctx)
        {
            // With a null context the base StringConverter answer is used instead of the list.
            if (ctx == null) return base.GetStandardValuesSupported(ctx);
            return standardValues != null;
        }
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext ctx)
        {
            if (ctx == null) return base.GetStandardValuesExclusive(ctx);
            return valuesExclusive;
        }
        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext ctx)
        {
            if (ctx == null) return base.GetStandardValues(ctx);
            return standardValues;
        }
    }

    // specialized converters
    internal class FormatConverter : StandardValuesConverter 
    { 
        public FormatConverter()
        {
            // Composite format strings for argument 0: "{0:0.00}" renders 3.14159 as 3.14 and
            // "{0:0%}" renders 0.25 as 25%.
            SetStandardValues(false, new string[] {
                                         "{0:c}", 
                                         "{0:#}", 
                                         "{0:0}",
                                         "{0:0.00}", 
                                         "{0:#,##0.00}", 
                                         "{0:0%}", 
                                         "{0:0.00%}"
                                     });
        }
    }
    internal class TargetConverter : StandardValuesConverter 
    { 
        public TargetConverter()
        {
            // Standard HTML frame target names for a link.
            SetStandardValues(false, new string[] { 
                                         "_blank", 
                                         "_parent", 
                                         "_search", 
                                         "_self", 
                                         "_top"
                                     });
        }
    }
    internal class GroupTextConverter : StandardValuesConverter 
    { 
        public GroupTextConverter()
        {																	    
            // Suggested group header templates; the first uses arguments 0 and 1, and the second
            // wraps argument 0 in HTML bold tags.
            SetStandardValues(false, new string[] 
			{
				"{1}: {0}",
				"Summary for <b>{0}</b>",
				"Custom"
			});
        }
    }
}
