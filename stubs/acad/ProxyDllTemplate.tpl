// Stand-in for the Subassembly Composer's proxy template, which belongs to the host program. A
// subassembly replaces the three placeholders, compiles this file and calls the class's four
// methods; each reports its call on standard output.
namespace Autodesk.SubassemblyComposer.CivilRuntime
{
    public class %SubassemblyClassName_Proxy%
    {
        private static void Report(string method)
        {
            System.Console.WriteLine("%SubassemblyClassName_Proxy%." + method + " version %Version_Proxy% xaml %XamlFileName_Proxy%");
        }

        public void GetInputParameters() { Report("GetInputParameters"); }
        public void GetOutputParameters() { Report("GetOutputParameters"); }
        public void GetLogicalNames() { Report("GetLogicalNames"); }
        public void Draw() { Report("Draw"); }
    }
}
