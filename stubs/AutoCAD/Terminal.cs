// Part of the host stand-in: the command line that prompts read from and messages go to, and the
// driver that lets "!" lines work the modal dialog on screen.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace StandIn
{
    public static class Terminal
    {
        private static string peeked;
        public static TextReader In { get; set; } = Console.In;
        public static TextWriter Out { get; set; } = Console.Out;

        public static void Write(string text) { Out.Write(text); Out.Flush(); }

        /// <summary>The next input line without taking it; null at the end of the input.</summary>
        public static string Peek() => peeked ?? (peeked = In.ReadLine());

        public static string ReadLine()
        {
            var line = Peek();
            peeked = null;
            return line;
        }

        /// <summary>Reads the answer to a prompt and echoes it; null when the input has ended.</summary>
        public static string Answer()
        {
            var line = ReadLine();
            Write((line ?? "*cancel*") + Environment.NewLine);
            return line?.Trim();
        }
    }

    /// <summary>
    /// While a modal form is open, a timer takes the input's next line: "!click NAME", "!set NAME VALUE"
    /// or "!file PATH" work that form; any other line, or the end of the input, closes it. Each line gets
    /// its own timer, so a form opened by a click is driven too.
    /// </summary>
    public static class DialogDriver
    {
        private static readonly HashSet<Form> Busy = new HashSet<Form>();
        private static readonly HashSet<Form> Announced = new HashSet<Form>();

        public static void Start() => NewTimer();

        /// <summary>Disposes the forms shown, while the graphics library is still there to do it.</summary>
        public static void DisposeForms()
        {
            foreach (var form in Announced) form.Dispose();
        }

        private static Timer NewTimer()
        {
            var timer = new Timer { Interval = 20 };
            timer.Tick += Tick;
            timer.Start();
            return timer;
        }

        private static Form TopForm => Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal);

        private static void Tick(object sender, EventArgs e)
        {
            var form = TopForm;
            if (form == null || Busy.Contains(form)) return;
            Busy.Add(form);
            try
            {
                if (Announced.Add(form))
                    Terminal.Write("[" + (form.GetType().Name == "MessageBoxForm" ? "MessageBox" : "Dialog") + ": " + Describe(form) + "]" + Environment.NewLine);
                // The end of the input or any line but a "!" one closes the form; *cancel* is taken for it.
                var line = Terminal.Peek();
                if (line == null || !line.StartsWith("!"))
                {
                    if (line == "*cancel*") Terminal.Write(Terminal.ReadLine() + Environment.NewLine);
                    form.Close();
                    return;
                }
                Terminal.ReadLine();
                Terminal.Write(line + Environment.NewLine);
                using (NewTimer())
                {
                    try { Perform(form, line); }
                    catch (Exception ex) { Terminal.Write("*" + ex.Message + "*" + Environment.NewLine); }
                }
            }
            finally { Busy.Remove(form); }
        }

        private static string Describe(Form form)
        {
            // Mono's message box draws its text, kept in a private field.
            var text = form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
            return text != null ? (string)text.GetValue(form) : form.Text;
        }

        private static void Perform(Form form, string line)
        {
            var parts = line.Split(new[] { ' ' }, 3);
            var verb = parts[0];
            var name = parts.Length > 1 ? parts[1] : "";
            var value = parts.Length > 2 ? parts[2] : "";
            if (verb == "!file")
            {
                // A file dialog: its editable box takes the path and its accept button confirms it,
                // once the dialog has finished filling its file view as a user would wait for it.
                var path = line.Substring("!file".Length).Trim();
                for (var until = DateTime.Now.AddMilliseconds(500); DateTime.Now < until; System.Threading.Thread.Sleep(10))
                    Application.DoEvents();
                form.Controls.OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = path;
                ((IButtonControl)form.AcceptButton).PerformClick();
                return;
            }
            var control = form.Controls.Find(name, true).FirstOrDefault()
                ?? All(form).FirstOrDefault(c => c is ButtonBase && c.Text.Replace("&", "") == name)
                ?? throw new ArgumentException("No control " + name);
            if (verb == "!click")
            {
                if (control is Button button) button.PerformClick();
                else throw new ArgumentException(name + " is not a button");
            }
            else if (verb == "!set")
            {
                bool on = value == "1" || value.Equals("true", StringComparison.OrdinalIgnoreCase);
                switch (control)
                {
                    case NumericUpDown numeric: numeric.Value = decimal.Parse(value, System.Globalization.CultureInfo.InvariantCulture); break;
                    case ComboBox combo: combo.SelectedIndex = int.Parse(value); break;
                    case ListBox list: list.SelectedIndex = int.Parse(value); break;
                    case CheckBox check: check.Checked = on; break;
                    case RadioButton radio: radio.Checked = on; break;
                    default: control.Text = value; break;
                }
            }
            else throw new ArgumentException("Unknown dialog action " + verb);
        }

        private static IEnumerable<Control> All(Control parent) =>
            parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
    }
}
