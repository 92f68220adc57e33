/*
 * Provides design-time support for the grid: cached auto-format presets, the smart-tag action
 * list, template groups for template columns, a preview rendering wrapped for scrollbars, and
 * column generation from a data source schema. Schema refreshes run PromptToGenerateFields inside
 * a designer transaction, and that method may clear and rebuild the columns through AddAllColumns.
 * The property builder and layout commands arrive here from the action list. While the builder is
 * open, inPropertyBuilder suppresses schema prompts and builderDialog lets MarkBuilderPageChanged
 * reach the dialog. The class also serves as its own IWindowsFormsEditorService.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Data;
using System.Globalization;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Web.UI.Design;
using System.Web.UI.Design.WebControls;
using System.Web.UI.WebControls;
using System.Xml;
using C1.Util.Localization;
using C1.Web.C1WebGrid.Data;
using C1.Web.C1WebGrid.Util.Serialization;
using Style = System.Web.UI.WebControls.Style;
using Control = System.Windows.Forms.Control;
using IServiceProvider = System.IServiceProvider;

namespace C1.Web.C1WebGrid.Design
{
    [SupportsPreviewControl(true)]
    internal class C1WebGridDesigner : DataBoundControlDesigner, IWindowsFormsEditorService, IServiceProvider
    {
        /// <summary>
        /// Display names, property names and data-binding support are parallel arrays that
        /// TemplateGroups indexes together. The styles array built there follows the same order:
        /// header, item, edit item, footer.
        /// </summary>
        string[] templates = new string[] { LocalizationHelper.GetString("Header Template"), 
                                              LocalizationHelper.GetString("Item Template"), 
                                              LocalizationHelper.GetString("EditItem Template"), 
                                              LocalizationHelper.GetString("Footer Template")
                                            };

        string[] templateProperties = new string[] { 
                                        "HeaderTemplate",
                                        "ItemTemplate",
                                        "EditItemTemplate",
                                        "FooterTemplate"};

        /// <summary>
        /// Only the item and edit item templates accept data-binding expressions.
        /// </summary>
        bool[] templateDataBinding = new[] { false, true, true, false };

        private C1WebGridActionList actionList;
        private DesignerAutoFormatCollection autoFormats;
        /// <summary>
        /// LoadLayoutFile sets this to All before the layout dialog opens and reads it back after
        /// the dialog closes, to decide which parts of the file to apply.
        /// </summary>
        private LayoutTypeFlags layoutType;
        /// <summary>
        /// Column collection built lazily by CurrentSchema from the design-time data source.
        /// </summary>
        private C1ColumnCollection columnSchema;
        /// <summary>
        /// True only while OpenPropertyBuilder has the dialog open, so OnSchemaRefreshed skips its
        /// prompt during that time.
        /// </summary>
        private bool inPropertyBuilder;
        /// <summary>
        /// Non-null only while ShowPropertyBuilderDialog is showing the dialog.
        /// </summary>
        private PropertyBuilderDialog builderDialog;
        /// <summary>
        /// Tab to select when the builder loads; OnBuilderDialogLoad applies it.
        /// </summary>
        private int builderTabIndex;

        public C1WebGridDesigner()
        {
        }

        public override DesignerAutoFormatCollection AutoFormats
        {
            get
            {
                // The collection is built once and cached, so later calls return it even if
                // loading failed partway.
                if (autoFormats == null)
                {
                    // Starts from the base formats and appends one GridAutoFormat for each row of
                    // the embedded resource table.
                    autoFormats = base.AutoFormats;
                    XmlTextReader xmlReader = null;

                    try
                    {
                        Assembly currentAssembly = Assembly.GetAssembly(GetType());
                        xmlReader = new XmlTextReader(currentAssembly.GetManifestResourceStream("C1.Web.C1WebGrid.Design.AutoFormats.xsd"));
                        if (xmlReader != null)
                        {
                            DataSet ds = new DataSet();
                            ds.Locale = CultureInfo.InvariantCulture;
                            ds.ReadXml(xmlReader);
                            DataTable dt = ds.Tables[0];
                            // Keying the table by SchemaName means duplicate names make this
                            // assignment throw, and the catch below reports the error.
                            dt.PrimaryKey = new DataColumn[] { dt.Columns["SchemaName"] };
                            for (int i = 0; i < dt.Rows.Count; i++)
                                autoFormats.Add(new GridAutoFormat(dt.Rows[i]));
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any load failure is shown to the user rather than thrown, and the
                        // formats added before it stay in the collection.
                        MessageBox.Show(ex.Message);
                    }
                    finally
                    {
                        if (xmlReader != null)
                            xmlReader.Close();
                    }
                }

                return autoFormats;
            }
        }

		public override DesignerActionListCollection ActionLists 
		{
			get 
			{
				// A new collection is built on each call, but the action list instance is created
				// once and reused.
				DesignerActionListCollection actionLists = new DesignerActionListCollection(); 
				actionLists.AddRange(base.ActionLists); 

				if (actionList == null)
                    actionList = new C1WebGridActionList(this); 

				actionLists.Add(actionList);
				return actionLists;
			}
		}

		private C1WebGrid C1WebGrid
		{
			get 
			{ 
				return this.Component as C1WebGrid; 
			}
		}

		internal C1ColumnCollection CurrentSchema
		{
			get 
			{
                // Built on first access only; after that the cached collection is returned.
                if (columnSchema == null) 
                    EnsureSchema(); 
                
                return columnSchema;
			}
		}

		internal IDataSourceViewSchema DataSourceSchema
		{
			get
			{
				// Null when the designer has no data source view, and DataSourceSchemaFields
				// passes that null on.
				if (DesignerView != null)
					return DesignerView.Schema;

				return null;
			}
		}

		internal IDataSourceFieldSchema[] DataSourceSchemaFields
		{
			get
			{
				IDataSourceViewSchema schema = DataSourceSchema;
				if (schema == null)
					return null;

				return schema.GetFields();
			}
		}

		internal LayoutTypeFlags LayoutType
		{
			get 
			{ 
				return layoutType; 
			}
			set 
			{ 
				layoutType = value; 
			}
		}

        protected override int SampleRowCount
        {
            get
            {
                C1WebGrid grid = this.C1WebGrid;
                // Without paging the sample shows 5 rows; with paging it shows PageSize rows, e.g.
                // 10 for PageSize 10.
                if (!grid.AllowPaging)
                    return 5;

                return grid.PageSize;
            }
        }
            

		public override TemplateGroupCollection TemplateGroups
		{
			get
			{
				C1ColumnCollection columns = this.C1WebGrid.Columns;
				C1WebGrid dataGrid = this.C1WebGrid;
				TemplateGroupCollection collection = base.TemplateGroups;
          
                // Each C1TemplateColumn gets its own group of four template definitions. Other
                // column types are skipped but still count in the index, so with the untranslated
                // format the third column shows as "Column[2] - Name" when its header text is
                // Name.
                if (columns.Count > 0)
                {
                    Style[] styles = new Style[]
                    {
                        dataGrid.HeaderStyle,
                        dataGrid.ItemStyle,
                        dataGrid.EditItemStyle,
                        dataGrid.FooterStyle
                    };

                    for (int i = 0; i < columns.Count; i++)
                    {
                        C1BaseColumn column = columns[i];
                        if (!(column is C1TemplateColumn))
                            continue;

                        string text = String.Format(LocalizationHelper.GetString("Column[{0}]"), i);
                        if (column.HeaderText != String.Empty)
                            text += " - " + column.HeaderText;

                        TemplateGroup group = new TemplateGroup(text);
                        for (int j = 0; j < templates.Length; j++)
                        {
                            string templateName = templates[j];
                            string propName = templateProperties[j];
                            // The column is the object whose propName template is edited, and
                            // styles[j] is the grid style used to render that template.
                            TemplateDefinition definition = new TemplateDefinition(this, templateName, columns[i], propName, styles[j]);
                            definition.SupportsDataBinding = templateDataBinding[j];
                            group.AddTemplateDefinition(definition);
                        }
                        collection.Add(group);
                    }
                }

                return collection;
            }
        }

        protected override bool UsePreviewControl
        {
            get 
            {
                return true;
            }
        }

        /// <summary>
        /// Marks the builder's current page changed, so the dialog applies it; returns false when
        /// no builder dialog is open.
        /// </summary>
        internal bool MarkBuilderPageChanged()
        {
            if (builderDialog != null)
            {
                builderDialog.MarkPageChanged(null);
                return true;
            }

            return false;
        }

		public override string GetDesignTimeHtml() 
		{
            // Refreshing the type descriptor lets the rendering pick up property changes made
            // since the last update.
            TypeDescriptor.Refresh(this.Component);

            // ViewControl is the preview copy, because UsePreviewControl returns true.
            C1WebGrid g = (C1WebGrid)ViewControl;

            string html = String.Empty;
			try
			{
				html = base.GetDesignTimeHtml(); 
				string style = string.Empty;

				// Markup is wrapped only when a scrollbar is requested; otherwise the base markup
				// is returned as is.
				if (g.VScrollBarStyle != C1ScrollBarStyle.None || g.HScrollBarStyle != C1ScrollBarStyle.None)
				{
					// Edits stay within the first tag. endPos starts at its first '>', and each
					// ReplaceStyleAttribute call shifts endPos by the change in length so later
					// searches stay inside that tag.
					int endPos = html.IndexOf('>');
                    html = ReplaceStyleAttribute(html, "left:", 0, ref endPos, String.Empty);
                    html = ReplaceStyleAttribute(html, "top:", 0, ref endPos, String.Empty);
                    html = ReplaceStyleAttribute(html, "position:", 0, ref endPos, String.Empty);

                    // When extender features are present, the inner element is sized to 101% of
                    // the wrapper. The wrapper takes the grid's size and position and scrolls in
                    // both directions.
                    if (IsExtenderPresent())
                    {
                        html = ReplaceStyleAttribute(html, "height:", 0, ref endPos, "101%");
                        html = ReplaceStyleAttribute(html, "width:", 0, ref endPos, "101%");

                        string width = g.Width.ToString();
                        // An empty Width falls back to the inline style's width; height does the
                        // same below.
                        if (string.IsNullOrEmpty(width))
                        {
                            if (g.Style["width"] != null)
                                width = g.Style["width"];
                        }

                        string height = g.Height.ToString();
                        if (string.IsNullOrEmpty(height))
                        {
                            if (g.Style["height"] != null)
                                height = g.Style["height"];
                        }

                        style = string.Format("height:{0};width:{1};{2};left:{3};top:{4};"
                            , height, width, "overflow:scroll"
                            , g.Style["left"], g.Style["top"]
                            );
                    }
                    else
                    {
                        // Automatic and Always both produce a forced scrollbar on that axis in the
                        // design view.
                        string scrollX = string.Empty;
                        switch (g.HScrollBarStyle)
                        {
                            case C1ScrollBarStyle.None:
                                scrollX = "";
                                break;
                            case C1ScrollBarStyle.Always:
                            case C1ScrollBarStyle.Automatic:
                                scrollX = "overflow-x:scroll;";
                                break;
                        }

                        string scrollY = string.Empty;
                        switch (g.VScrollBarStyle)
                        {
                            case C1ScrollBarStyle.None:
                                scrollY = "";
                                break;
                            case C1ScrollBarStyle.Always:
                            case C1ScrollBarStyle.Automatic:
                                scrollY = "overflow-y:scroll;";
                                break;
                        }

                        style = "width:" + g.Width + ";height:" + g.Height + ";" + scrollX + scrollY
                            + ";left:" + g.Style["left"] + ";top:" + g.Style["top"] + ";";
                    }

					// add support of position attribute
                    if (g.Style["position"] != null)
                        style += "position:" + g.Style["position"];

                    // The grid's markup is placed inside a div that carries the computed size,
                    // scrolling and position.
                    html = String.Format("<div style=\"{0}\">{1}</div>", style, html);

				}
			}
			catch (Exception ex)
			{
				// Failures are shown through the designer's error rendering instead of being
				// thrown.
				html = GetErrorDesignTimeHtml(ex);
			}
			return html;
		}

		public override void Initialize(IComponent component)
		{
			base.Initialize(component);
			// Template editing must be enabled for the groups from TemplateGroups to be offered
			// for editing.
			SetViewFlags(ViewFlags.TemplateEditing, true);
		}

        internal void LoadLayoutFile()
        {
            C1WebGrid grid = this.C1WebGrid;
            if (grid != null)
            {
                OpenFileDialog fileDlg = new OpenFileDialog();
                fileDlg.Filter = LocalizationHelper.GetString("Layout XML files (*.xml)|*.xml|All files (*.*)|*.*");
                fileDlg.RestoreDirectory = true;
                fileDlg.ValidateNames = true;
                fileDlg.CheckFileExists = true;

                // Nothing changes if either the file dialog or the layout dialog is cancelled.
                if (fileDlg.ShowDialog() == DialogResult.OK)
                {
                    LayoutType = LayoutTypeFlags.All;

                    LayoutDialog dlg = new LayoutDialog(this);
                    if (dlg.ShowDialog() == DialogResult.OK)
                    {
                        // Existing columns are removed only when the selected parts include
                        // columns.
                        if ((LayoutType & LayoutTypeFlags.Columns) != 0)
                            grid.Columns.Clear();

                        grid.LoadLayout(fileDlg.FileName, LayoutType);
                        // Reports the column change to the host's change service through
                        // RaiseColumnsChanged.
                        RaiseColumnsChanged();
                    }
                }
            }
        }

		protected override void OnSchemaRefreshed()
		{
			// Schema refreshes during template editing, or while the property builder is open, do
			// not prompt.
			if (InTemplateMode || inPropertyBuilder)
				return;
			
			// Runs the prompt inside a designer transaction, so any column rebuild it makes is
			// grouped as one change.
			InvokeTransactedChange(Component, new TransactedChangeCallback(PromptToGenerateFields), null, "C1WG_SchemaRefreshedTransaction");

			UpdateDesignTimeHtml();
		}

		protected override void OnDataSourceChanged(bool forceUpdateView) 
		{
			base.OnDataSourceChanged(forceUpdateView);
			// Only a forced view update triggers the schema prompt.
			if (forceUpdateView)
				OnSchemaRefreshed();
		}
        
		protected override void PreFilterProperties(IDictionary properties)
		{
			base.PreFilterProperties(properties);
			// In template mode, Columns is hidden from the property grid by replacing its
			// descriptor with a copy marked Browsable(false).
			if (InTemplateMode)
			{
                PropertyDescriptor oldPropDesc = properties["Columns"] as PropertyDescriptor;
				Attribute[] attrs = new Attribute[] {
				BrowsableAttribute.No };

				properties["Columns"] = TypeDescriptor.CreateProperty(oldPropDesc.ComponentType, oldPropDesc, attrs);
			}
		}

        internal void OpenPropertyBuilder(int tabIndex)
        {
            builderTabIndex = tabIndex;
            // The flag covers the whole modal session, because ShowPropertyBuilderDialog returns
            // only after the dialog closes.
            inPropertyBuilder = true;
            ShowPropertyBuilderDialog(null);
            inPropertyBuilder = false;
        }

        internal void RaiseColumnsChanged()
        {
            MemberDescriptor member = TypeDescriptor.GetProperties(Component)["Columns"];

            // The Columns member and the component as a whole are each reported as changing and
            // then changed, with the current column collection as the new value.
            RaiseComponentChanging(member);
            RaiseComponentChanging(null);

            RaiseComponentChanged(
                member,
                null,
                ((C1WebGrid)Component).Columns
            );

            RaiseComponentChanged(
                null,
                null,
                null
            );
        }

        internal void SaveLayoutFile()
        {
            C1WebGrid grid = this.C1WebGrid;
            if (grid != null)
            {
                SaveFileDialog fileDlg = new SaveFileDialog();
                fileDlg.Filter = LocalizationHelper.GetString("Layout XML files (*.xml)|*.xml|All files (*.*)|*.*");
                fileDlg.RestoreDirectory = true;

                if (fileDlg.ShowDialog() == DialogResult.OK)
                    grid.SaveLayout(fileDlg.FileName);
            }
        }
      
        /// <summary>
        /// Reads the boolean "ExtenderControlFeaturesPresent" from the dictionary service of the
        /// root component's site. A missing component, site, host, root, root site or service, or a
        /// non-boolean value, yields false.
        /// </summary>
        bool IsExtenderPresent()
        {
            bool present = false;

            if (this.Component == null)
                return false;

            ISite currentSite = this.Component.Site;
            if (currentSite == null)
                return false;

            IDesignerHost host = (IDesignerHost)currentSite.GetService(typeof(IDesignerHost));
            if (host == null)
                return false;

            IComponent rootComponent = host.RootComponent;
            if (rootComponent == null)
                return false;

            ISite site = rootComponent.Site;
            if (site == null)
                return false;

            IDictionaryService dictionary = (IDictionaryService)site.GetService(typeof(IDictionaryService));
            if (dictionary == null)
                return false;

            object value = dictionary.GetValue("ExtenderControlFeaturesPresent");
            if (value != null && value is bool)
                present = (bool)value;
            return present;
        }

        private void AddAllColumns(IDataSourceViewSchema schema)
		{
			if (schema == null)
				return;

			IDataSourceFieldSchema[] fields = schema.GetFields();
			if ((fields == null) || (fields.Length <= 0))
				return;

			C1WebGrid dataGrid = this.C1WebGrid;
			// Automatic generation is turned off because explicit columns are added below.
			dataGrid.AutoGenerateColumns = false;
			for (int i = 0; i < fields.Length; i++)
			{
				IDataSourceFieldSchema field = fields[i];
				C1BoundColumn column;
 				
				column = new C1BoundColumn();
				column.DataField = field.Name;
				column.HeaderText = field.Name;
				// Example: fields Id (a primary key) and Name produce a read-only Id column and an
				// editable Name column. The first primary key field becomes DataKeyField only if
				// none is set yet.
				column.ReadOnly = field.IsReadOnly || field.PrimaryKey;
				column.SortExpression = field.Name;

				dataGrid.Columns.Add(column);

				if (field.PrimaryKey && string.IsNullOrEmpty(dataGrid.DataKeyField))
					dataGrid.DataKeyField = field.Name;
			}
		}

        /// <summary>
        /// Removes attrName and its value up to the next ';' or '"' within the first endPos
        /// characters. If newVal is non-empty, it then inserts attrName plus newVal at the same
        /// place. For style="left:10px;top:5px", the "left:" call removes "left:10px", lowers
        /// endPos by 9 and leaves ";top:5px". A removed "height:50px" (11 characters) with newVal
        /// "101%" becomes "height:101%", so endPos ends unchanged.
        /// </summary>
        private string ReplaceStyleAttribute(string html, string attrName, int i, ref int endPos, string newVal)
        {
            int start = html.IndexOf(attrName, i, endPos, StringComparison.InvariantCultureIgnoreCase);
            if (start >= 0)
            {
                // The terminator is searched for only after the name; if none is found, the markup
                // is left unchanged.
                int end = html.IndexOfAny(new char[] { ';', '"' }, start + attrName.Length, endPos);
                if (end >= 0)
                {
                    html = html.Remove(start, end - start);
                    endPos -= (end - start);

                    if (!string.IsNullOrEmpty(newVal))
                    {
                        string s = attrName + newVal;
                        html = html.Insert(start, s);
                        endPos += s.Length;
                    }
                }
            }

            return html;
        }

        private void EnsureSchema()
        {
            // Reset first, so the result is null when the component is not a C1WebGrid.
            columnSchema = null;
            C1WebGrid c1WebGrid = this.C1WebGrid;
            if (c1WebGrid != null)
            {
                columnSchema = new C1ColumnCollection(c1WebGrid);
                // The columns come from binding the design-time sample data to a paged adapter,
                // which then visits its item properties into the new collection.
                IEnumerable dataSource = this.GetDesignTimeDataSource();
                PagedDataSourceAdapter adapter = new PagedDataSourceAdapter();
                adapter.Bind(dataSource, "");
                adapter.VisitProperties(columnSchema);
            }
        }

        private bool ShowPropertyBuilderDialog(object value)
        {
            // Data source events are suppressed while the builder is open and resumed after it
            // closes.
            if (this.DataSourceDesigner != null)
                this.DataSourceDesigner.SuppressDataSourceEvents();

            // Stored in the field so MarkBuilderPageChanged can reach the open dialog. The finally
            // block disposes it and clears the field even if showing it throws.
            builderDialog = new PropertyBuilderDialog();

            try
            {
                builderDialog.BindDesigner(this);
                // The tab is selected in the Load handler, once the dialog's controls exist.
                builderDialog.Load += new EventHandler(OnBuilderDialogLoad);

                ((IWindowsFormsEditorService)this).ShowDialog(builderDialog);
            }
            finally
            {
                builderDialog.Dispose();
                builderDialog = null;
            }

            if (this.DataSourceDesigner != null)
                this.DataSourceDesigner.ResumeDataSourceEvents();

            // The preview is re-rendered after the builder closes, whatever the dialog result.
            UpdateDesignTimeHtml();
            return true;
        }

        private void OnBuilderDialogLoad(object sender, EventArgs e)
        {
            (sender as PropertyBuilderDialog).menuBox.SelectedIndex = builderTabIndex;
        }

        /// <summary>
        /// With a DataSourceID and a schema, an empty grid gets columns generated at once. A grid
        /// that already has columns asks first and, on Yes, clears DataKeyField and the columns
        /// before regenerating. Without a DataSourceID or schema, existing columns are removed only
        /// if the user agrees. Returning true in every case lets the transaction commit.
        /// </summary>
        private bool PromptToGenerateFields(object value)
        {
            IDataSourceViewSchema schema = DataSourceSchema;

            C1WebGrid grid = this.C1WebGrid;
            if ((DataSourceID.Length > 0) && (schema != null))
            {
                if (grid.Columns.Count > 0)
                {
                    if (MessageBox.Show(String.Format("{0}: {1}", grid.ID, LocalizationHelper.GetString("would you like to recreate columns using the selected data source ?")), LocalizationHelper.GetString("Warning"), MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        grid.DataKeyField = String.Empty;
                        grid.Columns.Clear();
                        AddAllColumns(schema);
                    }
                }
                else
                    AddAllColumns(schema);
            }

            else if (grid.Columns.Count > 0)
            {
                if (MessageBox.Show(String.Format("{0}: {1}", grid.ID, LocalizationHelper.GetString("would you like to remove all columns ?")), LocalizationHelper.GetString("Warning"), MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    grid.DataKeyField = String.Empty;
                    grid.Columns.Clear();
                }
            }

            return true;
        }

        #region IServiceProvider Members

        object IServiceProvider.GetService(Type serviceType)
        {
            // Requests for the editor service resolve to this designer, so dialogs go through its
            // ShowDialog. Other service types go to the designer's own GetService.
            if (serviceType == typeof(IWindowsFormsEditorService))
                return this;

            return this.GetService(serviceType);
        }

        #endregion

        #region IWindowsFormsEditorService Members

        /// <summary>
        /// Drop-down requests are ignored; this service only shows modal dialogs.
        /// </summary>
        void IWindowsFormsEditorService.CloseDropDown()
        {
            ; // do nothing	
        }

        void IWindowsFormsEditorService.DropDownControl(Control control)
        {
            ; // do nothing
        }
        
        DialogResult IWindowsFormsEditorService.ShowDialog(Form form)
        {
            // The host's IUIService shows the form when available; otherwise the form's own
            // ShowDialog is used.
            IUIService uiService = (IUIService)GetService(typeof(IUIService));
            if (uiService == null)
                return form.ShowDialog();

            return uiService.ShowDialog(form);
        }

        #endregion
    }
}
