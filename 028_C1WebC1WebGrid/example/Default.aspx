<%@ Page Language="C#" %>
<%@ Register Assembly="C1.Web.C1WebGrid.2" Namespace="C1.Web.C1WebGrid" TagPrefix="c1" %>
<%@ Import Namespace="System.Data" %>
<%@ Import Namespace="C1.Web.C1WebGrid.Util.Serialization" %>
<script runat="server">
	// The rows live in the session, so edits and deletes last; the grid is bound on every request.
	DataTable Products()
	{
		DataTable table = (DataTable)Session["Products"];
		if (table == null)
		{
			table = new DataTable();
			table.Columns.Add("Id", typeof(int));
			table.Columns.Add("Name", typeof(string));
			table.Columns.Add("Category", typeof(string));
			table.Columns.Add("Supplier", typeof(string));
			table.Columns.Add("Price", typeof(decimal));
			table.Rows.Add(4, "Bread", "Food", "South", 2.25m);
			table.Rows.Add(1, "Tea & Lemon", "Drinks", "North", 3.5m);
			table.Rows.Add(2, "Coffee", "Drinks", "North", 4m);
			table.Rows.Add(3, "Juice", "Drinks", "South", 2m);
			table.Rows.Add(5, "Cheese", "Food", "South", 6m);
			table.Rows.Add(6, "Soap", "Home", "East", 1.5m);
			Session["Products"] = table;
		}
		return table;
	}

	void Page_Load(object sender, EventArgs e)
	{
		Grid.DataSource = Products();
		Grid.DataBind();
	}

	void SaveLayout(object sender, EventArgs e)
	{
		Grid.SaveLayout(Server.MapPath("~/layout.xml"));
	}

	void LoadLayout(object sender, EventArgs e)
	{
		Grid.LoadLayout(Server.MapPath("~/layout.xml"), LayoutTypeFlags.All);
	}
</script>
<html>
<head runat="server"><title>Grid</title></head>
<body>
<form id="form1" runat="server">
	<asp:ScriptManager ID="ScriptManager1" runat="server" />
	<c1:C1WebGrid ID="Grid" runat="server" AutoGenerateColumns="false" DataKeyField="Id" AllowSorting="true"
		AllowPaging="true" PageSize="5" ShowFooter="true">
		<PagerStyle Mode="NumericPages" />
		<SelectedItemStyle BackColor="Yellow" />
		<Columns>
			<c1:C1BoundColumn DataField="Category" HeaderText="Category" GroupInfo-Position="HeaderAndFooter"
				GroupInfo-OutlineMode="StartCollapsed" GroupInfo-FooterText="Total {0}" />
			<c1:C1BoundColumn DataField="Supplier" HeaderText="Supplier" RowMerge="Free" ReadOnly="true" />
			<c1:C1HyperLinkColumn DataTextField="Name" HeaderText="Name" DataNavigateUrlField="Id"
				DataNavigateUrlFormatString="Default.aspx?id={0}" />
			<c1:C1BoundColumn DataField="Price" HeaderText="Price" DataFormatString="{0:0.00}" Aggregate="Sum" />
			<c1:C1TemplateColumn HeaderText="Note">
				<ItemTemplate><%# Eval("Name") %></ItemTemplate>
				<EditItemTemplate><asp:TextBox ID="NameBox" runat="server" Text='<%# Eval("Name") %>' /></EditItemTemplate>
				<UpdateBindings><c1:GridUpdateBinding ControlProperty="NameBox.Text" UpdateField="Name" /></UpdateBindings>
			</c1:C1TemplateColumn>
			<c1:C1Band HeaderText="Commands">
				<Columns>
					<c1:C1EditCommandColumn CausesValidation="false" />
					<c1:C1ButtonColumn CommandName="Select" Text="Select" />
					<c1:C1ButtonColumn CommandName="Delete" Text="Delete" />
				</Columns>
			</c1:C1Band>
		</Columns>
	</c1:C1WebGrid>
	<asp:Button ID="Save" runat="server" Text="Save layout" OnClick="SaveLayout" />
	<asp:Button ID="Load" runat="server" Text="Load layout" OnClick="LoadLayout" />
</form>
</body>
</html>
