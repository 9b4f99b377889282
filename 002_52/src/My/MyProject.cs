using System;
using System.Windows.Forms;

namespace レッスン5_2.My
{
    // What Form1.cs uses of Visual Basic's My namespace: each form's one default instance, made
    // anew once it is disposed, and the program's start.
    internal static class MyProject
    {
        internal static readonly MyForms Forms = new MyForms();

        [STAThread]
        internal static void Main()
        {
            Application.Run(Forms.Form1);
        }

        internal sealed class MyForms
        {
            private Form1 m_Form1;
            private Form2 m_Form2;

            public Form1 Form1
            {
                get
                {
                    return m_Form1 = CreateInstance(m_Form1);
                }
            }

            public Form2 Form2
            {
                get
                {
                    return m_Form2 = CreateInstance(m_Form2);
                }
            }

            private static T CreateInstance<T>(T instance) where T : Form, new()
            {
                return instance == null || instance.IsDisposed ? new T() : instance;
            }
        }
    }
}
