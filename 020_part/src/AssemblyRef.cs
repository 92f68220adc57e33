/*
 * Holds compile-time string constants for the designer assembly's name, product, description,
 * build configuration and resource base name, deriving several from one shared prefix.
 */
using System.Reflection;
using System.Resources;
using System.Security.Permissions;

using Infragistics.Shared;

/// <summary>
/// Every member is const, so callers compile these values in directly and must be rebuilt to see
/// any change.
/// </summary>
internal class AssemblyRef
{
	// resource base name
	public const string BaseResourceName = "Infragistics.Win.UltraWinTree.Design.strings";

	// assembly prefix
	private const string AssemblyPrefix = "Infragistics2";

	// assembly name
	internal const string AssemblyName = AssemblyPrefix + ".Win.UltraWinTree.v6.3.Design";

	// product name
	internal const string AssemblyProduct = AssemblyPrefix + ".Win.UltraWinTree";

	// assembly description
    internal const string AssemblyDescriptionBase = "Infragistics UltraTree control designer library";

	// Configuration
	internal const string Configuration = 
		
		
		
		
        "Release";

	// version suffix
	internal const string ProductTitleSuffix = 
		
		
		
		
		"";
}
