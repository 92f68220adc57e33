/*
 * Renders C1WebGrid to a string outside any request and checks the HTML for column types, bands,
 * paging, sorting, grouping with aggregates, row merging, editing commands, layout files and
 * script registration. Grid puts the grid on a TestPage, adds the given columns and binds the
 * Products table. Render binds again before rendering, so settings changed after Grid show up in
 * the output. Postbacks are simulated by calling RaisePostBackEvent with "Command$argument"
 * strings, and the tests then check the grid's state, the raised events or the changes to the
 * bound DataTable.
 */
using System;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using System.Web.UI;
using System.Web.UI.WebControls;
using C1.Web.C1WebGrid.Util.Serialization;
using Xunit;

namespace C1.Web.C1WebGrid.Tests
{
	public class GridTests
	{
		class TestPage : Page
		{
			/// <summary>
			/// The override does nothing, so controls that would otherwise require a server form
			/// can render on this form-less page.
			/// </summary>
			public override void VerifyRenderingInServerForm(Control control) { }
		}

		/// <summary>
		/// Drinks holds A&amp;B and Coffee (3.5 + 4 = 7.5) and Food holds Bread and Cheese (2 + 6 =
		/// 8). South supplies the last three rows in a row. The &amp; in A&amp;B checks HTML
		/// encoding.
		/// </summary>
		static DataTable Products()
		{
			DataTable table = new DataTable();
			table.Columns.Add("Id", typeof(int));
			table.Columns.Add("Name", typeof(string));
			table.Columns.Add("Category", typeof(string));
			table.Columns.Add("Supplier", typeof(string));
			table.Columns.Add("Price", typeof(decimal));
			table.Rows.Add(1, "A&B", "Drinks", "North", 3.5m);
			table.Rows.Add(2, "Coffee", "Drinks", "South", 4m);
			table.Rows.Add(3, "Bread", "Food", "South", 2m);
			table.Rows.Add(4, "Cheese", "Food", "South", 6m);
			return table;
		}

		/// <summary>
		/// AutoGenerateColumns is off, so only the given columns render, and DataKeyField makes Id
		/// the key that appears in DataKeys and in the edit and delete event arguments.
		/// </summary>
		static C1WebGrid Grid(DataTable data, params C1BaseColumn[] columns)
		{
			Page page = new TestPage();
			page.EnableEventValidation = false;
			C1WebGrid grid = new C1WebGrid();
			grid.ID = "Grid";
			grid.AutoGenerateColumns = false;
			grid.DataKeyField = "Id";
			foreach (C1BaseColumn column in columns)
				grid.Columns.Add(column);
			page.Controls.Add(grid);
			grid.DataSource = data;
			grid.DataBind();
			return grid;
		}

		/// <summary>
		/// The extra DataBind applies state changed by postbacks or properties (page index, sort,
		/// grouping) before the grid is written through an HtmlTextWriter.
		/// </summary>
		static string Render(C1WebGrid grid)
		{
			grid.DataBind();
			StringWriter html = new StringWriter();
			grid.RenderControl(new HtmlTextWriter(html));
			return html.ToString();
		}

		/// <summary>
		/// The field name doubles as the header text, and an empty format leaves values
		/// unformatted.
		/// </summary>
		static C1BoundColumn Bound(string field, string format = "")
		{
			C1BoundColumn column = new C1BoundColumn();
			column.DataField = field;
			column.HeaderText = field;
			column.DataFormatString = format;
			return column;
		}

		[Fact]
		public void BindsAndRendersEachColumnType()
		{
			C1HyperLinkColumn link = new C1HyperLinkColumn();
			link.DataTextField = "Name";
			link.DataNavigateUrlField = "Id";
			link.DataNavigateUrlFormatString = "item.aspx?id={0}";
			C1ButtonColumn button = new C1ButtonColumn();
			button.DataTextField = "Category";
			button.CommandName = "Select";
			C1TemplateColumn template = new C1TemplateColumn();
			template.ItemTemplate = new CompiledTemplateBuilder(delegate(Control cell) { cell.Controls.Add(new Literal { Text = "T" }); });
			C1Band band = new C1Band();
			band.HeaderText = "Band";
			band.Columns.Add(button);
			band.Columns.Add(template);
			// The band spans its two child columns, so its header gets colspan 2 above the button
			// and template cells.
			C1WebGrid grid = Grid(Products(), Bound("Name"), Bound("Price", "{0:0.00}"), link, band);

			string html = Render(grid);
			// For the first row, the name is encoded as A&amp;B, the price formatted by {0:0.00}
			// becomes 3.50, and the link URL takes Id 1.
			Assert.Contains("<td>A&amp;B</td><td>3.50</td><td><a href=\"item.aspx?id=1\">", html);
			Assert.Contains("<th colspan=\"2\">Band</th>", html);
			// The button column's link posts back to the grid with Select and the zero-based row
			// index.
			Assert.Contains("__doPostBack(&#39;Grid&#39;,&#39;Select$0&#39;)\">Drinks</a></td><td>T</td>", html);
			Assert.Equal(4, grid.Items.Count);
			// DataKeys[2] is the Id of the third row, which is 3.
			Assert.Equal(3, grid.DataKeys[2]);
		}

		[Fact]
		public void PagesWithThePagerStyleAndSortsByAHeaderWithTheArrow()
		{
			C1WebGrid grid = Grid(Products(), Bound("Name"), Bound("Price"));
			grid.AllowPaging = true;
			grid.PageSize = 3;
			grid.AllowSorting = true;
			grid.PagerStyle.Mode = PagerMode.NumericPages;
			int pageEvents = 0;
			grid.PageIndexChanging += delegate(object s, C1PageChangingEventArgs e) { pageEvents++; };
			grid.DataBind();
			string html = Render(grid);
			// PageSize 3 over four rows gives two pages. The current page renders as a plain span
			// and page 2 as a link whose argument is the zero-based index 1.
			Assert.Contains("<span>1</span>&nbsp;<a href=\"javascript:__doPostBack(&#39;Grid&#39;,&#39;Page$1&#39;)\">2</a>", html);
			Assert.Contains("__doPostBack(&#39;Grid&#39;,&#39;Sort$0:Name&#39;)\">Name</a>", html);

			IPostBackEventHandler postBack = grid;
			// Moving to page index 1 raises PageIndexChanging once, and that page holds only the
			// fourth row (Cheese).
			postBack.RaisePostBackEvent("Page$1");
			html = Render(grid);
			Assert.Equal(1, pageEvents);
			Assert.Contains("<td>Cheese</td>", html);
			Assert.DoesNotContain("<td>Bread</td>", html);

			postBack.RaisePostBackEvent("Sort$0:Name");
			// Sorting the same column twice switches it to descending (Coffee, Cheese, Bread,
			// A&B). The page index stays at 1, so the second page now shows only A&B, and the
			// header link is followed by the sort-direction image.
			postBack.RaisePostBackEvent("Sort$0:Name");
			html = Render(grid);
			Assert.Equal(C1SortDirection.Descending, grid.SortDirection);
			Assert.Contains("Name</a><img alt=\"\" src=\"", html);
			Assert.Contains("<td>A&amp;B</td>", html);
		}

		[Fact]
		public void GroupsWithHeadersFootersAndAggregates()
		{
			C1BoundColumn category = Bound("Category");
			C1BoundColumn price = Bound("Price");
			price.Aggregate = AggregateEnum.Sum;
			// The Drinks group header shows its price sum 3.5 + 4 = 7.50, and the Food footer
			// "Total {0}" shows Food with 2 + 6 = 8.00, even without a format string. Grouping by
			// a column hides it.
			C1WebGrid grid = Grid(Products(), category, Bound("Name"), price);
			grid.AllowGrouping = true;
			grid.GroupedColumns.Add(category);
			category.GroupInfo.Position = GroupPositionEnum.HeaderAndFooter;
			category.GroupInfo.FooterText = "Total {0}";
			string html = Render(grid);
			Assert.Contains("<span>Category: Drinks</span></td><td>7.50</td>", html);
			Assert.Contains("<span>Total Food</span></td><td>8.00</td>", html);
			Assert.False(category.Visible);

			// For 2 and 4 the sum is 6, the mean 3, and the variance ((2-3)² + (4-3)²) / (2-1) =
			// 2. All but Count come out with two decimals.
			AggregateStats stats = new AggregateStats();
			stats.Add("2");
			stats.Add("4");
			Assert.Equal("6.00", stats.FormatValue(AggregateEnum.Sum));
			Assert.Equal("2", stats.FormatValue(AggregateEnum.Count));
			Assert.Equal("3.00", stats.FormatValue(AggregateEnum.Average));
			Assert.Equal("2.00", stats.FormatValue(AggregateEnum.Min));
			Assert.Equal("4.00", stats.FormatValue(AggregateEnum.Max));
			Assert.Equal("2.00", stats.FormatValue(AggregateEnum.Var));

			((IPostBackEventHandler)grid).RaisePostBackEvent("Ungroup$0");
			Assert.Empty(grid.GroupedColumns);
			Assert.True(category.Visible);

			// With the default outline mode each header has its toggle, and {2} takes the group
			// column's aggregate.
			C1BoundColumn kind = Bound("Category");
			kind.Aggregate = AggregateEnum.Count;
			kind.GroupInfo.Position = GroupPositionEnum.Header;
			kind.GroupInfo.HeaderText = "{0}: {2}";
			// Setting GroupInfo.Position alone groups by this column here, with no AllowGrouping
			// and no GroupedColumns entry. Drinks has two rows, so {2} shows 2, and the two groups
			// give two show/hide toggles.
			string counted = Render(Grid(Products(), kind, Bound("Name")));
			Assert.Contains("<span>Drinks: 2</span>", counted);
			Assert.Equal(2, Regex.Matches(counted, "c1g_showHide").Count);
		}

		[Fact]
		public void SortingKeepsEachGroupTogetherAndSortsInside()
		{
			DataTable data = Products();
			// Tea adds a third Drinks row priced 1, so the Drinks sum becomes 3.5 + 4 + 1 = 8.50.
			data.Rows.Add(5, "Tea", "Drinks", "North", 1m);
			C1BoundColumn category = Bound("Category");
			category.GroupInfo.Position = GroupPositionEnum.Header;
			C1BoundColumn price = Bound("Price", "{0:0.00}");
			price.Aggregate = AggregateEnum.Sum;
			C1WebGrid grid = Grid(data, category, Bound("Name"), price);
			((IPostBackEventHandler)grid).RaisePostBackEvent("Sort$2:Price");
			// Line breaks are stripped because . in the pattern below does not match them, and the
			// match must run across rows.
			string html = Render(grid).Replace("\r", "").Replace("\n", "");
			Assert.Single(Regex.Matches(html, "Category: Drinks"));
			// Sorting by price orders rows only inside each group, so Drinks stays one block (Tea
			// 1, A&B 3.5, Coffee 4) ahead of Food (Bread 2, Cheese 6).
			Assert.Matches("Category: Drinks</span></td><td>8.50</td>.*Tea.*A&amp;B.*Coffee.*Category: Food</span></td><td>8.00</td>.*Bread.*Cheese", html);
		}

		[Fact]
		public void MergesEqualCellsFreeOrRestrictedByTheColumnOnTheLeft()
		{
			C1BoundColumn category = Bound("Category");
			C1BoundColumn supplier = Bound("Supplier");
			category.RowMerge = RowMergeEnum.Free;
			supplier.RowMerge = RowMergeEnum.Free;
			C1WebGrid grid = Grid(Products(), category, supplier);
			// In free mode the three consecutive South cells merge across the Drinks–Food boundary
			// into one cell spanning three rows.
			Assert.Contains("<td rowspan=\"3\">South</td>", Render(grid));
			supplier.RowMerge = RowMergeEnum.Restricted;
			grid.DataBind();
			string html = Render(grid);
			// In restricted mode a supplier cell merges only while the category on its left is
			// also equal. So Coffee's South stays alone in Drinks, and Bread and Cheese merge
			// under the merged Food cell.
			Assert.Contains("<td rowspan=\"2\">Food</td><td rowspan=\"2\">South</td>", html);
			Assert.DoesNotContain("rowspan=\"3\"", html);
		}

		[Fact]
		public void EditUpdateCancelDeleteAndSelectRaiseTheirEvents()
		{
			DataTable data = Products();
			C1TemplateColumn template = new C1TemplateColumn();
			template.EditItemTemplate = new CompiledTemplateBuilder(delegate(Control cell) { cell.Controls.Add(new TextBox { ID = "NameBox" }); });
			GridUpdateBinding binding = new GridUpdateBinding();
			binding.ControlProperty = "NameBox.Text";
			binding.UpdateField = "Name";
			template.UpdateBindings.Add(binding);
			C1BoundColumn supplier = Bound("Supplier");
			supplier.ReadOnly = true;
			// The cells are Price, the read-only Supplier, the template with NameBox, and the edit
			// command column, in that order.
			C1WebGrid grid = Grid(data, Bound("Price"), supplier, template, new C1EditCommandColumn());
			string log = "";
			grid.ItemEditing += delegate(object s, C1CancelCommandEventArgs e) { log += "edit "; };
			// Keys come from DataKeyField, and OldValues holds the row's values from before the
			// edit.
			grid.ItemUpdating += delegate(object s, C1UpdatingEventArgs e) { log += "updating " + e.Keys["Id"] + " " + e.OldValues["Price"] + " "; };
			grid.ItemUpdated += delegate(object s, C1UpdatedEventArgs e) { log += "updated " + e.AffectedRows + " "; };
			grid.ItemCanceling += delegate(object s, C1CancelCommandEventArgs e) { log += "cancel "; };
			// Deleting the row whose Id is 1 is cancelled, so only other rows reach ItemDeleted.
			grid.ItemDeleting += delegate(object s, C1DeletingCommandEventArgs e) { log += "deleting " + e.Values["Supplier"] + " "; e.Cancel = e.Keys["Id"].Equals(1); };
			grid.ItemDeleted += delegate(object s, C1DeletedCommandEventArgs e) { log += "deleted "; };
			grid.SelectedIndexChanging += delegate(object s, C1SelectedIndexChangingEventArgs e) { log += "select " + e.NewSelectedIndex + " "; };
			IPostBackEventHandler postBack = grid;

			postBack.RaisePostBackEvent("Edit$1");
			// Rendering after Edit creates the editor controls of row 1 (Coffee, Id 2), which are
			// filled in below.
			Render(grid);
			C1GridItem item = grid.Items[1];
			((TextBox)item.Cells[0].Controls[0]).Text = "";
			((TextBox)item.Cells[2].FindControl("NameBox")).Text = "Tea";
			// Update validates, so its link posts back to itself and the command bubbles up to the grid.
			((IPostBackEventHandler)item.Cells[3].Controls[0]).RaisePostBackEvent("");
			Assert.Equal("Tea", data.Rows[1]["Name"]);
			// The cleared price textbox is stored as DBNull, and the update binding copies
			// NameBox.Text into Name.
			Assert.Equal(DBNull.Value, data.Rows[1]["Price"]);
			Assert.Equal(-1, grid.EditItemIndex);

			postBack.RaisePostBackEvent("Edit$0");
			postBack.RaisePostBackEvent("Cancel$0");
			postBack.RaisePostBackEvent("Delete$0");
			postBack.RaisePostBackEvent("Delete$3");
			postBack.RaisePostBackEvent("Select$2");
			// Edit then Cancel on row 0 leaves it unchanged. Delete on row 0 (North, Id 1) is
			// cancelled and on row 3 (South, Id 4) goes through.
			Assert.Equal("edit updating 2 4 updated 1 edit cancel deleting North deleting South deleted select 2 ", log);
			// Only the one deletion that was not cancelled took effect, leaving three of the four
			// rows in the view.
			Assert.Equal(3, data.DefaultView.Count);
			Assert.Equal(2, grid.SelectedIndex);
			Assert.Equal(-1, grid.EditItemIndex);
		}

		[Fact]
		public void SavesALayoutToAFileAndLoadsItBack()
		{
			C1BoundColumn price = Bound("Price", "{0:0.00}");
			price.Aggregate = AggregateEnum.Sum;
			price.ItemStyle.BackColor = System.Drawing.Color.Red;
			C1WebGrid grid = Grid(Products(), Bound("Name"), price);
			grid.PageSize = 7;
			grid.HeaderStyle.Font.Bold = true;
			string file = Path.GetTempFileName();
			grid.SaveLayout(file);

			// The loaded grid starts with no columns, so both columns and their settings come from
			// the file.
			C1WebGrid loaded = Grid(Products());
			loaded.LoadLayout(file, LayoutTypeFlags.Columns | LayoutTypeFlags.Behavior);
			File.Delete(file);
			C1BoundColumn column = (C1BoundColumn)loaded.Columns[1];
			Assert.Equal(2, loaded.Columns.Count);
			Assert.Equal("{0:0.00}", column.DataFormatString);
			Assert.Equal(AggregateEnum.Sum, column.Aggregate);
			Assert.Equal(System.Drawing.Color.Red, column.ItemStyle.BackColor);
			Assert.Equal(7, loaded.PageSize);
			// Only columns and behavior are loaded, so the saved bold header font does not come
			// back.
			Assert.False(loaded.HeaderStyle.Font.Bold);
		}

		[Fact]
		public void RegistersTheVersionedClientScriptAndRejectsAMissingResource()
		{
			Page page = new TestPage();
			C1.Web.Util.WebResourceRegistrar.RegisterResource(typeof(C1WebGrid), page.ClientScript, "c1webgrid.js");
			Exception error = Assert.ThrowsAny<Exception>(() => C1.Web.Util.WebResourceRegistrar.RegisterResource(typeof(C1WebGrid), page.ClientScript, "none.js"));
			// A resource name that is not found fails with this exact message.
			Assert.Equal("Can not find resource none.js", error.Message);
		}
	}
}
