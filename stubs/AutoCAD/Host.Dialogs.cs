// Part of the AutoCAD stand-in's host program: a message box that a plug-in shows is printed to the output, then
// answered like a prompt: the next input line presses the button of that name (an empty line presses the default
// one), and when input has ended the default button closes it. While a box is open the command loop takes no line, so
// the answer to a box that a form's button shows (no command running then) reaches the box.
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
        private static Form printedBox;

        /// <summary>A timer of its own: the command timer does not tick again while a command's message box waits.
        /// Tests start it too, to answer a job's message boxes with the lines they feed.</summary>
        public static void WatchMessageBoxes()
        {
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) => AnswerMessageBox();
            timer.Start();
        }

        /// <summary>The message box shown now, or null.</summary>
        private static Form OpenMessageBox() => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm" && f.Visible);

        private static void AnswerMessageBox()
        {
            var box = OpenMessageBox();
            if (box == null) return;
            var flags = BindingFlags.Instance | BindingFlags.NonPublic;
            if (box != printedBox)
            {
                printedBox = box;
                Out($"[{box.Text}] {box.GetType().GetField("msgbox_text", flags)?.GetValue(box) ?? ""}");
            }
            var buttons = (box.GetType().GetField("buttons", flags)?.GetValue(box) as Button[] ?? new Button[0]).Where(b => b != null).ToArray();
            if (buttons.Length == 0) return;
            var byDefault = box.AcceptButton as Button ?? buttons[0];
            bool closed = InputClosed;
            if (TryTake(out var line))
            {
                Out(line);
                (buttons.FirstOrDefault(b => b.Text.Replace("&", "").Equals(line.Trim(), StringComparison.OrdinalIgnoreCase)) ?? byDefault).PerformClick();
            }
            else if (closed) byDefault.PerformClick();
        }
    }
}
