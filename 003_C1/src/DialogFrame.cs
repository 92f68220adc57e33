/*
 * Builds a dialog's visible frame as nested HTML tables. The outer table has three rows: the
 * caption bar, the content area and the bottom border. The constructor stores the owning
 * C1WebDialog and builds the child tree at once. CreateChildControls makes the outer table with
 * one cell per row, then Build fills the rows, and the parent's style is copied onto the frame
 * last. Every image, style, text and size is read from the parent, mostly through GetTheme(), and
 * every image URL passes through parent.ResolveClientUrlOrResource. The content cell hosts the
 * parent's content container.
 */
using System.Web.UI;
using System.Web.UI.WebControls;
using C1.Web.Editor;

internal class DialogFrame : CompositeControl
{
    // Fields
    private readonly C1WebDialog parent;
    /// <summary>
    /// Outer frame table; the Create* methods index straight into Rows[0], Rows[1] and Rows[2] of
    /// it, so it must be built with three rows first.
    /// </summary>
    private Table _outerBorderTable;

    // Methods
    public DialogFrame(C1WebDialog parent)
    {
        this.parent = parent;
        // Builds the control tree right away, which reads this.parent; the assignment above must
        // come first or the build would hit a null parent.
        this.EnsureChildControls();
    }

    protected override void CreateChildControls()
    {
        base.CreateChildControls();
        this._outerBorderTable = this.CreateTable();
        this.Controls.Add(this._outerBorderTable);
        // Starts from an empty row list so the three rows added next sit at indices 0, 1 and 2, as
        // the Create* methods expect.
        this._outerBorderTable.Rows.Clear();
        this._outerBorderTable.Rows.Add(new TableRow());
        this._outerBorderTable.Rows.Add(new TableRow());
        this._outerBorderTable.Rows.Add(new TableRow());
        // Each row gets exactly one cell: caption goes into row 0, content into row 1 and the
        // bottom border into row 2.
        this._outerBorderTable.Rows[0].Cells.Add(new TableCell());
        this._outerBorderTable.Rows[1].Cells.Add(new TableCell());
        this._outerBorderTable.Rows[2].Cells.Add(new TableCell());
        this.Build();
        // The parent's ControlStyle and each inline Style entry are applied to the frame itself,
        // after the inner tables are built.
        this.ApplyStyle(this.parent.ControlStyle);
        foreach (string attName in this.parent.Style.Keys)
        {
            this.Style.Add(attName, this.parent.Style[attName]);
        }
    }

    /// <summary>
    /// Zero spacing and padding let neighbouring border images meet with no gap; full width makes
    /// each table stretch across its cell.
    /// </summary>
    private Table CreateTable()
    {
        Table table = new Table();
        table.CellSpacing = 0;
        table.CellPadding = 0;
        table.Width = Unit.Percentage(100.0);
        return table;
    }

    /// <summary>
    /// The background image is added only when url is non-empty, but repeat-x and bottom position
    /// are always set; same as the overload below called with those two values.
    /// </summary>
    private void ApplyBackImage(WebControl control, string url)
    {
        if (!string.IsNullOrEmpty(url))
        {
            control.Style.Add(HtmlTextWriterStyle.BackgroundImage, string.Format("url({0})", this.parent.ResolveClientUrlOrResource(url)));
        }

        control.Style.Add("background-repeat", "repeat-x");
        control.Style.Add("background-position", "bottom");
    }

    /// <summary>
    /// General form of the helper above, with the repeat and position values passed in by the
    /// caller.
    /// </summary>
    private void ApplyBackImage(WebControl control, string url, string repeat, string posotion)
    {
        if (!string.IsNullOrEmpty(url))
        {
            control.Style.Add(HtmlTextWriterStyle.BackgroundImage, string.Format("url({0})", this.parent.ResolveClientUrlOrResource(url)));
        }

        control.Style.Add("background-repeat", repeat);
        control.Style.Add("background-position", posotion);
    }

    /// <summary>
    /// Fills row 0 left to right: optional top-left corner, optional icon, the caption cell, then
    /// optional reload, minimize, maximize and close buttons, and the optional top-right corner.
    /// The order of the if blocks sets the order of the cells.
    /// </summary>
    private void CreateCaptionTable()
    {
        WebControl captionContainer = new WebControl(HtmlTextWriterTag.Div);
        Table captionTable = this.CreateTable();
        captionTable.ApplyStyle(this.parent.GetTheme().CaptionStyle);
        this._outerBorderTable.Rows[0].Cells[0].Controls.Add(captionContainer);
        captionContainer.Controls.Add(captionTable);
        TableRow row = new TableRow();
        captionTable.Rows.Add(row);
        if (!string.IsNullOrEmpty(this.parent.GetTheme().DialogBorder.LeftTopUrl))
        {
            TableCell cell = new TableCell();
            row.Cells.Add(cell);
            // A 1px width with bottom alignment lets the corner cell shrink to its image and sit
            // on the row's bottom edge.
            cell.Width = Unit.Pixel(1);
            cell.Attributes["vAlign"] = "bottom";
            Image i = new Image();
            cell.Controls.Add(i);
            i.ImageUrl = this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().DialogBorder.LeftTopUrl);
        }

        // The icon needs its flag in GetCaptionControlsSet() and a non-empty image URL. Unlike the
        // buttons, it does not depend on GetControlBox().
        if (((this.parent.GetCaptionControlsSet() & DialogCaptionControlsSet.Icon) != 0) &&
            !string.IsNullOrEmpty(this.parent.GetTheme().CaptionButtons.Icon.ImageUrl))
        {
            TableCell cell = new TableCell();
            row.Cells.Add(cell);
            cell.Width = Unit.Pixel(1);
            // NotSet adds no style. Any other value is cast to int and used as an index into
            // AlignmentNames.VerticalAlignValues to get the CSS word.
            if (this.parent.GetTheme().CaptionButtons.Icon.VerticalAlign != VerticalAlign.NotSet)
            {
                cell.Style.Add(HtmlTextWriterStyle.VerticalAlign,
                               AlignmentNames.VerticalAlignValues[(int) this.parent.GetTheme().CaptionButtons.Icon.VerticalAlign]);
            }

            Image img = new Image();
            cell.Controls.Add(img);
            cell.CssClass = "C1WebDialog_TitleCell";
            // Title cells reuse the top border image, tiled across and anchored at the bottom, so
            // the caption bar shows one continuous strip.
            this.ApplyBackImage(cell, this.parent.GetTheme().DialogBorder.TopUrl);
            img.ImageUrl = this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().CaptionButtons.Icon.ImageUrl);
        }

        TableCell captionCell = new TableCell();
        row.Cells.Add(captionCell);
        captionCell.Style.Add("White-Space", "nowrap");
        // Overflow is clipped only when the parent has an explicit width, so a long caption is cut
        // off instead of widening a fixed-size dialog.
        if (!this.parent.Width.IsEmpty)
        {
            captionCell.Style.Add("overflow", "hidden");
        }

        captionCell.CssClass = "C1WebDialog_TitleCell";
        // A 2px by 1px clipped block is placed ahead of the parent's text, and the combined string
        // is assigned to the cell's Text.
        string captionText = "<div style=\"width:2px;height:1px;overflow:hidden;\">&nbsp;&nbsp;</div>" +
                             this.parent.GetText();
        captionCell.Text = captionText;
        this.ApplyBackImage(captionCell, this.parent.GetTheme().DialogBorder.TopUrl);
        // Each caption button needs three things: its flag in the caption controls set, a
        // non-empty theme image URL and GetControlBox() true. For example, a set with only
        // CloseButton renders just the close cell, and only if the control box is on.
        if (((this.parent.GetCaptionControlsSet() & DialogCaptionControlsSet.ReloadButton) != 0) &&
            !string.IsNullOrEmpty(this.parent.GetTheme().CaptionButtons.ReloadButton.ImageUrl) && this.parent.GetControlBox())
        {
            TableCell cell = new TableCell();
            cell.Width = Unit.Pixel(1);
            row.Cells.Add(cell);
            cell.CssClass = "C1WebDialog_TitleButtonCell";
            if (this.parent.GetTheme().CaptionButtons.ReloadButton.VerticalAlign != VerticalAlign.NotSet)
            {
                cell.Style.Add(HtmlTextWriterStyle.VerticalAlign,
                               AlignmentNames.VerticalAlignValues[(int) this.parent.GetTheme().CaptionButtons.ReloadButton.VerticalAlign]);
            }

            Image img = new Image();
            cell.Controls.Add(img);
            this.ApplyBackImage(cell, this.parent.GetTheme().DialogBorder.TopUrl);
            img.ImageUrl =
                this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().CaptionButtons.ReloadButton.ImageUrl);
        }

        // Same pattern as the reload button, keyed on the MinimizeButton flag and theme entry.
        if (((this.parent.GetCaptionControlsSet() & DialogCaptionControlsSet.MinimizeButton) != 0) &&
            !string.IsNullOrEmpty(this.parent.GetTheme().CaptionButtons.MinimizeButton.ImageUrl) &&
            this.parent.GetControlBox())
        {
            TableCell cell = new TableCell();
            cell.Width = Unit.Pixel(1);
            row.Cells.Add(cell);
            cell.CssClass = "C1WebDialog_TitleButtonCell";
            if (this.parent.GetTheme().CaptionButtons.MinimizeButton.VerticalAlign != VerticalAlign.NotSet)
            {
                cell.Style.Add(HtmlTextWriterStyle.VerticalAlign,
                               AlignmentNames.VerticalAlignValues[(int) this.parent.GetTheme().CaptionButtons.MinimizeButton.VerticalAlign]);
            }

            Image img = new Image();
            cell.Controls.Add(img);
            this.ApplyBackImage(cell, this.parent.GetTheme().DialogBorder.TopUrl);
            img.ImageUrl =
                this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().CaptionButtons.MinimizeButton.ImageUrl);
        }

        // Same pattern, keyed on the MaximizeButton flag and theme entry.
        if (((this.parent.GetCaptionControlsSet() & DialogCaptionControlsSet.MaximizeButton) != 0) &&
            !string.IsNullOrEmpty(this.parent.GetTheme().CaptionButtons.MaximizeButton.ImageUrl) &&
            this.parent.GetControlBox())
        {
            TableCell cell = new TableCell();
            cell.Width = Unit.Pixel(1);
            row.Cells.Add(cell);
            cell.CssClass = "C1WebDialog_TitleButtonCell";
            if (this.parent.GetTheme().CaptionButtons.MaximizeButton.VerticalAlign != VerticalAlign.NotSet)
            {
                cell.Style.Add(HtmlTextWriterStyle.VerticalAlign,
                               AlignmentNames.VerticalAlignValues[(int) this.parent.GetTheme().CaptionButtons.MaximizeButton.VerticalAlign]);
            }

            Image img = new Image();
            cell.Controls.Add(img);
            this.ApplyBackImage(cell, this.parent.GetTheme().DialogBorder.TopUrl);
            img.ImageUrl =
                this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().CaptionButtons.MaximizeButton.ImageUrl);
        }

        // Same pattern, keyed on the CloseButton flag and theme entry; it is the last button cell
        // in the row.
        if (((this.parent.GetCaptionControlsSet() & DialogCaptionControlsSet.CloseButton) != 0) &&
            !string.IsNullOrEmpty(this.parent.GetTheme().CaptionButtons.CloseButton.ImageUrl) &&
            this.parent.GetControlBox())
        {
            TableCell cell = new TableCell();
            cell.Width = Unit.Pixel(1);
            row.Cells.Add(cell);
            cell.CssClass = "C1WebDialog_TitleButtonCell";
            if (this.parent.GetTheme().CaptionButtons.CloseButton.VerticalAlign != VerticalAlign.NotSet)
            {
                cell.Style.Add(HtmlTextWriterStyle.VerticalAlign,
                               AlignmentNames.VerticalAlignValues[(int) this.parent.GetTheme().CaptionButtons.CloseButton.VerticalAlign]);
            }

            Image img = new Image();
            cell.Controls.Add(img);
            this.ApplyBackImage(cell, this.parent.GetTheme().DialogBorder.TopUrl);
            img.ImageUrl =
                this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().CaptionButtons.CloseButton.ImageUrl);
        }

        // The top-right corner, when the theme gives one, is always the last cell of the caption
        // row.
        if (!string.IsNullOrEmpty(this.parent.GetTheme().DialogBorder.RightTopUrl))
        {
            TableCell cell = new TableCell();
            row.Cells.Add(cell);
            cell.Width = Unit.Pixel(1);
            cell.Attributes["vAlign"] = "bottom";
            Image img = new Image();
            cell.Controls.Add(img);
            img.ImageUrl = this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().DialogBorder.RightTopUrl);
        }
    }

    /// <summary>
    /// Fills row 2 with an optional bottom-left corner, a stretching middle cell and an optional
    /// bottom-right corner. Each of these cells gets BottomUrl as a background tiled across and
    /// anchored at the bottom.
    /// </summary>
    private void CreateBottomTable()
    {
        Table btnTable = this.CreateTable();
        this._outerBorderTable.Rows[2].Cells[0].Controls.Add(btnTable);
        TableRow row = new TableRow();
        btnTable.Rows.Add(row);
        if (!string.IsNullOrEmpty(this.parent.GetTheme().DialogBorder.LeftBottomUrl))
        {
            TableCell cell = new TableCell();
            this.ApplyBackImage(cell, this.parent.GetTheme().DialogBorder.BottomUrl, "repeat-x", "bottom");
            row.Cells.Add(cell);
            cell.Width = Unit.Pixel(1);
            cell.Attributes["vAlign"] = "bottom";
            Image i = new Image();
            i.ImageUrl = this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().DialogBorder.LeftBottomUrl);
            cell.Controls.Add(i);
        }

        TableCell bottomCell = new TableCell();
        row.Cells.Add(bottomCell);
        Image img = new Image();
        bottomCell.Controls.Add(img);
        // The image control is added either way; it only receives a URL when the theme defines
        // BottomUrl.
        if (!string.IsNullOrEmpty(this.parent.GetTheme().DialogBorder.BottomUrl))
        {
            img.ImageUrl = this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().DialogBorder.BottomUrl);
        }

        bottomCell.Style.Add("white-space", "nowrap");
        // As in the caption cell, content is clipped only when the parent has a set width.
        if (!this.parent.Width.IsEmpty)
        {
            bottomCell.Style.Add("overflow", "hidden");
        }

        bottomCell.Text = "<div style=\"width:2px;height:1px;overflow:hidden;\">&nbsp;&nbsp;</div>";
        this.ApplyBackImage(bottomCell, this.parent.GetTheme().DialogBorder.BottomUrl, "repeat-x", "bottom");
        if (!string.IsNullOrEmpty(this.parent.GetTheme().DialogBorder.RightBottomUrl))
        {
            TableCell cell = new TableCell();
            row.Cells.Add(cell);
            cell.Width = Unit.Pixel(1);
            cell.Attributes["vAlign"] = "bottom";
            this.ApplyBackImage(cell, this.parent.GetTheme().DialogBorder.BottomUrl, "repeat-x", "bottom");
            Image imgrb = new Image();
            // The corner image is floated to the right so it stays against the right edge of its
            // cell.
            imgrb.Style.Add("float", "right");
            imgrb.Style.Add("clear", "none");
            cell.Controls.Add(imgrb);
            imgrb.ImageUrl = this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().DialogBorder.RightBottomUrl);
        }
    }

    /// <summary>
    /// Fills row 1 with an optional left border cell, the content cell and an optional right border
    /// cell. Each border cell shows its image and also tiles it vertically as a background,
    /// anchored toward the content cell.
    /// </summary>
    private void CreateContentTable()
    {
        Table contentTable = this.CreateTable();
        contentTable.Width = Unit.Percentage(100.0);
        this._outerBorderTable.Rows[1].Cells[0].Controls.Add(contentTable);
        TableRow row = new TableRow();
        contentTable.Rows.Add(row);
        if (!string.IsNullOrEmpty(this.parent.GetTheme().DialogBorder.LeftUrl))
        {
            TableCell cell = new TableCell();
            row.Cells.Add(cell);
            cell.Width = Unit.Pixel(1);
            cell.Attributes["vAlign"] = "bottom";
            Image i = new Image();
            cell.Controls.Add(i);
            string imgUrl = this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().DialogBorder.LeftUrl);
            i.ImageUrl = imgUrl;
            cell.Style.Add("Background-Image", "url(" + imgUrl + ")");
            cell.Style.Add("Background-Repeat", "repeat-y");
            cell.Style.Add("Background-Position", "right");
        }

        TableCell contentCell = new TableCell();
        row.Cells.Add(contentCell);
        contentCell.CssClass = "C1WebDialog_Content";
        contentCell.ApplyStyle(this.parent.GetTheme().ContentStyle);
        contentCell.HorizontalAlign = this.parent.GetTheme().ContentStyle.HorizontalAlign;
        contentCell.VerticalAlign = this.parent.GetTheme().ContentStyle.VerticalAlign;
        contentCell.Width = Unit.Percentage(100.0);
        this.ApplyBackImage(contentCell, this.parent.GetTheme().ContentStyle.BackgroundImageUrl);
        // The parent's Height.Value is used as a plain number. Above 40, 32 is taken off for the
        // caption and bottom rows; for example, 300 gives a 268px content cell. At 40 or less,
        // including an empty height whose value is 0, no height is set.
        double height = this.parent.Height.Value;
        if (height > 40)
        {
            height -= 16.0; //top
            height -= 16.0; //bottom
            contentCell.Height = Unit.Pixel((int) height);
        }

        // The parent's content container is placed in the middle cell, between the two border
        // cells.
        contentCell.Controls.Add(this.parent.GetContentContainer());
        if (!string.IsNullOrEmpty(this.parent.GetTheme().DialogBorder.RightUrl))
        {
            TableCell cell = new TableCell();
            row.Cells.Add(cell);
            cell.Width = Unit.Pixel(1);
            cell.Attributes["vAlign"] = "bottom";
            Image i = new Image();
            cell.Controls.Add(i);
            string imgUrl = this.parent.ResolveClientUrlOrResource(this.parent.GetTheme().DialogBorder.RightUrl);
            i.ImageUrl = imgUrl;
            cell.Style.Add("Background-Image", "url(" + imgUrl + ")");
            cell.Style.Add("Background-Repeat", "repeat-y");
            cell.Style.Add("Background-Position", "left");
        }
    }

    /// <summary>
    /// Each step writes into its own fixed row of the outer table, so the call order does not
    /// change where a section appears. The outer table must already have its three rows and cells.
    /// </summary>
    private void Build()
    {
        this.CreateCaptionTable();
        this.CreateContentTable();
        this.CreateBottomTable();
    }
}
