using System.Windows.Forms;

namespace LordaTia
{
    /// <summary>A small window whose bar follows the lines of the export as they are printed.</summary>
    class Progress : Form
    {
        private readonly ProgressBar bar;

        public Progress(int lines)
        {
            Text = "PowerPad";
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new System.Drawing.Size(300, 30);
            bar = new ProgressBar { Dock = DockStyle.Fill, Minimum = 0, Maximum = lines };
            Controls.Add(bar);
        }

        public void update(int line)
        {
            bar.Value = System.Math.Min(System.Math.Max(line, bar.Minimum), bar.Maximum);
        }
    }
}
