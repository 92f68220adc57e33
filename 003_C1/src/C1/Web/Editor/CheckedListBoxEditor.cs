/*
 * Gives design-time editing of flag enum properties through a drop-down CheckedListBox. EditValue
 * fills the list with each nonzero enum value, checks the ones fully contained in the current
 * value, and shows it through the Windows Forms editor service. While it is open, the item-check
 * handler keeps checks in step with the combined bits, and the key handler closes it. Unless
 * Escape canceled it, the checked names are joined with commas and parsed back through the
 * property's type converter.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Text;
using System.Windows.Forms;
using System.Windows.Forms.Design;
namespace C1.Web.Editor {
   internal class CheckedListBoxEditor : UITypeEditor {
      private IWindowsFormsEditorService m_service;
      private CheckedListBox m_extCheckedListBox;
      private bool m_isCanceled;
      /// <summary>
      /// True while OnCheckedListBoxItemCheck rewrites checks, so the ItemCheck events raised by
      /// its own SetItemChecked calls are ignored instead of recursing.
      /// </summary>
      private bool m_selfSet;
      public CheckedListBoxEditor() {
         m_extCheckedListBox = new CheckedListBox();
         m_extCheckedListBox.BorderStyle = BorderStyle.None;
         m_extCheckedListBox.CheckOnClick = true;
         m_extCheckedListBox.ThreeDCheckBoxes = false;
	      m_extCheckedListBox.KeyPress += new KeyPressEventHandler(OnCheckedListBoxKeyPress);
	      m_extCheckedListBox.ItemCheck += new ItemCheckEventHandler(OnCheckedListBoxItemCheck);

      }

      public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) {
        return UITypeEditorEditStyle.DropDown;
      }

      public override object
         EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value) {
         m_service = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
         if (m_service == null) {
            return value;
         }
         m_extCheckedListBox.Items.Clear();
         // Add all enum values to checkedlistbox
         foreach (object item in Enum.GetValues(context.PropertyDescriptor.PropertyType)) {
            // Zero is skipped because value & 0 always equals 0, so it would show as checked for
            // every value.
            if ((int)item != 0) {
               // An item is checked only when all of its bits are set, so value 5 checks items 1
               // and 4 but not 2.
               CheckState isChecked = (((int)value & (int)item) == (int)item) ? CheckState.Checked : CheckState.Unchecked;
               m_extCheckedListBox.Items.Add(item, isChecked);
            }
         }
         m_isCanceled = false;
	      m_service.DropDownControl(m_extCheckedListBox);
         // If user didn't cancel the dropdown, return new value
         if (!m_isCanceled) {
            StringBuilder builder = new StringBuilder();
            // Build string separated by commas
            foreach (object item in m_extCheckedListBox.CheckedItems) {
               if (builder.Length > 0) {
                  builder.Append(", ");
               }
               builder.Append(item.ToString());
            }
            // With nothing checked, "0" is converted so the property receives the zero value
            // rather than an empty string.
            string newValue = builder.Length > 0 ? builder.ToString() : "0";
            value = context.PropertyDescriptor.Converter.ConvertFrom(newValue);
         }
         return value;
      }


      // Close dropdown on any value-selecting key
      private void OnCheckedListBoxKeyPress(object sender, KeyPressEventArgs e) {
         // Escape sets m_isCanceled before closing, so EditValue returns the original value, while
         // Enter closes and keeps the checks.
         if (e.KeyChar == (char)Keys.Escape) {
            m_isCanceled = true;
            if (m_service != null) {
               m_service.CloseDropDown();
            }
         } else if (e.KeyChar == (char)Keys.Enter) {
            if (m_service != null) {
               m_service.CloseDropDown();
            }
         }
      }

      private void OnCheckedListBoxItemCheck(object sender, ItemCheckEventArgs e) {
         if (!m_selfSet) {
            m_selfSet = true;
            // When ItemCheck fires, the clicked item still has its old check state, so its bits
            // come from e.NewValue and not from GetItemChecked.
            int value = 0;
            for (int i = 0; i < m_extCheckedListBox.Items.Count; i++) {
               if (i != e.Index && m_extCheckedListBox.GetItemChecked(i)) {
                  value |= (int)m_extCheckedListBox.Items[i];
               }
            }
            if (e.NewValue == CheckState.Checked) {
               value |= (int)m_extCheckedListBox.Items[e.Index];
            } else {
               value &= ~(int)m_extCheckedListBox.Items[e.Index];
            }
            // Recomputes every item from the new value so composite items follow their parts; with
            // items 1, 2 and 3, checking 1 and 2 also checks 3.
            for (int i = 0; i < m_extCheckedListBox.Items.Count; i++) {
               bool check = (value & (int)m_extCheckedListBox.Items[i]) == (int)m_extCheckedListBox.Items[i];
               m_extCheckedListBox.SetItemChecked(i, check);
            }
            m_selfSet = false;
         }
      }
   }
}
