using Microsoft.VisualBasic.ApplicationServices;

namespace LaunchTaskCommand.My
{
    /// <summary>
    /// The program's own My.Application: its Info reads the company and product names of this
    /// assembly.
    /// </summary>
    internal static class MyProject
    {
        internal static readonly ApplicationBase Application = new ApplicationBase();
    }
}
