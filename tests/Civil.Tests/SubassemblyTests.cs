/*
 * Checks that a host copied into its own folder, given a -SUBASSEMBLY command with
 * Subassembly.dll, compiles a proxy DLL from the template for each subassembly and forwards four
 * calls to it. It also checks that an existing proxy is rebuilt only when the template's write
 * time is later than the proxy's. Each test makes one folder with HostCopy and calls Run on it
 * several times, so later runs see the proxy files written by earlier ones.
 */
using System;
using System.IO;
using System.Linq;
using Xunit;

namespace Civil.Tests
{
    public class SubassemblyTests
    {
        /// <summary>A folder of its own with the host, its template and Subassembly.dll, where the proxies are written.</summary>
        private static string HostCopy()
        {
            var folder = Host.NewFolder();
            // File.Copy without an overwrite flag throws if any of the four files already exists
            // in the target folder.
            foreach (var file in new[] { "acad.exe", "AutoCAD.dll", "ProxyDllTemplate.tpl", "Subassembly.dll" })
                File.Copy(Path.Combine(Host.Folder, file), Path.Combine(folder, file));
            return folder;
        }

        /// <summary>
        /// The command text ends with a newline, and callers split the returned output on '\n'.
        /// </summary>
        private static string Run(string folder, string name) =>
            Host.RunFrom(folder, folder, null, "-SUBASSEMBLY " + name + "\n", "Subassembly.dll");

        [Theory]
        [InlineData("A2_C7_CAF_CAJA", "13.2.707.0", "735b1ab76b124b9399526e060eb70630")]
        [InlineData("CARRIL_5_CAPAS", "13.3.766.0", "17519f4b75534390bd1cfb1731c2f458")]
        [InlineData("RailDoubleTrackCANT_w_ExtraLayers", "12.0.842.0", "65af9fc08bfa4f1c90c7ad37be30bb58")]
        [InlineData("Carril_MOP_01_SUBR", "13.3.766.0", "e2aa586489f941229e005ec1395f0f42")]
        [InlineData("HOMB_5_CAPAS_Cu_AFIN_SUBR", "13.3.766.0", "3dba590acf3748af91882a97060b4d72")]
        [InlineData("SimpleTunnelOpenBottom", "12.0.842.0", "036bcb4596304e9fbce62e7225479f69")]
        [InlineData("SimpleTunnel", "12.0.842.0", "8de64887921840fdb7988e35010ad351")]
        [InlineData("SEC_SKEW2_ESVIAJE", "13.3.766.0", "9e477470dd014628a3609432419c015f")]
        [InlineData("HOMB_5_CAPAS_Cu_AFIN", "10.3.321.0", "b3f7044c571c4c79861b58d1e845de8a")]
        [InlineData("HOMBRO_SCT_01_SUBR", "13.3.766.0", "6e1f900d062e443d85dd86f4f7df60e3")]
        [InlineData("A2_C7_2015_CAF_CAJA_15", "10.4.497.0", "8ae5891ef93b424ba3bd9c46902ef53c")]
        [InlineData("Carril_SCT_01_SUBR", "13.3.766.0", "577380817bbd4be5947120973e7c858c")]
        [InlineData("HOMBRO_SCT_02", "13.0.613.0", "9487f83a5026480dbde1b4c7fef06adf")]
        [InlineData("RailPlatform", "12.0.842.0", "f0421fc6bf51476a84133b279d4d1937")]
        public void Subassembly_CompilesItsProxyAndForwardsItsFourCalls(string name, string version, string xaml)
        {
            var folder = HostCopy();
            var calls = new[] { "GetInputParameters", "GetOutputParameters", "GetLogicalNames", "Draw" }
                .Select(m => name + "." + m + " version " + version + " xaml " + xaml);
            // Sequence equality checks both count and order, so each of the four calls must appear
            // exactly once and in this order; output lines without the name-and-dot prefix are
            // ignored.
            Assert.Equal(calls, Run(folder, name).Split('\n').Where(l => l.StartsWith(name + ".")));
            Assert.True(File.Exists(Path.Combine(folder, xaml + "_Proxy.dll")));
            // An installed proxy without its template is loaded as it is.
            File.Delete(Path.Combine(folder, "ProxyDllTemplate.tpl"));
            // This second run finds the proxy that the first run installed.
            Assert.Equal(calls, Run(folder, name).Split('\n').Where(l => l.StartsWith(name + ".")));
        }

        [Fact]
        public void Proxy_IsCompiledAgainOnlyWhenTheTemplateIsNewer()
        {
            var folder = HostCopy();
            var proxy = Path.Combine(folder, "8de64887921840fdb7988e35010ad351_Proxy.dll");
            var template = Path.Combine(folder, "ProxyDllTemplate.tpl");
            Run(folder, "SimpleTunnel");
            // The proxy is dated ten minutes back and the template one minute before that, so the
            // template is not newer.
            var built = DateTime.Now.AddMinutes(-10);
            File.SetLastWriteTime(proxy, built);
            File.SetLastWriteTime(template, built.AddMinutes(-1));

            Assert.Contains("SimpleTunnel.Draw", Run(folder, "SimpleTunnel"));
            // An unchanged write time shows that the proxy was not rewritten.
            Assert.Equal(built, File.GetLastWriteTime(proxy));

            File.SetLastWriteTime(template, built.AddMinutes(1));
            Assert.Contains("SimpleTunnel.Draw", Run(folder, "SimpleTunnel"));
            // A rebuilt proxy gets the current time, about ten minutes after built, which clears
            // the five-minute margin.
            Assert.True(File.GetLastWriteTime(proxy) > built.AddMinutes(5));
        }
    }
}
