/// <summary>
/// Holds two ordered string tables of horizontal and vertical alignment keywords for shared lookup.
/// </summary>
internal static class AlignmentNames
{
    public static string[] HorizontalAlignValues = new string[] { "", "left", "center", "right", "justify" };
    public static string[] VerticalAlignValues = new string[] { "", "top", "middle", "bottom" };
}
