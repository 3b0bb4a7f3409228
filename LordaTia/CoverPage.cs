/*
 * A fixed dialog shows one text box per title-block default, each filled from the Settings08
 * registry value T1, T2 and so on, with the matching default passed along. OK writes every box
 * back under the same name and then has the registry object update the document's fields, while
 * Cancel writes nothing.
 */
using System.Windows.Forms;

namespace LordaTia
{
    /// <summary>
    /// The cover page's title block: its five lines, read from and stored in the registry's
    /// settings, after which the document's title block fields are brought up to date.
    /// </summary>
    class CoverPage : Form
    {
        private static readonly string[] Defaults = Registry.TitleBlockDefaults;

        /// <summary>
        /// Sized from Defaults, so box i pairs with Defaults[i] and the registry name T(i+1).
        /// </summary>
        private readonly TextBox[] lines = new TextBox[Defaults.Length];

        public CoverPage()
        {
            Text = "Cover Page";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            // The height gives 28 per line plus 40 for the button row, so five defaults make it
            // 180.
            ClientSize = new System.Drawing.Size(420, 40 + 28 * Defaults.Length);
            for (int i = 0; i < Defaults.Length; i++)
            {
                lines[i] = new TextBox
                {
                    Name = "T" + (i + 1),
                    Text = Registry.getRegistryValue("Settings08", "T" + (i + 1), Defaults[i]),
                    Bounds = new System.Drawing.Rectangle(10, 10 + 28 * i, 400, 24)
                };
                Controls.Add(lines[i]);
            }
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Bounds = new System.Drawing.Rectangle(250, 10 + 28 * Defaults.Length, 75, 24) };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Bounds = new System.Drawing.Rectangle(335, 10 + 28 * Defaults.Length, 75, 24) };
            ok.Click += (s, e) => store();
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        private void store()
        {
            Registry registry = new Registry(true);
            for (int i = 0; i < lines.Length; i++)
            {
                registry.setRegistryValue("Settings08", "T" + (i + 1), lines[i].Text);
            }
            // This runs after every value is written, so the fields are updated from the new
            // lines.
            registry.getAndUpdateFields();
        }
    }
}
