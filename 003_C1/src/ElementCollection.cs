/*
 * Stores UI elements for one parent element, setting each item's parent as it is added; removal by
 * item matches on UniqueID and drops only the first match, and out-of-range indexes are ignored.
 */
using System.Collections;
using System.ComponentModel;

[DefaultProperty("Item")]
internal class ElementCollection : System.Collections.CollectionBase
{
	private UIElement	_parent;

	public ElementCollection( UIElement parent)
	{
		_parent = parent; 
	}

	public void Add( UIElement item)
	{
		item.SetParentElement(_parent);
		List.Add( item);
	}

	public void RemoveItem( UIElement item)
	{
		for(int i = 0; i < List.Count; i++)
			if( ((UIElement)List[i]).UniqueID == item.UniqueID)
			{
				RemoveItemAt( i);
				return;
			}
	}

	public void RemoveItemAt( int index)
	{
		if (index >= 0 && index < Count)
			List.RemoveAt(index);
	}

	public UIElement GetItem( int index)
	{
		return (UIElement)List[index];
	}
}
