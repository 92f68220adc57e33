/*
 * Edits a flags enum property in a drop-down checked list holding one entry per nonzero enum
 * value. EditValue fills the list from the property's type and checks each value whose bits are
 * all set in the current value. It shows the list through the editor service and, unless Escape
 * cancelled, joins the checked names with commas and converts them back through the property's
 * converter. The ItemCheck handler recomputes the whole bit mask so combined flags stay
 * consistent. The list box and service reference live in fields reused across edits.
 */
using System;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.Text;

namespace C1.Web.C1WebGrid.Design {
    internal class FlagsUITypeEditor : UITypeEditor {
        IWindowsFormsEditorService _edSvc;
        CheckedListBox _listBox;
        bool _cancel, _checking;

        public FlagsUITypeEditor() {
            _listBox = new CheckedListBox();
            _listBox.BorderStyle = BorderStyle.None;
            _listBox.CheckOnClick = true;
            _listBox.ThreeDCheckBoxes = false;
            _listBox.KeyPress += new KeyPressEventHandler(_listBox_KeyPress);
            _listBox.ItemCheck += new ItemCheckEventHandler(_listBox_ItemCheck);
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext ctx) {
            return UITypeEditorEditStyle.DropDown;
        }

        // show the control
        public override object EditValue(ITypeDescriptorContext ctx, IServiceProvider provider, object value) {
            // get service
            _edSvc = (IWindowsFormsEditorService)
                provider.GetService(typeof(IWindowsFormsEditorService));
            // Without the Windows Forms editor service no drop-down can be shown, so the value
            // comes back unchanged.
            if (_edSvc == null)
                return value;

            // fill list
            _listBox.Items.Clear();
            foreach (object item in Enum.GetValues(ctx.PropertyDescriptor.PropertyType)) {
                // Zero is skipped because every value contains all of its bits, so it would always
                // show as checked.
                if ((int)item != 0) {
                    // An item is checked only when all its bits are present: with value 3, items
                    // 1, 2 and 3 are checked but 4 is not.
                    CheckState check = ((int)value & (int)item) == (int)item ? CheckState.Checked : CheckState.Unchecked;
                    _listBox.Items.Add(item, check);
                }
            }

            // drop down editor
            _cancel = false;
            _edSvc.DropDownControl(_listBox);

            // calculate result
            if (!_cancel) {
                StringBuilder sb = new StringBuilder();
                foreach (object item in _listBox.CheckedItems) {
                    if (sb.Length > 0) sb.Append(", ");
                    sb.Append(item.ToString());
                }
                // With nothing checked, "0" is converted, giving the enum's zero value instead of
                // an empty string.
                string str = sb.Length > 0 ? sb.ToString() : "0";
                value = ctx.PropertyDescriptor.Converter.ConvertFrom(str);
            }

            // done
            return value;
        }

        void _listBox_KeyPress(object sender, KeyPressEventArgs e) {
            switch (e.KeyChar) {
                // Escape sets _cancel before closing so EditValue keeps the original value; Enter
                // just closes, and the checks are converted.
                case '\x1b':
                    _cancel = true;
                    if (_edSvc != null) {
                        _edSvc.CloseDropDown();
                    }
                    break;
                case '\x0d':
                    if (_edSvc != null) {
                        _edSvc.CloseDropDown();
                    }
                    break;
            }
        }
        void _listBox_ItemCheck(object sender, ItemCheckEventArgs e) {
            // SetItemChecked below raises ItemCheck again, and _checking stops that recursion.
            if (!_checking) {
                _checking = true;

                // get new value
                int value = 0;
                for (int i = 0; i < _listBox.Items.Count; i++) {
                    // The clicked item is skipped here because during ItemCheck it still reports
                    // its old state; e.NewValue is applied instead.
                    if (i != e.Index && _listBox.GetItemChecked(i)) {
                        value = value | (int)_listBox.Items[i];
                    }
                }

                if (e.NewValue == CheckState.Checked)
                    value |= (int)_listBox.Items[e.Index];
                else value &= ~(int)_listBox.Items[e.Index];

                // update checks
                for (int i = 0; i < _listBox.Items.Count; i++) {
                    // Rechecking against the combined mask makes composite items follow their
                    // parts: checking 1 and 2 also checks an item valued 3, and unchecking 1
                    // clears it.
                    bool check = ((value & (int)_listBox.Items[i]) == (int)_listBox.Items[i]);
                    _listBox.SetItemChecked(i, check);
                }

                // done
                _checking = false;
            }
        }
    }
}
