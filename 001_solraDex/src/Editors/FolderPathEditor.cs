using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

using Microsoft.VisualBasic.CompilerServices;

using AppConfig;

namespace Editors
{
    internal class FolderPathEditor : UITypeEditor
    {
        public FolderPathEditor()
        {
            this.fileDialog = new OpenFileDialog();
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        /// <summary>
        /// Shows a folder dialog, starting at the current value if there is one, only when the
        /// session value is "2D" or "3D"; otherwise, or when no folder is picked, falls back to the
        /// base editor, which leaves the value unchanged.
        /// </summary>
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            string viewMode = SessionHolder.ViewMode;
            if (Operators.CompareString(viewMode, "2D", false) == 0 || Operators.CompareString(viewMode, "3D", false) == 0)
            {
                using (FolderBrowserDialog folderDialog = new FolderBrowserDialog())
                {
                    if (value != null)
                    {
                        folderDialog.SelectedPath = value.ToString();
                    }
                    folderDialog.ShowDialog();
                    // An empty path means the dialog was cancelled, so the old value is kept.
                    if (Operators.CompareString(folderDialog.SelectedPath, "", false) != 0)
                    {
                        return folderDialog.SelectedPath;
                    }
                }
            }
            return base.EditValue(context, provider, value);
        }

        private OpenFileDialog fileDialog;
    }
}
