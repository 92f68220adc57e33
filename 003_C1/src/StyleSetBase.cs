/*
 * Abstract base for named style sets. The constructor requires a non-null, non-empty name, which
 * ToString returns. Subclasses must implement Apply, CreateControl returns null unless overridden,
 * and Style is created on first access.
 */
using System;

abstract internal class StyleSetBase
{
	private string _name;

	protected StyleSetBase( string name )
	{
		if ( name == null || name.Length == 0 )
		{
			throw new ArgumentNullException( "name");
		}
		_name = name;
	}

	public abstract void Apply( System.Web.UI.Control c );

	public virtual System.Web.UI.Control CreateControl( System.Web.UI.Control ctrl )
	{ 
		return null;
	}

	public override string ToString()
	{
		return this.Name;
	}

	public string Name 
	{
		get
		{
			return _name;
		}
	}

	private System.Web.UI.WebControls.Style _style;

	public System.Web.UI.WebControls.Style Style
	{
		get
		{
			// Lazy creation means every read of Style on one instance returns the same object.
			if (_style == null )
			{
				_style = new System.Web.UI.WebControls.Style();
			}
			return _style;
		}
	}

}
