/*
 * A Windows Forms dialog collects an item's length, width, height and a fragile flag, and passes
 * them to the WPF main window's doPacking along with margins read from the saved configuration.
 * LoadValues can prefill the fields before the dialog is shown. OK parses the fields, loads the
 * configuration, packs the item and then closes; any failure shows a message and leaves the dialog
 * open.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

public class frmItemToPack : Form
{
    private IContainer components;

    private Label lblLength;

    private TextBox txtLength;

    private Label lblWidth;

    private Label lblHeight;

    private TextBox txtWidth;

    private TextBox txtHeight;

    private GroupBox grpDimensions;

    private Button btnOK;

    private Button btnCancel;

    private CheckBox chkFragile;

    public frmItemToPack()
    {
        InitializeComponent();
    }

    /// <summary>
    /// ToString and the float.Parse calls in btnOK_Click both use the current culture, so prefilled
    /// values parse back unchanged.
    /// </summary>
    public void LoadValues(float fLength, float fWidth, float fHeight, bool IsFragile = false)
    {
        txtLength.Text = fLength.ToString();
        txtWidth.Text = fWidth.ToString();
        txtHeight.Text = fHeight.ToString();
        chkFragile.Checked = IsFragile;
    }

    private void btnOK_Click(object sender, EventArgs e)
    {
        // When this check returns false, the click does nothing and the dialog stays open.
        if (StringTable.StringTable.wodBlGYEIs(76))
        {
            try
            {
                // Empty or non-numeric text, such as "12cm", makes Parse throw, and the catch
                // below handles it.
                float length = float.Parse(txtLength.Text);
                float width = float.Parse(txtWidth.Text);
                float height = float.Parse(txtHeight.Text);
                Configuration config = Configuration.Deserialize(frmSettings.ConfigFile);
                // Padding stays 0 unless the fragile box is checked.
                float fragilePadding = 0f;
                float marginX = config.MarginX;
                float marginY = config.MarginY;
                float marginZ = config.MarginZ;
                float minOverlap = config.MinOverLap;
                if (chkFragile.Checked)
                {
                    fragilePadding = config.MinFragilePadding;
                }

                PackInMainWindow(length, width, height, fragilePadding, marginX, marginY, marginZ, minOverlap);
            }
            catch (Exception)
            {
                MessageBox.Show(StringTable.StringTable.e6FBeOXFMA(7806));
                return;
            }

            // Reached only when packing succeeded, because the catch returns first.
            Close();
        }
    }

    // Kept apart from btnOK_Click so that a runtime without WPF fails here, inside its try, and
    // not when the handler itself is compiled.
    private static void PackInMainWindow(float length, float width, float height, float fragilePadding, float marginX, float marginY, float marginZ, float minOverlap)
    {
        ((solraDex.window1)System.Windows.Application.Current.MainWindow).doPacking(length, width, height, fragilePadding, marginX, marginY, marginZ, minOverlap, 0);
    }

    private void btnCancel_Click(object sender, EventArgs e)
    {
        Close();
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing && components != null)
        {
            components.Dispose();
        }

        base.Dispose(disposing);
    }

    /// <summary>
    /// The group box is added last, so it sits behind the labels and text boxes and leaves them
    /// visible and clickable.
    /// </summary>
    private void InitializeComponent()
    {
        if (StringTable.StringTable.wodBlGYEIs(80))
        {
            lblLength = new Label();
            txtLength = new TextBox();
            lblWidth = new Label();
            lblHeight = new Label();
            txtWidth = new TextBox();
            txtHeight = new TextBox();
            grpDimensions = new GroupBox();
            chkFragile = new CheckBox();
            btnOK = new Button();
            btnCancel = new Button();
            SuspendLayout();
            lblLength.AutoSize = true;
            lblLength.Location = new System.Drawing.Point(46, 45);
            lblLength.Name = StringTable.StringTable.e6FBeOXFMA(7954);
            lblLength.Size = new Size(40, 13);
            lblLength.TabIndex = 1;
            lblLength.Text = StringTable.StringTable.e6FBeOXFMA(7976);
            txtLength.Location = new System.Drawing.Point(92, 41);
            txtLength.Name = StringTable.StringTable.e6FBeOXFMA(7992);
            txtLength.Size = new Size(115, 20);
            txtLength.TabIndex = 2;
            lblWidth.AutoSize = true;
            lblWidth.Location = new System.Drawing.Point(46, 84);
            lblWidth.Name = StringTable.StringTable.e6FBeOXFMA(8014);
            lblWidth.Size = new Size(35, 13);
            lblWidth.TabIndex = 3;
            lblWidth.Text = StringTable.StringTable.e6FBeOXFMA(8034);
            lblHeight.AutoSize = true;
            lblHeight.Location = new System.Drawing.Point(46, 123);
            lblHeight.Name = StringTable.StringTable.e6FBeOXFMA(8048);
            lblHeight.Size = new Size(38, 13);
            lblHeight.TabIndex = 5;
            lblHeight.Text = StringTable.StringTable.e6FBeOXFMA(8070);
            txtWidth.Location = new System.Drawing.Point(92, 80);
            txtWidth.Name = StringTable.StringTable.e6FBeOXFMA(8086);
            txtWidth.Size = new Size(115, 20);
            txtWidth.TabIndex = 4;
            txtHeight.Location = new System.Drawing.Point(92, 119);
            txtHeight.Name = StringTable.StringTable.e6FBeOXFMA(8106);
            txtHeight.Size = new Size(115, 20);
            txtHeight.TabIndex = 6;
            grpDimensions.Location = new System.Drawing.Point(27, 16);
            grpDimensions.Name = StringTable.StringTable.e6FBeOXFMA(8128);
            grpDimensions.Size = new Size(217, 171);
            grpDimensions.TabIndex = 0;
            grpDimensions.TabStop = false;
            grpDimensions.Text = StringTable.StringTable.e6FBeOXFMA(8128);
            chkFragile.AutoSize = true;
            chkFragile.Location = new System.Drawing.Point(46, 158);
            chkFragile.Name = StringTable.StringTable.e6FBeOXFMA(8144);
            chkFragile.RightToLeft = RightToLeft.Yes;
            chkFragile.Size = new Size(60, 17);
            chkFragile.TabIndex = 7;
            chkFragile.Text = StringTable.StringTable.e6FBeOXFMA(8168);
            chkFragile.UseVisualStyleBackColor = true;
            btnOK.Location = new System.Drawing.Point(50, 210);
            btnOK.Name = StringTable.StringTable.e6FBeOXFMA(8188);
            btnOK.Size = new Size(75, 23);
            btnOK.TabIndex = 8;
            btnOK.Text = StringTable.StringTable.e6FBeOXFMA(8202);
            btnOK.UseVisualStyleBackColor = true;
            btnOK.Click += btnOK_Click;
            btnCancel.Location = new System.Drawing.Point(147, 210);
            btnCancel.Name = StringTable.StringTable.e6FBeOXFMA(8210);
            btnCancel.Size = new Size(75, 23);
            btnCancel.TabIndex = 9;
            btnCancel.Text = StringTable.StringTable.e6FBeOXFMA(8232);
            btnCancel.UseVisualStyleBackColor = true;
            btnCancel.Click += btnCancel_Click;
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(273, 254);
            Controls.Add(chkFragile);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            Controls.Add(txtHeight);
            Controls.Add(txtWidth);
            Controls.Add(lblHeight);
            Controls.Add(lblWidth);
            Controls.Add(txtLength);
            Controls.Add(lblLength);
            Controls.Add(grpDimensions);
            Name = "frmItemToPack";
            Text = StringTable.StringTable.e6FBeOXFMA(8248);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
