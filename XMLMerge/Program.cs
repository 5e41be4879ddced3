/*
 * Merges every .xml file in one directory into a single document. The first file found is the
 * base, and each file in turn adds the UTRYMME room elements whose XMLID the base lacks. A new
 * room goes under the UTRYMMEN child of the base BYGGNADSVERKET element whose XMLID matches the
 * XMLID of the room's grandparent in its own file. With no arguments a window opens instead;
 * otherwise the merged base is saved to the second argument.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Xml.Linq;
using System.Windows.Forms;

namespace Torvirio.Lanmelix.XmlMerge
{
    // Start of program and main merge algorithm.
    static class Program
    {
        /// <summary>
        /// Main merge algorithm of 2 xml files.
        /// </summary>
        /// <param name="args"></param>
        [STAThread]
        internal static void Main(string[] args)
        {
            // With no arguments, usage is printed and the interactive form runs. Any argument
            // count other than two is rejected below.
            if (args.Length == 0)
            {
                Console.WriteLine("Usage:");
                Console.WriteLine("XMLMerge input_files_dir output_file");
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                Application.Run(new MainForm());
                return;
            }
            if (args.Length != 2)
            {
                Console.WriteLine("Usage:");
                Console.WriteLine("XMLMerge input_files_dir output_file");
                return;
            }

            string path = args[0];
            string resultPath = args[1];

            // Get all xml files in the directory.
            DirectoryInfo di = new DirectoryInfo(path);

            // Only the top level of the directory is searched, and the order GetFiles returns
            // decides which file becomes the base.
            FileInfo[] rgFiles = di.GetFiles("*.xml");
            if (rgFiles.Length == 0)
            {
                Console.WriteLine("No xml files found in: " + path);
                return;
            }

            XDocument result = new XDocument(); 

            try
            {
                result = XDocument.Load(path + @"\" + rgFiles[0].Name);
            }
            catch (Exception ex)
            {
                Console.WriteLine("Failed loading xml file: " + path + @"\" + rgFiles[0].Name + "\n original message:\n" + ex.Message);
            }

            // Every element lookup below is qualified with this namespace, so elements in any
            // other namespace are not matched.
            XNamespace ns = "http://www.fi2992.se/bygginfo_001";

            XDocument additionalFileToMerge = new XDocument();

            // The base file is visited again here, but all its room IDs are already present, so it
            // adds nothing.
            foreach (FileInfo fi in rgFiles)
            {
                try
                {
                    additionalFileToMerge = XDocument.Load(path + @"\" + fi.Name);
                }
                catch (Exception ex)
                {
                    Console.WriteLine("Failed loading xml file: " + path + @"\" + fi.Name + "\n original message:\n" + ex.Message);
                }

                //find all XMLIDs that aren't in the already existing file.
                IEnumerable<string> RoomIDsToAdd = additionalFileToMerge.Descendants(ns + "UTRYMME").Select(roomID => roomID.Attribute("XMLID").Value)
                                                                 .Except(result.Descendants(ns + "UTRYMME").Select(roomID => roomID.Attribute("XMLID").Value));
                //make a mergeable list by pairing the XMLID with the room XML element
                var roomIDsToRooms = additionalFileToMerge.Descendants(ns + "UTRYMME").Join(RoomIDsToAdd,
                                                                                            newRoom => newRoom.Attribute("XMLID").Value,
                                                                                            roomID => roomID,
                                                                                            (newRoom, roomID) => new { roomID, newRoomNode = newRoom });
                //join the rooms with their designated floor
                var floorRoomPair = result.Descendants(ns + "BYGGNADSVERKET").Join(roomIDsToRooms,
                                                      floor => floor.Attribute("XMLID").Value,
                                                      newRoom => newRoom.newRoomNode.Parent.Parent.Attribute("XMLID").Value,
                                                      (floor, newRoom) => new { floorRooms = floor.Element(ns + "UTRYMMEN"), Room = newRoom.newRoomNode });
                //merge into result xml file
                foreach (var toMerge in floorRoomPair)
                {
                    // Rooms whose XMLID already exists in the base were excluded, so base IDs {B}
                    // and file IDs {A, B} merge only A. A room is also dropped when the base has
                    // no BYGGNADSVERKET whose XMLID matches the room's grandparent.
                    toMerge.floorRooms.Add(toMerge.Room);
                }
            }

            // Save writes the file at resultPath, replacing any file already there.
            result.Save(resultPath);
            Console.WriteLine("Operation done. Result file: " + resultPath);
        }
    }
}
