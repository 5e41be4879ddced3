/*
 * Wraps one System.IO.Packaging package at a fixed path. CreateZipFile opens it, the Add methods
 * copy source files into parts, and CloseZipPackage writes it and releases it. AddPartFileToZip
 * needs the package already open, while AddFileToZip opens it itself.
 */
using System;
using System.IO;
using System.IO.Packaging;

namespace Torvirio.Util.ZipHandler
{
    public class ZipHandler
    {
        private string fileName;
        private Package zipPack;
        private byte[] buffer = new byte[4096];

        public ZipHandler(string fileName)
        {
            this.fileName = fileName;
        }

        public void CreateZipFile(  )
        {
            if (zipPack != null) return;
            // FileMode.Create overwrites any existing file at this path; repeated calls while the
            // package is open do nothing.
            zipPack = Package.Open(fileName, FileMode.Create);
        }

        public void AddPartFileToZip(string srcFile, string uriString, string mime)
        {
	        if(mime== string.Empty)
		        mime = "application/octet-stream";
                
            // A missing source file is skipped silently, and no part is created for it.
            if(!File.Exists(srcFile))
                return;
            Uri partUri = PackUriHelper.CreatePartUri(new Uri(uriString, UriKind.Relative));
            // A part with the same URI is replaced, so the last file added under a name wins.
            if (zipPack.PartExists(partUri))
            {
                zipPack.DeletePart(partUri);
            }
            // Parts are stored without compression.
            PackagePart packagePart = zipPack.CreatePart(partUri, mime, CompressionOption.NotCompressed);

            using (FileStream fileStream = new FileStream(srcFile, FileMode.Open, FileAccess.Read))
            {
                CopyStream(fileStream, packagePart.GetStream());
            }
        }

        public void AddFileToZip(string fileToAdd, string directory)
        {
            CreateZipFile();
            string uriString = directory + "/" + Path.GetFileName(fileToAdd);
            AddPartFileToZip(fileToAdd, uriString, string.Empty);

        }

        public void CloseZipPackage()
        {
            zipPack.Close();
            zipPack = null;
            buffer = null;
        }

        private void CopyStream(Stream inputStream, Stream outputStream)
        {
            int bytesRead;
            // Copies in chunks through the shared 4096-byte buffer; a 10000-byte file is written
            // as 4096, 4096 and 1808 bytes.
            while ((bytesRead = inputStream.Read(buffer, 0, 4096)) > 0)
            {
                outputStream.Write(buffer, 0, bytesRead);
            }
        }
    }
}
