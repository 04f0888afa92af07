namespace PNAGrabber.My
{
    /// <summary>
    /// The My.* objects the form uses (Computer.FileSystem, Application.CommandLineArgs and Info, Forms.AboutBox1),
    /// taken from Microsoft.VisualBasic's own classes since C# does not generate them.
    /// </summary>
    internal static class MyProject
    {
        internal static readonly Microsoft.VisualBasic.Devices.Computer Computer = new Microsoft.VisualBasic.Devices.Computer();
        internal static readonly Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase Application = new Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase();

        internal static class Forms
        {
            private static global::PNAGrabber.AboutBox1 _AboutBox1;

            internal static global::PNAGrabber.AboutBox1 AboutBox1
            {
                get
                {
                    if (_AboutBox1 == null || _AboutBox1.IsDisposed) _AboutBox1 = new global::PNAGrabber.AboutBox1();
                    return _AboutBox1;
                }
            }
        }
    }
}

namespace PNAGrabber.My.Resources
{
}
