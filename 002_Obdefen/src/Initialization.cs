/*
 * Defines the CECuantifica command, which reads every block table record in the working drawing
 * and collects the layer, type name, material, volume and area of each Solid3d into CSV lines. The
 * list is filled inside a read-only transaction. After the transaction ends, a save dialog asks
 * for a file, and the lines are written there. Initialize and Terminate are empty, so loading the
 * assembly only registers the command.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;
using System;
using System.Collections.Generic;
using System.IO;
using db = Autodesk.Civil.DatabaseServices;


using AutocadApp = Autodesk.AutoCAD.ApplicationServices.Application;
using CivilApp = Autodesk.Civil.ApplicationServices.CivilApplication;
using Entity = Autodesk.AutoCAD.DatabaseServices.Entity;
using cad = Autodesk.AutoCAD.ApplicationServices;
using System.Windows;
using Autodesk.AutoCAD.Windows;

[assembly: CommandClass(typeof(Obdefen.Initialization))]
namespace Obdefen
{
    public class Initialization : IExtensionApplication
    {        
        public Object Showmessage { get; private set; }
        [CommandMethod("CECuantifica")]
        public void cmdCECuantifica()
        {
            Editor editor = AutocadApp.DocumentManager.MdiActiveDocument.Editor;
            Autodesk.Civil.ApplicationServices.CivilDocument civildoc = CivilApp.ActiveDocument;
            Database db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase;
            using (Transaction tm = db.TransactionManager.StartTransaction())
            {
                BlockTable bt = tm.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                List<string> volumeInfo = new List<string>();
                // The header comes first and sets the column order that each solid's line follows:
                // layer, type, material, volume, area.
                volumeInfo.Add("Layer, Tipo, Material, Volumen, Area");
                int counterVol = 0;
                //Leer mundo
                foreach (ObjectId btrId in bt)
                {
                    BlockTableRecord btr = tm.GetObject(btrId, OpenMode.ForRead) as BlockTableRecord;
                    foreach (ObjectId entId in btr)
                    {
                        Entity ent = (Entity)tm.GetObject(entId, OpenMode.ForRead);
                        // The runtime class name is used, so the case below matches only objects
                        // whose class is exactly named Solid3d.
                        string tipo = ent.GetType().Name;
                        string handle = ent.Handle.ToString();
                        string layer = ent.Layer;
                        double area = 0, volumen = 0;
                        string material = "";
                        switch (tipo)
                        {
                            case "Solid3d":
                                Solid3d solid = ent as Solid3d;                              
                                material = ent.Material;
                                area = solid.Area;
                                // The value is rounded to four decimals, so an area of 12.345678
                                // is written as 12.3457.
                                area = Math.Round(area, 4);
                                volumen = solid.MassProperties.Volume;
                                volumen = Math.Round(volumen, 4);                                
                                counterVol++;
                                string info = layer + "," + tipo + "," + material +"," + volumen.ToString()+ "," + area.ToString();
                                volumeInfo.Add(info);
                                break;                            
                        }
                       
                    }
                                       

                }
                // Only reads were made, and volumeInfo already holds plain strings, so the
                // transaction can end before the modal dialog opens.
                tm.Commit();
                string filePath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                if (filePath.Substring(filePath.Length - 1) != "/")
                {
                    filePath = filePath + @"/";
                }
                string path = filePath + "Volumenes";
                SaveFileDialog dlgSaveFileDialog = new SaveFileDialog("Guardar como", path, "csv", "", SaveFileDialog.SaveFileDialogFlags.AllowAnyExtension);
                System.Windows.Forms.DialogResult dresult  = dlgSaveFileDialog.ShowDialog();
                // On cancel nothing is written and no message is shown.
                if (dresult == System.Windows.Forms.DialogResult.OK)
                {
                    string fileName = dlgSaveFileDialog.Filename;
                    try
                    {
                       using (System.IO.TextWriter writer = new System.IO.StreamWriter(fileName))
                        {
                            foreach(string line in volumeInfo)
                            {
                                writer.WriteLine(line);
                            }
                            writer.Close();
                            editor.WriteMessage("\nEl archivo " + fileName + " ha sido creado");                        
                        }
                    }
                    catch (System.Exception)
                    {
                        editor.WriteMessage("\nNo fue posible crear el archivo " + fileName);
                        // The message is printed first, then the exception is rethrown, so the
                        // command still fails with the original error.
                        throw;
                    }
                    finally
                    {
                    }
                
                }
            }
        }
        void IExtensionApplication.Initialize()
        {
           
        }

        void IExtensionApplication.Terminate()
        {
        }
    }
    
}
