/*
 * Test helpers that use reflection to read a field or invoke a method by name, public or not, on a
 * form. AnsweringMessageBoxes runs code that may show message boxes, closing each box a timer
 * finds and returning the texts, so a test can check what a user would have seen.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace RenleDor.Tests
{
    /// <summary>Reaches a form's designer fields and event handlers, and answers its message boxes.</summary>
    static class FormDriver
    {
        const BindingFlags Any = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

        public static T Field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, Any).GetValue(owner);
        }

        public static void Call(object owner, string method, params object[] args)
        {
            owner.GetType().GetMethod(method, Any).Invoke(owner, args);
        }

        /// <summary>Runs the action, closing each message box it shows; returns their texts.</summary>
        public static List<string> AnsweringMessageBoxes(Action action)
        {
            var texts = new List<string>();
            using (var timer = new Timer { Interval = 50 })
            {
                timer.Tick += (s, e) =>
                {
                    // Only forms whose runtime type is named MessageBoxForm are closed, and their
                    // text is read from msgbox_text. ToList copies the matches first, because
                    // closing a box changes Application.OpenForms while it is being enumerated.
                    foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToList())
                    {
                        texts.Add(Field<string>(box, "msgbox_text"));
                        box.Close();
                    }
                };
                timer.Start();
                action();
            }
            return texts;
        }
    }
}
