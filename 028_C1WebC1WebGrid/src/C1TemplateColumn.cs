/*
 * Grid column whose cells are built from ASP.NET templates rather than from bound text. When a
 * cell is initialized, its item type picks the header, footer, item or edit template. On update,
 * GetCellValues reads values back through a two-way bindable template. Templates travel outside
 * view state through the SaveUnviewstatedData and LoadUnviewstatedData pair. The update-binding
 * collection is stored inside the column's own view state under the "UpdateBindings" key. Cloning
 * shares the template objects but gives the copy its own binding collection.
 */
namespace C1.Web.C1WebGrid
{
    using C1.Util.Localization;
    using C1.Web.C1WebGrid.Design;
    using C1.Web.C1WebGrid.Util.Serialization;
    using System;
    using System.Collections;
    using System.Collections.Specialized;
    using System.ComponentModel;
    using System.Drawing.Design;
    using System.Web;
    using System.Web.UI;
    using System.Web.UI.WebControls;

    [Layout(LayoutTypeFlags.None)]
    public class C1TemplateColumn : C1Column
    {
        private ITemplate _editItemTemplate;
        private ITemplate _footerTemplate;
        private ITemplate _headerTemplate;
        private ITemplate _itemTemplate;
        /// <summary>
        /// Created lazily by the UpdateBindings getter; stays null in a copied column when the
        /// source had none.
        /// </summary>
        private GridUpdateBindingCollection _updateBindings;

        public C1TemplateColumn()
        {
        }

        /// <summary>
        /// The copy shares the template references with the source. Update bindings go into a new
        /// collection through CopyFrom, so adding or removing bindings on the clone leaves the
        /// source's collection untouched.
        /// </summary>
        internal C1TemplateColumn(C1TemplateColumn source) : base(source)
        {
            this._editItemTemplate = source._editItemTemplate;
            this._footerTemplate = source._footerTemplate;
            this._headerTemplate = source._headerTemplate;
            this._itemTemplate = source._itemTemplate;
            if (source._updateBindings != null)
            {
                this._updateBindings = new GridUpdateBindingCollection();
                this._updateBindings.CopyFrom(source._updateBindings);
            }
        }

        internal override C1BaseColumn Clone()
        {
            return new C1TemplateColumn(this);
        }

        /// <summary>
        /// Lets the base class set up the cell first, then replaces its content with a template
        /// when one applies. Edit rows fall back to the item template when no edit template is set.
        /// Item types not listed, such as Pager, get no template and keep what the base built, as
        /// does any type whose chosen template is null.
        /// </summary>
        internal override void InitializeCell(TableCell cell, int columnIndex, C1ListItemType itemType)
        {
            base.InitializeCell(cell, columnIndex, itemType);
            ITemplate headerTemplate = null;
            switch (itemType)
            {
                case C1ListItemType.Header:
                    headerTemplate = this._headerTemplate;
                    break;

                case C1ListItemType.Footer:
                    headerTemplate = this._footerTemplate;
                    break;

                case C1ListItemType.Item:
                case C1ListItemType.AlternatingItem:
                case C1ListItemType.SelectedItem:
                    headerTemplate = this._itemTemplate;
                    break;

                case C1ListItemType.EditItem:
                    if (this._editItemTemplate != null)
                    {
                        headerTemplate = this._editItemTemplate;
                    }
                    else
                    {
                        headerTemplate = this._itemTemplate;
                    }
                    break;
            }
            if (headerTemplate != null)
            {
                    // Clears the text set by the base class before the template adds its controls
                    // to the cell.
                    cell.Text = string.Empty;
                    headerTemplate.InstantiateIn(cell);
            }
        }

        /// <summary>
        /// Two-way container binding lets the page parser build this template as an
        /// IBindableTemplate, which GetCellValues needs to read edited values back.
        /// </summary>
        [PersistenceMode(PersistenceMode.InnerProperty), TemplateContainer(typeof(IDataItemContainer), BindingDirection.TwoWay), NotifyParentProperty(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public virtual ITemplate EditItemTemplate
        {
            get
            {
                return this._editItemTemplate;
            }
            set
            {
                this._editItemTemplate = value;
                base.OnColumnChanged();
            }
        }

        [PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true), TemplateContainer(typeof(IDataItemContainer)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public virtual ITemplate FooterTemplate
        {
            get
            {
                return this._footerTemplate;
            }
            set
            {
                this._footerTemplate = value;
                base.OnColumnChanged();
            }
        }

        [NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty), TemplateContainer(typeof(IDataItemContainer)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public virtual ITemplate HeaderTemplate
        {
            get
            {
                return this._headerTemplate;
            }
            set
            {
                this._headerTemplate = value;
                base.OnColumnChanged();
            }
        }

        [TemplateContainer(typeof(IDataItemContainer), BindingDirection.TwoWay), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public virtual ITemplate ItemTemplate
        {
            get
            {
                return this._itemTemplate;
            }
            set
            {
                this._itemTemplate = value;
                base.OnColumnChanged();
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty), Editor(typeof(UpdateBindingsEditor), typeof(UITypeEditor)), NotifyParentProperty(true)]
        public GridUpdateBindingCollection UpdateBindings
        {
            get
            {
                // Created on first access. If the column already tracks view state, the new
                // collection starts tracking as well, so changes made to it from now on are
                // included when its state is saved.
                if (this._updateBindings == null)
                {
                    this._updateBindings = new GridUpdateBindingCollection();
                    if (base.IsTrackingViewState)
                    {
                        ((IStateManager) this._updateBindings).TrackViewState();
                    }
                }
                return this._updateBindings;
            }
        }

        /// <summary>
        /// Pulls edited values out of a rendered cell. Edit rows use the edit template when one
        /// exists, otherwise the item template. Either template only counts if it implements
        /// IBindableTemplate, so a non-bindable template adds nothing. Each extracted entry
        /// overwrites an existing key or is appended. Example: a bound text box for "Price" left
        /// empty yields values["Price"] = DBNull.Value rather than an empty string.
        /// </summary>
        protected internal override void GetCellValues(TableCell cell, IOrderedDictionary values, C1ListItemType itemType, bool includeReadonly)
        {
            if (cell != null)
            {
                IBindableTemplate template = ItemTemplate as IBindableTemplate;
                if ((itemType == C1ListItemType.EditItem) && (EditItemTemplate != null))
                {
                    template = EditItemTemplate as IBindableTemplate;
                }
                if (template != null)
                {
                    foreach (DictionaryEntry entry in template.ExtractValues(cell))
                    {
                            object value = entry.Value;
                            if ((value is string) && (((string) value).Length == 0))
                            {
                                value = DBNull.Value;
                            }
                            if (values.Contains(entry.Key))
                            {
                                ((IDictionary) values)[entry.Key] = value;
                            }
                            else
                            {
                                values.Add(entry.Key, value);
                            }
                    }
                }
            }
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        protected internal override bool HasUnviewstatedData
        {
            get
            {
                // Always true, because the templates are saved through SaveUnviewstatedData rather
                // than through view state.
                return true;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        protected internal override void LoadUnviewstatedData(object data)
        {
            // Expects the five-slot array written by SaveUnviewstatedData: base data first, then
            // the edit, footer, header and item templates. A null slot keeps the template already
            // set, so loading never clears a template.
            if (data != null)
            {
                object[] objArray = (object[]) data;
                base.LoadUnviewstatedData(objArray[0]);
                if (objArray[1] != null)
                {
                    this._editItemTemplate = (ITemplate) objArray[1];
                }
                if (objArray[2] != null)
                {
                    this._footerTemplate = (ITemplate) objArray[2];
                }
                if (objArray[3] != null)
                {
                    this._headerTemplate = (ITemplate) objArray[3];
                }
                if (objArray[4] != null)
                {
                    this._itemTemplate = (ITemplate) objArray[4];
                }
            }
        }

        protected internal override object SaveUnviewstatedData()
        {
            // The slot order must match LoadUnviewstatedData. When C1BaseColumn.AllAreNull accepts
            // the array, null is returned instead, and LoadUnviewstatedData skips a null argument.
            object[] data = new object[] { base.SaveUnviewstatedData(), this._editItemTemplate, this._footerTemplate, this._headerTemplate, this._itemTemplate };
            if (C1BaseColumn.AllAreNull(data))
            {
                return null;
            }
            return data;
        }

        protected override object SaveViewState()
        {
            // The bindings' state is written into ViewState before base.SaveViewState runs, so it
            // becomes part of the state the base returns. Reading UpdateBindings here also creates
            // the collection if it does not exist yet.
            object bindingsState = ((IStateManager) this.UpdateBindings).SaveViewState();
            if (bindingsState != null)
            {
                base.ViewState["UpdateBindings"] = bindingsState;
            }
            return base.SaveViewState();
        }

        protected override void LoadViewState(object savedState)
        {
            base.LoadViewState(savedState);
            // Read only after base.LoadViewState has restored ViewState, since the bindings' state
            // is stored inside it.
            object bindingsState = base.ViewState["UpdateBindings"];
            if (bindingsState != null)
            {
                ((IStateManager) this.UpdateBindings).LoadViewState(bindingsState);
            }
        }

        public override string ToString()
        {
            // Uses the header text when one is set, else a localized default label.
            if (!string.IsNullOrEmpty(base.HeaderText))
            {
                return base.HeaderText;
            }
            return LocalizationHelper.GetString("Template Column");
        }

        protected override void TrackViewState()
        {
            // Goes through the UpdateBindings getter, so the collection exists and tracks its
            // changes from here on.
            base.TrackViewState();
            ((IStateManager) this.UpdateBindings).TrackViewState();
        }
    }
}
