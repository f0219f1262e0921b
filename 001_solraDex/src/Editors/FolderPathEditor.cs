using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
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

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext c)
        {
            return UITypeEditorEditStyle.Modal;
        }

        /// <summary>
        /// Shows a folder dialog, starting at the current value if there is one, only when the
        /// session value is "2D" or "3D"; otherwise, or when no folder is picked, falls back to the
        /// base editor, which leaves the value unchanged.
        /// </summary>
        public override object EditValue(ITypeDescriptorContext c, IServiceProvider e, object x)
        {
            FolderBrowserDialog bharDiRv = null;
            string text = SessionHolder.GYJpvPgHQp;
            bool flag = Operators.CompareString(text, "2D", false) == 0;
            if (flag)
            {
                using (bharDiRv = new FolderBrowserDialog())
                {
                    bool flag2 = x != null;
                    if (flag2)
                    {
                        bharDiRv.SelectedPath = x.ToString();
                    }
                    bharDiRv.ShowDialog();
                    // An empty path means the dialog was cancelled, so the old value is kept.
                    bool flag3 = Operators.CompareString(bharDiRv.SelectedPath, "", false) != 0;
                    if (flag3)
                    {
                        return bharDiRv.SelectedPath;
                    }
                }
            }
            bool flag4 = Operators.CompareString(text, "3D", false) == 0;
            if (flag4)
            {
                using (FolderBrowserDialog bharDiRv2 = new FolderBrowserDialog())
                {
                    bool flag5 = x != null;
                    if (flag5)
                    {
                        bharDiRv2.SelectedPath = x.ToString();
                    }
                    bharDiRv2.ShowDialog();
                    bool flag6 = Operators.CompareString(bharDiRv2.SelectedPath, "", false) != 0;
                    if (flag6)
                    {
                        return bharDiRv2.SelectedPath;
                    }
                }
            }
            return base.EditValue(c, e, RuntimeHelpers.GetObjectValue(x));
        }

        private OpenFileDialog fileDialog;
    }
}
