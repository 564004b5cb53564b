namespace TitleEditor.My
{
    /// <summary>
    /// The object behind My.Application (Info: the program's folder, version, ...). The program
    /// starts in Program.Main, so this is the plain application base, not the forms application model.
    /// </summary>
    internal class MyApplication : Microsoft.VisualBasic.ApplicationServices.ApplicationBase
    {
    }

    /// <summary>
    /// The object behind My.Computer.
    /// </summary>
    internal class MyComputer : Microsoft.VisualBasic.Devices.Computer
    {
    }
}
