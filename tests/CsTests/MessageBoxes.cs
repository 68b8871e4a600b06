using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CsTests
{
    /// <summary>
    /// Runs desktop code while a timer watches the open forms: each message box that opens is
    /// read and answered in turn (OK when no answer is left); any other new form is handed to
    /// onForm from the message loop.
    /// </summary>
    public static class MessageBoxes
    {
        static readonly FieldInfo text = typeof(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic)
            .GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);

        public static List<string> Answering(Action action, Action<Form> onForm, params DialogResult[] answers)
        {
            var texts = new List<string>();
            var seen = new HashSet<Form>();
            foreach (Form f in Application.OpenForms)
                seen.Add(f);
            var queue = new Queue<DialogResult>(answers);
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                foreach (Form f in new ArrayList(Application.OpenForms))
                {
                    if (!seen.Add(f))
                        continue;
                    if (f.GetType().DeclaringType == typeof(MessageBox))
                    {
                        texts.Add((string)text.GetValue(f));
                        f.DialogResult = queue.Count > 0 ? queue.Dequeue() : DialogResult.OK;
                    }
                    else if (onForm != null)
                        f.BeginInvoke(onForm, f);
                }
            };
            timer.Start();
            try { action(); }
            finally { timer.Dispose(); }
            return texts;
        }

        public static List<string> Answering(Action action, params DialogResult[] answers)
        {
            return Answering(action, null, answers);
        }
    }
}
