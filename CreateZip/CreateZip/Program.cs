/*
 * Packs files into a ZIP package through the ZipHandler wrapper around System.IO.Packaging. With
 * one or two arguments it walks the given folder recursively, and the package is created when the
 * first file is added. With a third argument it reads a tab-separated list of files to add
 * instead, then deletes that list. Either way the package is closed at the end, which writes the
 * archive to disk.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Packaging;
using Torvirio.Util.ZipHandler;
using Microsoft.VisualBasic.FileIO;

namespace CreateZip
{
    class Program
    {
        static int Main(string[] args)
        {

	        // With no arguments it prints usage and exits with code 0, the same code returned when
	        // the params file is missing; a completed run returns 1.
	        if(args.Length == 0)
	        {                
                Console.WriteLine("Usage:");
                Console.WriteLine("CreateZip FOLDER_WITH_FILES_TO_ZIP [ZIP_FILE_NAME = download.zip] [paramsFile]");
		        Console.WriteLine("");
                Console.WriteLine("ZIP_FILE_NAME is optional");
		        return 0;
	        }
            string zipFile;
            if(args.Length > 1)
                zipFile = args[1];
            else
                zipFile = "download.zip";
            
            // The ZIP name is joined to the source folder, so the archive lands inside the folder
            // being zipped; an absolute ZIP path replaces the folder, because Path.Combine keeps a
            // rooted second argument.
            zipFile = Path.Combine(args[0],zipFile);
            ZipHandler zh = new ZipHandler(zipFile);
            string paramFile;
	        if(args.Length > 2)
            {
		        paramFile = args[2];
                if(!File.Exists(paramFile))
                {
                    Console.WriteLine("File {0} not exist, CreateZIP skipped.", paramFile);
                    return 0;
                }
                
                // The package is opened explicitly here because AddPartFileToZip, unlike
                // AddFileToZip, does not open it itself.
                zh.CreateZipFile();
                using (TextFieldParser parser = new TextFieldParser(paramFile))
                {
                    parser.HasFieldsEnclosedInQuotes = false;
                    parser.TextFieldType = FieldType.Delimited;
                    parser.SetDelimiters(new string[] { "\t" });
                    while (!parser.EndOfData)
                    {
                        //Processing row
                        try
                        {
                            string[] fields = parser.ReadFields();
                            if (fields == null) break;
                            // Each row must have exactly four fields: source file, part URI, MIME
                            // type and delete flag. Rows with any other count are skipped without
                            // a message. For example, fields a.pdf, /docs/a.pdf, application/pdf,
                            // 1 store a.pdf as part /docs/a.pdf. An empty MIME field falls back to
                            // application/octet-stream in the handler.
                            if (fields.Length == 4)
                            {
                                
                                Console.WriteLine("{0} field(s)", fields.Length);
                                Console.WriteLine(string.Join("\t", fields));
                                zh.AddPartFileToZip(fields[0], fields[1], fields[2]);
                                // Only a flag of exactly "1" deletes the source after it has been
                                // copied into the package; any other value keeps it.
                                if (fields[3] == "1") File.Delete(fields[0]);

                            }
                        }
                        catch (MalformedLineException ex)
                        {
                            Console.WriteLine("Line {0} is not valid and will be skipped.", ex.Message ); 
                        }

                    }
                }

                // The params file is consumed: it is deleted once all rows are processed.
                File.Delete(paramFile);
            }
            else
                ZipFiles(args[0], zh, "");
            // Closing the package writes the ZIP to disk and releases the handler's package and
            // buffer.
            zh.CloseZipPackage();
	        return 1;
        }

        /// <summary>
        /// Part names keep the folder layout below the root, e.g. sub\a.txt becomes "/sub/a.txt"
        /// before the part URI is formed.
        /// </summary>
        static void ZipFiles(string directory, ZipHandler zh, string destinationDirectory)
        {
            List<FileSystemInfo> fileSystemInfoList = new List<FileSystemInfo>();
            // Files of this folder are listed before its subfolders, so each level's files are
            // added ahead of deeper ones.
            foreach(string filePath in Directory.GetFiles(directory))
            {
                fileSystemInfoList.Add(new FileInfo(filePath));
            }

            foreach(string directoryPath in Directory.GetDirectories(directory))
            {
                fileSystemInfoList.Add(new DirectoryInfo(directoryPath));
            }
            try
            {
                foreach (FileSystemInfo fileSystemInfo in fileSystemInfoList)
                {
                    //test whether this object is a file or directory
                    if ((fileSystemInfo.Attributes & FileAttributes.Directory) == FileAttributes.Directory)
                    {
                        // Each subfolder recurses with its name appended to the part path: the
                        // root "" becomes "/sub", then "/sub/deep" one level further down.
                        ZipFiles(fileSystemInfo.FullName, zh, destinationDirectory + "/" + fileSystemInfo.Name);
                    }
                    else
                    {
                        // AddFileToZip opens the package on first use, so a tree with no files
                        // never creates it.
                        zh.AddFileToZip(fileSystemInfo.FullName, destinationDirectory);
                    }
                }
            }
            catch(Exception e)
            {
                throw e
    ;
            }
        }
    }
}
