// What VB's compiler gives a Windows Forms project as My.MyProject: Computer, Application and
// Forms with the default formMain instance, for Module1 and MDL_COMM.
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace LD_CALIB.My
{
    internal class MyComputer : Microsoft.VisualBasic.Devices.Computer
    {
    }

    internal class MyApplication : Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase
    {
    }

    [StandardModule]
    [HideModuleName]
    internal static class MyProject
    {
        private static MyComputer m_Computer;
        private static MyApplication m_Application;
        private static MyForms m_Forms;

        internal static MyComputer Computer
        {
            get { return m_Computer ??= new MyComputer(); }
        }

        internal static MyApplication Application
        {
            get { return m_Application ??= new MyApplication(); }
        }

        internal static MyForms Forms
        {
            get { return m_Forms ??= new MyForms(); }
        }

        internal sealed class MyForms
        {
            private global::LD_CALIB.formMain m_formMain;

            // The default instance is made on first use, and again after it was disposed.
            public global::LD_CALIB.formMain formMain
            {
                get
                {
                    if (m_formMain == null || m_formMain.IsDisposed)
                    {
                        m_formMain = new global::LD_CALIB.formMain();
                    }
                    return m_formMain;
                }
                set { m_formMain = value; }
            }
        }
    }
}
