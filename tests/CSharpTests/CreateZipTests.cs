/*
 * Runs the zip-packing program in-process by invoking its assembly's entry point with command-line
 * arguments, then opens the archive it wrote. The tests check both a plain folder source and a
 * tab-separated list of files. Each test gets a fresh temp folder from TestFolder.
 */
using System.IO;
using System.IO.Compression;
using System.Linq;
using Xunit;

namespace CSharpTests
{
    public class CreateZipTests
    {
        static int RunCreateZip(params string[] args)
        {
            // ZipHandler only serves to find the assembly; args is wrapped as the single Main
            // parameter, and the result is cast to int.
            return (int)typeof(Torvirio.Util.ZipHandler.ZipHandler).Assembly.EntryPoint.Invoke(null, new object[] { args });
        }

        static string[] EntryNames(string zipFile)
        {
            // Names are sorted, and [Content_Types].xml is dropped, so the asserts don't depend on
            // write order or on that extra entry.
            using (ZipArchive zip = ZipFile.OpenRead(zipFile))
                return zip.Entries.Select(e => e.FullName).Where(n => n != "[Content_Types].xml").OrderBy(n => n).ToArray();
        }

        [Fact]
        public void FolderIsPackedWithRelativeForwardSlashNames()
        {
            string dir = TestFolder.Create();
            File.WriteAllText(Path.Combine(dir, "a.txt"), "a");
            File.WriteAllText(Path.Combine(dir, "b.txt"), "b");
            Directory.CreateDirectory(Path.Combine(dir, "sub"));
            File.WriteAllText(Path.Combine(dir, "sub", "c.txt"), "c");

            Assert.Equal(1, RunCreateZip(dir, "out.zip"));

            // out.zip is written inside the packed folder but doesn't appear among its own
            // entries; the subfolder file uses a forward slash.
            Assert.Equal(new[] { "a.txt", "b.txt", "sub/c.txt" }, EntryNames(Path.Combine(dir, "out.zip")));
        }

        [Fact]
        public void ParamsFileRowsAreAddedAndMarkedSourcesAndTheListDeleted()
        {
            string dir = TestFolder.Create();
            string keep = Path.Combine(dir, "keep.txt"), drop = Path.Combine(dir, "drop.txt");
            File.WriteAllText(keep, "k");
            File.WriteAllText(drop, "d");
            string list = Path.Combine(dir, "list.tsv");
            // Rows are source path, entry name, content type (empty in the second row) and a 0/1
            // flag; the last row has only two fields.
            File.WriteAllText(list, keep + "\tdocs/keep.txt\ttext/plain\t0\n" + drop + "\tdocs/drop.txt\t\t1\nshort\trow\n");

            RunCreateZip(dir, "pkg.zip", list);

            // Only the two complete rows become entries; the short row adds nothing, and the
            // flag-1 source and the list file are deleted.
            Assert.Equal(new[] { "docs/drop.txt", "docs/keep.txt" }, EntryNames(Path.Combine(dir, "pkg.zip")));
            Assert.True(File.Exists(keep));
            Assert.False(File.Exists(drop));
            Assert.False(File.Exists(list));
        }
    }

    static class TestFolder
    {
        public static string Create()
        {
            // A random name keeps each test's folder distinct.
            string dir = Path.Combine(Path.GetTempPath(), "lanmelix-test-" + Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            return dir;
        }
    }
}
