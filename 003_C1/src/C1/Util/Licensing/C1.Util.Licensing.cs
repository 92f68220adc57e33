/*
 * Defines an attribute that can be placed on an assembly or a class, more than once and without
 * being inherited, to record a product code and a product GUID, which the constructor stores and
 * two read-only properties return.
 */
using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Reflection;
using System.Resources;
using System.Web.Configuration;

namespace C1.Util.Licensing
{
	#region C1ProductInfo System.
	/// <summary>
	/// System C2 : Can mark any classes/assemblies 
	/// </summary>
	[AttributeUsage(AttributeTargets.Assembly | AttributeTargets.Class, Inherited=false, AllowMultiple=true)]
        class C1ProductInfoAttribute : Attribute
	{
		private string _productCode;
		private string _productGUID;
    	
		// Constructor:
		public C1ProductInfoAttribute(string productCode, string productGUID)
		{
			this._productCode = productCode;
			this._productGUID = productGUID;
		}
    		
		// Properties:
		public string ProductCode { get { return this._productCode; } }
		public string ProductGUID { get { return this._productGUID; } }
	}
	#endregion
}
