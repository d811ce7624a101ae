/*
 * Runs the CECuantifica command of Obdefen.dll in the host on examples/solids.txt, typing a CSV
 * path at its file prompt, and checks the rows written; when the prompt is cancelled, it checks
 * that no file appears.
 */
using System.IO;
using Xunit;

namespace Civil.Tests
{
    public class ObdefenTests
    {
        [Fact]
        public void CECuantifica_WritesEverySolidToTheCsv()
        {
            var csv = Path.Combine(Host.NewFolder(), "volumes.csv");
            var output = Host.Run(Host.Example("solids.txt"), "CECuantifica\n" + csv + "\n", "Obdefen.dll");
            Assert.Contains("El archivo " + csv + " ha sido creado", output);
            // Header cells are separated by a comma and a space, data cells by a comma alone, and
            // volumes and areas keep up to four decimals.
            Assert.Equal(new[]
            {
                "Layer, Tipo, Material, Volumen, Area",
                "Muros,Solid3d,Concreto,24,52",
                "Muros,Solid3d,Ladrillo,7.5,46",
                "Losas,Solid3d,Concreto,4.0741,17.3191",
            }, File.ReadAllLines(csv));
        }

        [Fact]
        public void CECuantifica_CancelledFilePromptWritesNothing()
        {
            var home = Host.NewFolder();
            var output = Host.RunIn(home, Host.Example("solids.txt"), "CECuantifica\n*cancel*\n", "Obdefen.dll");
            // The prompt offers Volumenes.csv in the home folder, which RunIn passes to the host
            // as HOME.
            Assert.Contains("Guardar como <" + home + "/Volumenes.csv>", output);
            Assert.DoesNotContain("ha sido creado", output);
            Assert.Empty(Directory.GetFiles(home));
        }
    }
}
