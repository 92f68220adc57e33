/*
 * Holds a grid's or band's top-level columns as a view-state-managed list, and serves as the root
 * from which the band tree is walked down to its leaf columns. Inserting a column sets its Owner
 * to this collection and subscribes to its ColumnChanged event, which is forwarded to the single
 * internal ColumnsChanged handler; removing a column undoes both. Name lookup, flat indexing and
 * view-state restore all work on leaf columns gathered by C1Band.BandTraversal, not on the top
 * level alone. RestoreViewState wraps the plain view-state load so that per-column data kept
 * outside view state survives the reload.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using C1.Util.Localization;
using C1.Web.C1WebGrid.Data;

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// A collection of <see cref="C1BaseColumn" /> objects.
	/// Also serves as the heart of the C1WebGrid tree
	/// structure.
	/// </summary>
	public class C1ColumnCollection :
		StateManagedCollection, IDataBindable, IGridComponent, ICloneable
	{
		private EventHandler mColumnChangedHandler;

		/// <summary>
		/// Order matters: CreateKnownType maps each index to the type at the same position here, so
		/// the two lists must change together.
		/// </summary>
		static readonly Type[] _knownTypes = new Type[]
		{
			typeof( C1Band ),
			typeof( C1BoundColumn ),
			typeof( C1ButtonColumn ),
			typeof( C1Column ),
			typeof( C1EditCommandColumn ),
			typeof( C1HyperLinkColumn ),
			typeof( C1TemplateColumn ),
		};

		private IList _collection;

		public C1ColumnCollection()
		{
			// Routing calls through the base class's IList implementation makes Add, Insert and
			// Remove run the insert/remove hooks below.
			_collection = this;
		}

		internal C1ColumnCollection(IGridComponent owner)
			: this()
		{
			mOwner = owner;
		}

		public C1BaseColumn this[int index]
		{
			get
			{ return ( C1BaseColumn ) _collection[index]; }
			set
			{
				_collection[index] = value;
				value.Owner = this;
			}
		}

		public virtual void Add( C1BaseColumn gridColumn )
		{
			_collection.Add( gridColumn );
		}

		// Returns column instance from collection by corresponding name
		// Generates exception in case of fail
		public C1BaseColumn ColumnByName( string name )
		{
			// Matching ignores case, and the first leaf in traversal order wins; for a bound
			// column DataField is tested before HeaderText, so "price" finds a bound column whose
			// DataField is "Price".
			string _tn = name.ToLower();
			IEnumerator<C1BaseColumn> _te = GetTreeEnumerator();
			while (_te.MoveNext()) {
				C1BoundColumn tc = _te.Current as C1BoundColumn;
				if (tc != null && tc.DataField.ToLower() == _tn) {
					return tc;
				}
				if (_te.Current.HeaderText.ToLower() == _tn) {
					return _te.Current;
				}
			}
			throw new ArgumentException(LocalizationHelper.GetString("Invalid Column Name"), "name");
		}

		/// <summary>
		/// Obtains a general-purpose enumerator that recursively iterates the
		/// collection tree, stopping only at leaf-column levels.
		/// </summary>
		/// <returns>Enumerator which returns
		/// every leaf-column node in the tree.</returns>
		public IEnumerator<C1BaseColumn> GetTreeEnumerator()
		{
			return C1Band.BandTraversal.GetColumnEnumerator( this );
		}

		public int IndexOf( C1BaseColumn col )
		{
			return _collection.IndexOf( col );
		}

		public virtual void Insert( int index, C1BaseColumn col )
		{
			_collection.Insert( index, col );
		}

		public virtual void Remove( C1BaseColumn col )
		{
			int _i = _collection.IndexOf( col );
			// Only top-level entries are searched, so a column nested inside a band is not found
			// here and causes the exception.
			if (_i < 0)
			{
				throw new ArgumentException();
			}
			RemoveAt( _i );
		}

		public void RemoveAt( int index )
		{
			_collection.RemoveAt( index );
		}

		internal void AddRange( C1ColumnCollection gridColumns )
		{
			int _count = gridColumns.Count;
			for (int _i = 0; _i < _count; ++_i)
			{
				Add( gridColumns[_i] );
			}
		}

		internal C1BaseColumn GetColumnAt( int index )
		{
			// The index counts flattened leaf columns: with bands holding 3 and 2 leaves, index 4
			// is the second band's last leaf and index 5 returns null.
			List<C1BaseColumn> _l = C1Band.BandTraversal.CollectColumns( this );
			return (index < _l.Count) ? _l[index] : null;
		}

		internal event EventHandler ColumnsChanged
		{
			add
			{
				// While a handler is attached, further subscriptions are ignored, so at most one
				// handler receives ColumnsChanged.
				if (mColumnChangedHandler == null)
				{
					mColumnChangedHandler += value;
				}
			}
			remove
			{ mColumnChangedHandler -= value; }
		}


		#region Owner
		private IGridComponent mOwner;

		internal IGridComponent Owner
		{
			get { return mOwner; }
			set { mOwner = value; }
		}

		#endregion

		IGridComponent IGridComponent.Parent
		{
			get { return Owner; }
		}

		internal C1ColumnCollection CloneCollection()
		{
			return (C1ColumnCollection) ( ( ICloneable ) this ).Clone();
		}

		internal C1WebGrid GridOwner
		{
			get
			{
				C1BaseColumn _bc = Owner as C1BaseColumn;
				// A nested collection is owned by a column (a band), so the lookup climbs through
				// it; at the top level the owner is the grid itself, and any other owner yields
				// null.
				return ( _bc != null ) ? _bc.GridOwner : Owner as C1WebGrid;
			}
		}

		internal void RestoreViewState( Object savedState )
		{
			// Saved data is keyed by each column's traverse index taken before the load, because
			// the load can change which instances sit in the tree.
			Dictionary<int, Object> tSavedCols = new Dictionary<int, object>();
			List<C1BaseColumn> _l = C1Band.BandTraversal.CollectColumns( this );
			int _count = _l.Count;
			// snapshot items to prevent enumeration exceptions
			for (int _i = 0; _i < _count; ++_i)
			{
				C1BaseColumn tc = _l[_i];
				if (tc.HasUnviewstatedData)
				{
					tSavedCols.Add( tc.TraverseIndex, tc.SaveUnviewstatedData() );
				}
			}
			( ( IStateManager ) this ).LoadViewState( savedState );
			// The leaf list is collected again since the previous list may hold instances the load
			// replaced; OriginalTraverseIndex pairs each new column with its saved entry.
			_l = C1Band.BandTraversal.CollectColumns( this );
			_count = _l.Count;
			for (int _i = 0; _i < _count; ++_i)
			{
				C1BaseColumn tc = _l[_i];
				if (tc.HasUnviewstatedData)
				{
					int tdx = tc.OriginalTraverseIndex;
					if (tSavedCols.ContainsKey( tdx ))
					{
						tc.LoadUnviewstatedData( tSavedCols[tdx] );
					}
				}
			}
		}

		// This function resets owner's for all columns.
		// This is requierd in cases when columns are
		// deleted or reordered
		internal void AssignOwners()
		{
			int cnt = Count;
			for (int i = 0; i < cnt; ++i)
			{
				// Only top-level columns are re-owned; nested columns keep the owners set by their
				// own collections.
				this[i].Owner = this;
			}
		}

		protected override object CreateKnownType( int index )
		{
			switch (index)
			{
				case 0:
					return new C1Band();
				case 1:
					return new C1BoundColumn();
				case 2:
					return new C1ButtonColumn();
				case 3:
					return new C1Column();
				case 4:
					return new C1EditCommandColumn();
				case 5:
					return new C1HyperLinkColumn();
				case 6:
					return new C1TemplateColumn();

				default:
					// Indexes outside 0 to 6 fall back to the base implementation.
					return base.CreateKnownType( index );
			}
		}

		protected override System.Type[] GetKnownTypes()
		{
			return _knownTypes;
		}

		protected override void OnClearComplete()
		{
			base.OnClearComplete();
		}

		protected override void OnInsertComplete( int index, object value )
		{
			base.OnInsertComplete( index, value );
			C1BaseColumn tObject = value as C1BaseColumn;
			if (tObject != null)
			{
				tObject.Owner = this;
				// Subscribing here and unsubscribing in OnRemoveComplete forwards change
				// notifications only from columns currently in the collection.
				tObject.ColumnChanged += new EventHandler( this.ColumnChanged );
			}
		}

		protected override void OnRemoveComplete( int index, object value )
		{
			base.OnRemoveComplete( index, value );
			C1BaseColumn tObject = value as C1BaseColumn;
			if (tObject != null)
			{
				tObject.Owner = null;
				tObject.ColumnChanged -= new EventHandler( this.ColumnChanged );
			}
		}

		protected override void SetDirtyObject( object o )
		{
			( ( C1BaseColumn ) o ).SetDirty();
		}

		object ICloneable.Clone()
		{
			// Each column is copied through its own Clone; the new collection has no Owner and no
			// ColumnsChanged handler until one is assigned.
			C1ColumnCollection cloned = new C1ColumnCollection();
			for (int i = 0; i < Count; i++)
				cloned.Add( this[i].Clone() );

			return cloned;
		}

		private void ColumnChanged( object sender, EventArgs e )
		{ OnColumnsChanged(); }

		private void OnColumnsChanged()
		{
			if (mColumnChangedHandler != null)
			{
				mColumnChangedHandler( this, EventArgs.Empty );
			}
		}

		#region IDataBindable Members

		void IDataBindable.Bind( DataItemProperty columnInfo )
		{
			C1BoundColumn col = new C1BoundColumn( columnInfo );
			// Columns created during data binding are flagged as generated.
			col.ColumnState = GridOptionSet.Generated;
			this.Add( col );
		}

		#endregion
	}
}
