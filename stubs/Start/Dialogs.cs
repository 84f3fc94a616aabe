// The start program's dialog actions: a script line starting with "@" acts on the newest open window, as a
// user would (see README.md, "Dialogs in a script").
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using StandIn;

namespace HostStart
{
    public static class Dialogs
    {
        /// <summary>The newest open window; one whose result is set (a message box just answered) is on its way out.</summary>
        private static Form Active => Live.LastOrDefault(f => f.Visible && f.DialogResult == DialogResult.None)
            ?? Live.LastOrDefault(f => f.Visible) ?? Live.LastOrDefault();

        /// <summary>The open forms less those disposed: under Mono a dialog whose Load threw stays among the open forms,
        /// disposed but "visible", and would take the dialog lines meant for the next one.</summary>
        internal static IEnumerable<Form> Live => Application.OpenForms.Cast<Form>().Where(f => !f.IsDisposed).ToList();

        private static Control Find(Control parent, string name) => FindBy(parent, name, false) ?? FindBy(parent, name, true) ?? FindByType(parent, name);

        /// <summary>"Type#n": the n-th control (from 0, in tree order) of a type, for unnamed controls such as a file dialog's.</summary>
        private static Control FindByType(Control parent, string name)
        {
            var p = name.Split('#');
            if (p.Length != 2 || !int.TryParse(p[1], out var n)) return null;
            return All(parent).Where(c => c.GetType().Name.Equals(p[0], StringComparison.OrdinalIgnoreCase)).Skip(n).FirstOrDefault();
        }
        private static IEnumerable<Control> All(Control parent) => parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));

        /// <summary>A control by name, or (for unnamed buttons such as a message box's) by its text.</summary>
        private static Control FindBy(Control parent, string name, bool byText)
        {
            foreach (Control c in parent.Controls)
            {
                if (string.Equals(byText ? c.Text.Replace("&", "") : c.Name, name, StringComparison.OrdinalIgnoreCase)) return c;
                var x = FindBy(c, name, byText);
                if (x != null) return x;
            }
            return null;
        }

        /// <summary>A control without a name (as in the file dialogs): "Type#n", the n-th of its type, or the one whose text is given.</summary>
        private static Control Unnamed(Control form, string key)
        {
            var all = new System.Collections.Generic.List<Control>();
            void Walk(Control p) { foreach (Control c in p.Controls) { all.Add(c); Walk(c); } }
            Walk(form);
            var hash = key.LastIndexOf('#');
            if (hash > 0 && int.TryParse(key.Substring(hash + 1), out var n))
                return all.Where(c => c.GetType().Name.Equals(key.Substring(0, hash), StringComparison.OrdinalIgnoreCase)).ElementAtOrDefault(n);
            return all.FirstOrDefault(c => c.Name.Length == 0 && c.Text == key);
        }

        /// <summary>
        /// @forms | @show | @set NAME text | @key NAME Enter|Tab... | @check NAME on|off | @select NAME index[,index...]|text |
        /// @cell GRID row column text | @click NAME | @close [ok|cancel] | @shot file.png
        /// </summary>
        public static void Run(string line)
        {
            CommandLine.Write(line + "\n");
            var parts = line.Substring(1).Split(new[] { ' ' }, 3, StringSplitOptions.RemoveEmptyEntries);
            if (parts.Length == 0) return;
            var verb = parts[0].ToLowerInvariant();
            var form = Active;
            if (verb == "forms") { foreach (Form f in Application.OpenForms) CommandLine.Write($"  {f.Name} \"{f.Text}\"{(f.Modal ? " (modal)" : "")}\n"); return; }
            if (form == null) { CommandLine.Write("; no dialog is open\n"); return; }
            // Mono leaves a dialog disabled after a modal dialog it opened ends by Hide; Windows enables it again
            if (!form.Enabled && !Application.OpenForms.Cast<Form>().Any(f => f != form && f.Visible && f.Modal)) form.Enabled = true;
            try
            {
                switch (verb)
                {
                    case "show": Show(form, 1); return;
                    case "close":
                        form.DialogResult = parts.Length > 1 && parts[1].Equals("ok", StringComparison.OrdinalIgnoreCase) ? DialogResult.OK : DialogResult.Cancel;
                        form.Close();
                        return;
                    case "shot":
                        // the window's area of the screen (under Mono DrawToBitmap paints only the background); under
                        // Xvfb without a window manager a window has no frame, so its client area is all of it
                        var area = form.RectangleToScreen(form.ClientRectangle);
                        using (var bmp = new System.Drawing.Bitmap(Math.Max(1, area.Width), Math.Max(1, area.Height)))
                        using (var g = System.Drawing.Graphics.FromImage(bmp))
                        {
                            form.Refresh();
                            g.CopyFromScreen(area.Location, System.Drawing.Point.Empty, bmp.Size);
                            bmp.Save(parts[1]);
                        }
                        return;
                }
                var c = parts.Length > 1 ? Find(form, parts[1]) ?? Unnamed(form, parts[1]) : null;
                if (c == null) { CommandLine.Write("; no control " + (parts.Length > 1 ? parts[1] : "") + " on " + form.Name + "\n"); return; }
                var arg = parts.Length > 2 ? parts[2] : "";
                switch (verb)
                {
                    case "click":
                        // the action itself runs from the message queue (see Program), so a dialog the click opens takes the next lines
                        if (c is Button b) b.PerformClick();
                        else if (c is RadioButton r) r.Checked = true;
                        else if (c is CheckBox cb) cb.Checked = !cb.Checked;
                        else typeof(Control).GetMethod("OnClick", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(c, new object[] { EventArgs.Empty });
                        break;
                    case "set":
                        if (c is NumericUpDown nud) nud.Value = decimal.Parse(arg, CultureInfo.InvariantCulture);
                        else if (c is ComboBox combo && combo.DropDownStyle == ComboBoxStyle.DropDownList) combo.SelectedIndex = combo.FindStringExact(arg);
                        else c.Text = arg;
                        break;
                    case "key":
                        // a key pressed in the control, as its KeyDown handler sees it
                        typeof(Control).GetMethod("OnKeyDown", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                            .Invoke(c, new object[] { new KeyEventArgs((Keys)Enum.Parse(typeof(Keys), arg, true)) });
                        break;
                    case "check":
                        var on = !arg.Equals("off", StringComparison.OrdinalIgnoreCase);
                        if (c is CheckBox chk) chk.Checked = on; else if (c is RadioButton rad) rad.Checked = on;
                        break;
                    case "select": Select(c, arg); break;
                    case "cell":
                        var g = (DataGridView)c; var p = arg.Split(new[] { ' ' }, 3);
                        var cell = g.Rows[int.Parse(p[0], CultureInfo.InvariantCulture)].Cells[p[1]];
                        g.CurrentCell = cell; g.BeginEdit(false);
                        // typed into the editing box when the cell has one (committing the edit keeps that text), else set
                        if (g.EditingControl != null) g.EditingControl.Text = p.Length > 2 ? p[2] : ""; else cell.Value = p.Length > 2 ? p[2] : "";
                        g.EndEdit();
                        break;
                    default: CommandLine.Write("; unknown dialog action " + verb + "\n"); break;
                }
            }
            catch (Exception ex)
            {
                while (ex is System.Reflection.TargetInvocationException && ex.InnerException != null) ex = ex.InnerException;
                CommandLine.Write("; error: " + ex.GetType().Name + ": " + ex.Message + "\n");
            }
        }

        private static void Select(Control c, string arg)
        {
            bool numeric = arg.Split(',').All(x => int.TryParse(x.Trim(), out _));
            switch (c)
            {
                case CheckedListBox clb:
                    foreach (var x in arg.Split(',')) clb.SetItemChecked(int.Parse(x.Trim()), true);
                    break;
                case ListBox lb:
                    if (lb.SelectionMode == SelectionMode.MultiExtended || lb.SelectionMode == SelectionMode.MultiSimple) lb.ClearSelected();
                    if (numeric) foreach (var x in arg.Split(',')) lb.SetSelected(int.Parse(x.Trim()), true);
                    else lb.SelectedIndex = lb.FindStringExact(arg);
                    break;
                case ComboBox cb: cb.SelectedIndex = numeric ? int.Parse(arg) : cb.FindStringExact(arg); break;
                case ListView lv:
                    foreach (ListViewItem it in lv.Items) it.Selected = false;
                    if (numeric) foreach (var x in arg.Split(',')) { var it = lv.Items[int.Parse(x.Trim())]; it.Selected = true; if (lv.CheckBoxes) it.Checked = true; }
                    else { var it = lv.FindItemWithText(arg); if (it != null) { it.Selected = true; if (lv.CheckBoxes) it.Checked = true; } }
                    break;
                case TabControl tc: tc.SelectedIndex = numeric ? int.Parse(arg) : tc.TabPages.IndexOfKey(arg); break;
                case TreeView tv:
                    tv.SelectedNode = tv.Nodes.Cast<TreeNode>().FirstOrDefault(n => n.Text == arg);
                    break;
            }
        }

        private static void Show(Control parent, int depth)
        {
            if (depth == 1) CommandLine.Write($"{parent.Name} \"{parent.Text}\"\n");
            // a message box draws its text itself: shown from its private field
            var message = depth == 1 ? parent.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)?.GetValue(parent) : null;
            if (message != null) CommandLine.Write($"  \"{message}\"\n");
            foreach (Control c in parent.Controls.Cast<Control>().OrderBy(x => x.TabIndex))
            {
                var pad = new string(' ', depth * 2);
                string value;
                switch (c)
                {
                    case CheckBox cb: value = cb.Text + (cb.CheckState == CheckState.Indeterminate ? " [-]" : cb.Checked ? " [x]" : " [ ]"); break;
                    case RadioButton rb: value = rb.Text + (rb.Checked ? " (o)" : " ( )"); break;
                    case CheckedListBox clb: value = Items(clb.Items, clb) + " checked " + string.Join(",", clb.CheckedIndices.Cast<int>()); break;
                    case ListBox lb: value = Items(lb.Items, lb) + " selected " + string.Join(",", lb.SelectedIndices.Cast<int>()); break;
                    case ComboBox co: value = "\"" + co.Text + "\" of " + Items(co.Items, co); break;
                    case ListView lv: value = string.Join(" | ", lv.Items.Cast<ListViewItem>().Select(i => (i.Selected || i.Checked ? "*" : "") + string.Join(";", i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text)))); break;
                    case DataGridView g: value = g.Rows.Count + " rows: " + string.Join(" | ", g.Rows.Cast<DataGridViewRow>().Take(20).Select(r => string.Join(";", r.Cells.Cast<DataGridViewCell>().Select(x => Convert.ToString(x.Value, CultureInfo.InvariantCulture))))); break;
                    default: value = "\"" + c.Text + "\""; break;
                }
                if (c.Name.Length > 0 || c.Controls.Count == 0) CommandLine.Write($"{pad}{c.Name} ({c.GetType().Name}{(c.Enabled ? "" : ", disabled")}{(c.Visible ? "" : ", hidden")}): {value}\n");
                if (c.Controls.Count > 0 && !(c is NumericUpDown) && !(c is DataGridView)) Show(c, depth + 1);
            }
        }

        // an item shows as the list shows it (its DisplayMember where one is set)
        private static string Items(IList items, ListControl list) => "[" + string.Join(", ", items.Cast<object>().Take(30).Select(o => list.GetItemText(o))) + (items.Count > 30 ? ", ..." : "") + "]";
    }
}
