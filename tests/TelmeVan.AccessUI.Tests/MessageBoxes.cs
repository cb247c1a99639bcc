using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.Tests
{
    /// <summary>
    /// Runs a step of a test and closes, as a user would, each message box the step shows,
    /// keeping their captions.
    /// </summary>
    internal static class MessageBoxes
    {
        public static List<string> ClosedWhile(Action step)
        {
            var captions = new List<string>();
            using (var timer = new Timer { Interval = 100 })
            {
                timer.Tick += (sender, e) =>
                {
                    foreach (var box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToList())
                    {
                        captions.Add(box.Text);
                        box.Close();
                    }
                };
                timer.Start();
                step();
                Application.DoEvents();
            }
            return captions;
        }
    }
}
