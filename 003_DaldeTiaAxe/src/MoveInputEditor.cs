using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace DaldeTia.Axe
{
    /// <summary>
    /// PropertyGrid editor of a move value: the user types the value and a new UserInfo is
    /// returned; the property's own setter then sends the move.
    /// </summary>
    public class MoveInputEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            IWindowsFormsEditorService service = null;
            if (provider != null)
                service = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            if (service == null) return value;

            using (Form form = new Form())
            {
                TextBox input = new TextBox();
                Button ok = new Button();
                Button cancel = new Button();
                form.Text = (context != null && context.PropertyDescriptor != null) ? context.PropertyDescriptor.DisplayName : "Move";
                form.FormBorderStyle = FormBorderStyle.FixedDialog;
                form.StartPosition = FormStartPosition.CenterParent;
                form.MinimizeBox = false;
                form.MaximizeBox = false;
                form.ClientSize = new System.Drawing.Size(220, 70);
                input.SetBounds(10, 10, 200, 20);
                input.Text = (value is UserInfo) ? ((UserInfo)value).data.ToString() : "";
                ok.SetBounds(54, 40, 75, 23);
                ok.Text = "OK";
                ok.DialogResult = DialogResult.OK;
                cancel.SetBounds(135, 40, 75, 23);
                cancel.Text = "Cancel";
                cancel.DialogResult = DialogResult.Cancel;
                form.Controls.AddRange(new Control[] { input, ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                if (service.ShowDialog(form) == DialogResult.OK) return new UserInfo(input.Text);
            }
            return value;
        }
    }
}
