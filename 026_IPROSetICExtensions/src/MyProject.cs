using Microsoft.VisualBasic.Devices;

namespace IPROSetICExtensions.My
{
    /// <summary>The My.Computer object that a Visual Basic project has built in; C# declares it.</summary>
    internal static class MyProject
    {
        internal static readonly Computer Computer = new Computer();
    }
}
