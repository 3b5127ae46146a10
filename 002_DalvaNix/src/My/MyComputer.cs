namespace DalvaNix.My
{
    /// <summary>
    /// My.Computer of the application framework.
    /// </summary>
    internal class MyComputer : Microsoft.VisualBasic.Devices.Computer
    {
    }
}
