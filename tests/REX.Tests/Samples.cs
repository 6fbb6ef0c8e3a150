using System.IO;
using Host;

namespace REX.Tests
{
    // The Host's sample model files (stubs/Host/samples), read as the Host reads them.
    public static class Samples
    {
        public static ModelFile Sample(string name)
        {
            string dir = Path.GetDirectoryName(typeof(Samples).Assembly.Location);
            return ModelFile.Read(Path.Combine(dir, "..", "..", "..", "..", "stubs", "Host", "samples", name));
        }
    }
}
