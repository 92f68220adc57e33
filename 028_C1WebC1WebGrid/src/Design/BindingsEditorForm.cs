/*
 * Runs a modal dialog that edits a working copy of an update binding collection, where each
 * binding pairs a "ControlID.Property" target with a data source field. EditBindings builds that
 * copy, instantiates the command template into a table cell and walks the resulting control tree
 * to collect control IDs and bindings parsed from simple DataBinder.Eval expressions. On Load,
 * Initialize fills the combos and the list. Selecting a row copies its binding into the combos,
 * and typing in a combo writes back into that binding. While the code itself sets control values,
 * eventLockCount is raised so the change handlers ignore those events. The caller's collection is
 * replaced only when the user presses OK after making a change.
 */
using System;
using System.Drawing;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows.Forms;
using System.Reflection;
using System.Web.UI;
using C1.Util;
using C1.Util.Localization;
using C1.Web.C1WebGrid.Data;

namespace C1.Web.C1WebGrid.Design
{
	/// <summary>
	/// Opened through EditBindings, which fills the data fields before ShowDialog, so Load runs
	/// with them already set.
	/// </summary>
	internal class BindingsEditorForm : Form
	{
		#region private fields

		private Label labelBindings;
		private Button buttonOK;
		private Button buttonCancel;
		private ListView listBindings;
		private ColumnHeader columnHeader1;
		private Label label3;
		private Label label4;
		private ComboBox comboFieldName;
		private Label label2;
		private Button buttonAdd;
		private Button buttonRemove;
		private ComboBox comboPropertyName;
		private ComboBox comboControlName;
		private Button buttonUp;
		private Button buttonDown;
		private Button buttonRetrieve;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private IContainer components;

		#endregion

		#region private data values

		// the type of UpdateBindingCollection that we edit in the UI
		private Type editType;

		// the UpdateBindingCollection that we edit in the UI
		private UpdateBindingCollection bindings;

		// the field names we were given, and the control ids we found
		private StringCollection fieldNames = new StringCollection();
		/// <summary>
		/// Filled only by GetRetrievedBindings, with one entry per control that has a non-empty ID,
		/// duplicates included.
		/// </summary>
		private StringCollection controlNames = new StringCollection();

		// the bindings retrieved from the command template
		private UpdateBindingCollection retrievedBindings;

		// container that the command template is instantiated in
		private System.Web.UI.Control cmdCell = new System.Web.UI.WebControls.TableCell(); // templates for TableRow and DataGridItem must be in a TableCell

		// reentrancy counter for event handlers
		private int eventLockCount;

		// are there any changes to commit?
		private bool isDirty;
		#endregion

		#region ctors

		public BindingsEditorForm()
		{
			InitializeComponent();
			// localize
			LocalizationHelper.Localize(this, components);
		}

		protected override void Dispose( bool disposing )
		{
			// dispose of components that we created
			if( disposing )
			{
				if( components != null )
					components.Dispose();
			}

			base.Dispose( disposing );
		}

		#endregion

		#region component designer

		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(BindingsEditorForm));
			this.labelBindings = new System.Windows.Forms.Label();
			this.listBindings = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.label3 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.comboFieldName = new System.Windows.Forms.ComboBox();
			this.comboPropertyName = new System.Windows.Forms.ComboBox();
			this.comboControlName = new System.Windows.Forms.ComboBox();
			this.label2 = new System.Windows.Forms.Label();
			this.buttonAdd = new System.Windows.Forms.Button();
			this.buttonRemove = new System.Windows.Forms.Button();
			this.buttonUp = new System.Windows.Forms.Button();
			this.buttonDown = new System.Windows.Forms.Button();
			this.buttonRetrieve = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelBindings
			// 
			this.labelBindings.Location = new System.Drawing.Point(8, 8);
			this.labelBindings.Name = "label1";
			this.labelBindings.TabIndex = 0;
			this.labelBindings.Text = "Bindings:";
			// 
			// listBindings
			// 
			this.listBindings.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left);
			this.listBindings.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																							this.columnHeader1});
			this.listBindings.FullRowSelect = true;
			this.listBindings.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
			this.listBindings.HideSelection = false;
			this.listBindings.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
																						  new System.Windows.Forms.ListViewItem(new System.Windows.Forms.ListViewItem.ListViewSubItem[] {
																																														   new System.Windows.Forms.ListViewItem.ListViewSubItem(null, "Wasdf", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0))))}, -1)});
			this.listBindings.LabelWrap = false;
			this.listBindings.Location = new System.Drawing.Point(8, 24);
			this.listBindings.MultiSelect = false;
			this.listBindings.Name = "listBindings";
			this.listBindings.Size = new System.Drawing.Size(224, 232);
			this.listBindings.TabIndex = 1;
			this.listBindings.View = System.Windows.Forms.View.Details;
			this.listBindings.KeyDown += new System.Windows.Forms.KeyEventHandler(this.listBindings_KeyDown);
			this.listBindings.SelectedIndexChanged += new System.EventHandler(this.listBindings_SelectedIndexChanged);
			// 
			// columnHeader1
			// 
			this.columnHeader1.Width = 220;
			// 
			// buttonOK
			// 
			this.buttonOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOK.Location = new System.Drawing.Point(360, 272);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.TabIndex = 10;
			this.buttonOK.Text = "OK";
			// 
			// buttonCancel
			// 
			this.buttonCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(440, 272);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.TabIndex = 11;
			this.buttonCancel.Text = "Cancel";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(280, 72);
			this.label3.Name = "label3";
			this.label3.TabIndex = 12;
			this.label3.Text = "Property:";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(280, 120);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(232, 23);
			this.label4.TabIndex = 14;
			this.label4.Text = "Data source field:";
			// 
			// comboFieldName
			// 
			this.comboFieldName.Location = new System.Drawing.Point(280, 136);
			this.comboFieldName.Name = "comboFieldName";
			this.comboFieldName.Size = new System.Drawing.Size(240, 21);
			this.comboFieldName.TabIndex = 6;
			this.comboFieldName.TextChanged += new System.EventHandler(this.comboField_Changed);
			this.comboFieldName.SelectedIndexChanged += new System.EventHandler(this.comboFieldName_SelectedIndexChanged);
			// 
			// comboPropertyName
			// 
			this.comboPropertyName.ItemHeight = 13;
			this.comboPropertyName.Location = new System.Drawing.Point(280, 88);
			this.comboPropertyName.Name = "comboPropertyName";
			this.comboPropertyName.Size = new System.Drawing.Size(240, 21);
			this.comboPropertyName.Sorted = true;
			this.comboPropertyName.TabIndex = 5;
			this.comboPropertyName.TextChanged += new System.EventHandler(this.comboProperty_Changed);
			// 
			// comboControlName
			// 
			this.comboControlName.ItemHeight = 13;
			this.comboControlName.Location = new System.Drawing.Point(280, 40);
			this.comboControlName.Name = "comboControlName";
			this.comboControlName.Size = new System.Drawing.Size(240, 21);
			this.comboControlName.Sorted = true;
			this.comboControlName.TabIndex = 4;
			this.comboControlName.TextChanged += new System.EventHandler(this.comboControl_Changed);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(280, 24);
			this.label2.Name = "label2";
			this.label2.TabIndex = 16;
			this.label2.Text = "Control:";
			// 
			// buttonAdd
			// 
			this.buttonAdd.Location = new System.Drawing.Point(16, 264);
			this.buttonAdd.Name = "buttonAdd";
			this.buttonAdd.TabIndex = 8;
			this.buttonAdd.Text = "&Add";
			this.buttonAdd.Click += new System.EventHandler(this.buttonAdd_Click);
			// 
			// buttonRemove
			// 
			this.buttonRemove.Location = new System.Drawing.Point(120, 264);
			this.buttonRemove.Name = "buttonRemove";
			this.buttonRemove.TabIndex = 9;
			this.buttonRemove.Text = "&Remove";
			this.buttonRemove.Click += new System.EventHandler(this.buttonRemove_Click);
			// 
			// buttonUp
			// 
			this.buttonUp.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.buttonUp.Image = ((System.Drawing.Bitmap)(resources.GetObject("buttonUp.Image")));
			this.buttonUp.Location = new System.Drawing.Point(240, 24);
			this.buttonUp.Name = "buttonUp";
			this.buttonUp.Size = new System.Drawing.Size(24, 24);
			this.buttonUp.TabIndex = 2;
			this.buttonUp.Click += new System.EventHandler(this.buttonUp_Click);
			// 
			// buttonDown
			// 
			this.buttonDown.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.buttonDown.Image = ((System.Drawing.Bitmap)(resources.GetObject("buttonDown.Image")));
			this.buttonDown.Location = new System.Drawing.Point(240, 53);
			this.buttonDown.Name = "buttonDown";
			this.buttonDown.Size = new System.Drawing.Size(24, 24);
			this.buttonDown.TabIndex = 3;
			this.buttonDown.Click += new System.EventHandler(this.buttonDown_Click);
			// 
			// buttonRetrieve
			// 
			this.buttonRetrieve.Location = new System.Drawing.Point(336, 192);
			this.buttonRetrieve.Name = "buttonRetrieve";
			this.buttonRetrieve.Size = new System.Drawing.Size(112, 32);
			this.buttonRetrieve.TabIndex = 7;
			this.buttonRetrieve.Text = "Retrieve simple bindings";
			this.buttonRetrieve.Click += new System.EventHandler(this.buttonRetrieve_Click);
			// 
			// BindingsEditorForm
			// 
			this.AcceptButton = this.buttonOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(528, 301);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonRetrieve,
																		  this.buttonDown,
																		  this.buttonUp,
																		  this.buttonRemove,
																		  this.buttonAdd,
																		  this.comboControlName,
																		  this.label2,
																		  this.comboFieldName,
																		  this.label4,
																		  this.comboPropertyName,
																		  this.label3,
																		  this.buttonCancel,
																		  this.buttonOK,
																		  this.listBindings,
																		  this.labelBindings});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(480, 300);
			this.Name = "BindingsEditorForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Update bindings";
			this.Load += new System.EventHandler(this.BindingsEditorForm_Load);
			this.ResumeLayout(false);

		}
		#endregion

		#region methods

		/// <summary>
		/// editType must be an UpdateBindingCollection type with a parameterless constructor,
		/// because both working collections are created with Activator.CreateInstance.
		/// </summary>
		internal static bool EditBindings(Type editType, UpdateBindingCollection bindings, StringCollection parameters, ITemplate cmdTemplate)
		{
			// create form to run
			BindingsEditorForm frm = new BindingsEditorForm();

			// copy bindings into editor's context
			frm.editType = editType;
			// Editing a separate instance leaves the caller's collection untouched if the dialog
			// is cancelled.
			frm.bindings = (UpdateBindingCollection)Activator.CreateInstance(editType);
			frm.bindings.CopyFrom(bindings);

			// get parameter names
			frm.fieldNames = parameters;

			// get retrieved bindings
			frm.retrievedBindings = (UpdateBindingCollection)Activator.CreateInstance(editType);
			// The template must be instantiated before the tree walk and before FindControlById,
			// since both search cmdCell.
			cmdTemplate.InstantiateIn(frm.cmdCell);
			// Passing true skips the cell itself and examines only the controls the template
			// produced.
			frm.GetRetrievedBindings(frm.cmdCell, true);

			// run the form
			if (frm.ShowDialog() == DialogResult.OK)
			{
				// if form is dirty, copy bindings back to caller
				if (frm.isDirty)
				{
					// Clear followed by CopyFrom replaces the contents. The method returns false
					// on Cancel, and also on OK when nothing was edited.
					bindings.Clear();
					bindings.CopyFrom(frm.bindings);
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Recursive algorithm that collects control ids and the binding
		/// information for each control passed. It then recurses to children.
		/// </summary>
		private void GetRetrievedBindings(System.Web.UI.Control control, bool isConstructing)
		{
			if (!isConstructing)
			{
				// transfer this control's id 
				if ((control.ID != null) && (control.ID.Length > 0))
				{
					controlNames.Add(control.ID);
				}

				// this control has a data binding, transfer it
				IDataBindingsAccessor binding = control as IDataBindingsAccessor;
				if (binding != null)
				{
					System.Web.UI.DataBindingCollection coll = binding.DataBindings;
					foreach (System.Web.UI.DataBinding b in coll)
					{
						// For a control "txtName" whose Text is bound to
						// DataBinder.Eval(Container.DataItem, "firstname"), this adds the binding
						// "txtName.Text" to "firstname". Bindings that don't parse return "" and
						// are skipped.
						string column = GetColumnName(b);
						if (column != "")
						{
							UpdateBinding ubind = retrievedBindings.NewBinding();
							ubind.ControlProperty = control.ID + "." + b.PropertyName;
							ubind.UpdateField = column;
							retrievedBindings.Add( ubind );
						}
					}
				}
			}

			foreach (System.Web.UI.Control childControl in control.Controls)
			{
				GetRetrievedBindings(childControl, false);
			}
		}

		/// <summary>
		/// Parses backwards from the end, allowing whitespace between tokens.
		/// "DataBinder.Eval(Container.DataItem, \"id\")" loses ')', then '"', then yields "id",
		/// then the ',' and each keyword in turn. A format argument or any text before DataBinder
		/// makes it return "".
		/// </summary>
		private string GetColumnName(System.Web.UI.DataBinding binding)
		{
			// (DataBinder.Eval(Container.DataItem, "firstname"))

			string s = binding.Expression.Trim();
			if (s.Length == 0 || s[s.Length -1 ] != ')')
				return "";

			s = s.Remove(s.Length - 1, 1).TrimEnd();
			if (s.Length == 0 || s[s.Length - 1] != '"')
				return "";

			s = s.Remove(s.Length - 1, 1).TrimEnd();
			int index = s.LastIndexOf('"');
			// An index at the last position means the quotes are empty (""), so no column name
			// exists.
			if (index == -1 || index == s.Length - 1)
				return "";
			string columnName = s.Substring(index + 1);

			s = s.Substring(0, index).TrimEnd();
			if (s.Length == 0 || s[s.Length - 1] != ',')
				return "";

			// Uppercasing makes the keyword checks case-insensitive. The column name was taken
			// earlier, so it keeps its original case.
			s = s.Remove(s.Length - 1, 1).TrimEnd().ToUpper();
			if (!s.EndsWith("DATAITEM"))
				return "";

			s = s.Substring(0, s.Length - "DataItem".Length).TrimEnd();
			if (!s.EndsWith("."))
				return "";

			s = s.Substring(0, s.Length - 1).TrimEnd();
			if (!s.EndsWith("CONTAINER"))
				return "";

			s = s.Substring(0, s.Length - "Container".Length).TrimEnd();
			if (!s.EndsWith("("))
				return "";

			s = s.Substring(0, s.Length - 1).TrimEnd();
			if (!s.EndsWith("EVAL"))
				return "";

			s = s.Substring(0, s.Length - "Eval".Length).TrimEnd();
			if (!s.EndsWith("."))
				return "";

			s = s.Substring(0, s.Length - 1).TrimEnd();
			if (!s.EndsWith("DATABINDER"))
				return "";

			s = s.Substring(0, s.Length - "DataBinder".Length).TrimEnd();
			if (s.Length != 0)
				return "";

			return columnName;
		}

		/// <summary>
		/// Initialize the UI dropdowns from the bindings that we have assembled.
		/// </summary>
		private void Populate()
		{
			// Raising the counter stops the combo and list handlers from writing back into
			// bindings while this method sets their values. The finally block restores it, and
			// nested calls only raise it further.
			eventLockCount++;

			try
			{
				// if the collection is empty, disble the controls
				bool isEmpty = (bindings.Count == 0);
				label2.Enabled = !isEmpty;
				label3.Enabled = !isEmpty;
				label4.Enabled = !isEmpty;
				comboControlName.Enabled = !isEmpty;
				comboPropertyName.Enabled = !isEmpty;
				comboFieldName.Enabled = !isEmpty;

				// erase edit fields
				comboControlName.Text = "";
				comboPropertyName.Text = "";
				comboFieldName.Text = "";

				// Make a row for every binding in the collection
				listBindings.Items.Clear();
				foreach (UpdateBinding binding in bindings)
				{
					ListViewItem lvi = new ListViewItem(binding.ToString());
					// The Tag holds the collection element itself, so WriteEditControls changes
					// the binding in place.
					lvi.Tag = binding;
					listBindings.Items.Add(lvi);
				}
			}
			finally
			{
				eventLockCount--;
			}
		}

		private void Initialize()
		{
			eventLockCount++;

			try
			{
				// gather control ids in a combo
				comboControlName.Items.Clear();
				foreach (string s in controlNames)
				{
					comboControlName.Items.Add(s);
				}
				comboControlName.Text = "";
				comboPropertyName.Items.Clear();
				comboPropertyName.Text = "";

				// gather parameter names in a combo
				comboFieldName.Items.Clear();
				foreach (string s in fieldNames)
				{
					comboFieldName.Items.Add(s);
				}
				comboFieldName.Text = "";

				// and the initial conditions
				Populate();
				if (bindings.Count > 0)
				{
					// The selection change is made under the lock, so its handler does nothing and
					// UpdateEditControls has to be called explicitly.
					listBindings.Items[0].Selected = true;
					UpdateEditControls();
				}
			}
			finally
			{
				eventLockCount--;
			}
		}

		/// <summary>
		/// Match the edit controls to the selected binding
		/// </summary>
		private void UpdateEditControls()
		{
			eventLockCount++;

			try
			{
				if (listBindings.SelectedItems.Count == 0)
				{
					comboControlName.Text = "";
					comboPropertyName.Text = "";
					comboFieldName.Text = "";
					buttonUp.Enabled = false;
					buttonDown.Enabled = false;
				}
				else
				{
					ListViewItem lvi = listBindings.SelectedItems[0];
					UpdateBinding binding = (UpdateBinding)lvi.Tag;
					string controlProperty = binding.ControlProperty;
					int dot = controlProperty.IndexOf('.');
					// A value with no dot, or with a dot first, goes whole into the
					// control box. "a.b.c" splits into "a" and "b.c".
					if (dot <= 0)
					{
						comboControlName.Text = controlProperty;
						comboPropertyName.Text = "";
					}
					else
					{
						comboControlName.Text = controlProperty.Substring(0, dot);
						comboPropertyName.Text = controlProperty.Substring(dot + 1);
					}
					comboFieldName.Text = binding.UpdateField;
					// The property list is refilled from the control now named in the combo.
					GetControlProperties();
					int index = lvi.Index;
					buttonUp.Enabled = (index > 0);
					// Up and Down are enabled only where MoveElement would actually move the row.
					buttonDown.Enabled = (index < bindings.Count - 1);
				}
			}
			finally 
			{
				eventLockCount--;
			}
		}

		private void GetControlProperties()
		{
			eventLockCount++;

			try
			{
				string controlID = comboControlName.Text;
				comboPropertyName.Items.Clear();
				System.Web.UI.Control control = FindControlById(cmdCell, controlID);
				// If the ID is unknown, the property list stays empty while any typed text
				// remains.
				if( control == null )
					return;

				// The property combo is sorted, so the names appear alphabetically whatever order
				// the descriptors come in.
				PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties(control);
				foreach (PropertyDescriptor pd in pdc)
				{
					comboPropertyName.Items.Add(pd.Name);
				}
			}
			finally
			{
				eventLockCount--;
			}
		}

		/// <summary>
		/// Depth-first search that checks the parent before its children and compares IDs
		/// case-insensitively. It returns the first match or null.
		/// </summary>
		private System.Web.UI.Control FindControlById(System.Web.UI.Control parent, string id)
		{
			// check against the parent
			if (string.Compare(parent.ID, id, true) == 0)
				return parent;

			// check the children
			foreach (System.Web.UI.Control control in parent.Controls)
			{
				System.Web.UI.Control foundInChildren = FindControlById(control, id);
				if (foundInChildren != null)
					return foundInChildren;
			}

			// not found
			return null;
		}

		private void WriteEditControls()
		{
			if (listBindings.SelectedItems.Count == 0)
				return;

			ListViewItem lvi = listBindings.SelectedItems[0];
			UpdateBinding binding = (UpdateBinding)lvi.Tag;
			// The dot is always written, so an empty property gives "ctrl." and two blank combos
			// give ".". When that row is read back, a leading dot puts the whole value into the
			// control box.
			binding.ControlProperty = comboControlName.Text + "." + comboPropertyName.Text;
			binding.UpdateField = comboFieldName.Text;
			lvi.Text = binding.ToString();
			isDirty = true;
		}

		private void AddInstance()
		{
			// Appends a blank binding and then selects the new last row.
			UpdateBinding ubind = bindings.NewBinding();
			bindings.Add(ubind);
			isDirty = true;
			Populate();
			if (bindings.Count > 0)
			{
				listBindings.Items[bindings.Count-1].Selected = true;
				UpdateEditControls();
			}
		}

		private void RemoveInstance()
		{
			if (listBindings.SelectedItems.Count == 0)
				return;

			UpdateBinding ubind = (UpdateBinding)listBindings.SelectedItems[0].Tag;
			// The binding is located through the row's Tag. If it is no longer in the collection,
			// nothing happens.
			int index = bindings.IndexOf(ubind);
			if (index == -1)
				return;

			bindings.RemoveAt(index);
			isDirty = true;
			Populate();
			// The selection stays at the same position, or moves to the new last row when the last
			// one was removed. After removing the only row, nothing is selected.
			if (index >= listBindings.Items.Count)
				index = listBindings.Items.Count - 1;
			if (index >= 0)
			{
				listBindings.Items[index].Selected = true;
				UpdateEditControls();
			}
		}

		private void SwapElements(int i, int j)
		{
			// Requires i < j. Removing j first keeps index i valid. For [A,B,C] with i=0 and j=1,
			// this gives [A,C], then [C], then [B,C], then [B,A,C].
			UpdateBinding ubindI = (UpdateBinding)bindings[i];
			UpdateBinding ubindJ = (UpdateBinding)bindings[j];
			bindings.RemoveAt(j);
			bindings.RemoveAt(i);
			bindings.Insert(i, ubindJ);
			bindings.Insert(j, ubindI);
		}

		private void MoveElement(int index, bool moveUp)
		{
			if (moveUp)
			{
				// The first row cannot move up.
				if (index < 1)
					return;
				SwapElements(index-1, index);
				--index;
			}
			else
			{
                // The last row cannot move down. With 3 bindings, an index above 1 returns.
                if (index > bindings.Count - 2)
					return;
				SwapElements(index, index+1);
				++index;
			}

			isDirty = true;
			Populate();
			listBindings.Items[index].Selected = true;
			UpdateEditControls();
		}
		#endregion

		#region handlers
		private void listBindings_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Ignores selection events raised while the code is rebuilding or selecting rows.
			if (eventLockCount != 0)
				return;
			UpdateEditControls();
		}

		private void buttonAdd_Click(object sender, System.EventArgs e)
		{
			AddInstance();
		}

		private void buttonRemove_Click(object sender, System.EventArgs e)
		{
			RemoveInstance();
		}

		private void buttonUp_Click(object sender, System.EventArgs e)
		{
			if (listBindings.SelectedItems.Count == 0)
				return;
			MoveElement(listBindings.SelectedItems[0].Index, true);
		}

		private void buttonDown_Click(object sender, System.EventArgs e)
		{
			if (listBindings.SelectedItems.Count == 0)
				return;
			MoveElement(listBindings.SelectedItems[0].Index, false);
		}

		private void listBindings_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Delete)
				RemoveInstance();
		}

		private void buttonRetrieve_Click(object sender, System.EventArgs e)
		{
			// Discards every current binding in favour of a fresh copy of the retrieved ones. It
			// marks the dialog dirty even if the two sets are equal.
			bindings = (UpdateBindingCollection)Activator.CreateInstance(editType);
			bindings.CopyFrom(retrievedBindings);

			isDirty = true;

			// Initialize refills the combos and the list and selects the first row.
			Initialize();
		}

		private void comboControl_Changed(object sender, System.EventArgs e)
		{
			if (eventLockCount != 0)
			{
				return;
			}
			// The property list must follow the new control before the binding is written.
			GetControlProperties();
			WriteEditControls();
		}

		private void comboProperty_Changed(object sender, System.EventArgs e)
		{
			if (eventLockCount != 0)
			{
				return;
			}
			WriteEditControls();
		}

		private void comboField_Changed(object sender, System.EventArgs e)
		{
			if (eventLockCount != 0)
			{
				return;
			}
			WriteEditControls();
		}
		#endregion

		private void comboFieldName_SelectedIndexChanged(object sender, System.EventArgs e)
		{
		}

		private void BindingsEditorForm_Load(object sender, System.EventArgs e)
		{
			Initialize();
		}
	}
}
