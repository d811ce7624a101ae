/*
 * Runs the barrier dialog. On construction it reads the drawing's alignments, post and terminal
 * blocks and layers, fills the choice lists and builds one Barrier per alignment for the grid.
 * Each row's combo boxes pick up those lists in their Loaded handlers. OK hands the edited
 * collection to BarrierData.ProcessBarriers before closing, while Cancel closes without writing
 * anything.
 */
using System;
using System.Collections.Generic;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Consulting.Civil3D.Barriers.Data;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Civil.ApplicationServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;
using System.ComponentModel;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Linq;

namespace Autodesk.Consulting.Civil3D.Barriers
{
    public partial class Barriers : Window
    {
        /// <summary>
        /// Grid rows, one per alignment; this same instance is set as the grid's source and passed
        /// to processing on OK.
        /// </summary>
        public ObservableCollection<Barrier> barrierCollection { get; set; }
        public ObservableCollection<string> barrierTypeCollection { get; set; }
        public ObservableCollection<string> postCollection {  get; set; }
        public ObservableCollection<string> terminalCollection { get; set; }
        public ObservableCollection<string> layerCollection { get; set; }
        
        public Barriers()
        {
            InitializeComponent();
            InitialiseBarrierDataGrid();
        }

        /// <summary>
        /// Everything is read under a document lock and a transaction that is never committed,
        /// since nothing is written here. A failure before the source is assigned leaves the grid
        /// empty and writes the message to the command line.
        /// </summary>
        private void InitialiseBarrierDataGrid()
        {            
            CivilDocument doc = CivilApplication.ActiveDocument;
            Autodesk.AutoCAD.ApplicationServices.Document adoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            
            try
            {
                using (adoc.LockDocument())
                using (Transaction tr = adoc.Database.TransactionManager.StartTransaction())
                {
                    Autodesk.Consulting.Civil3D.Barriers.Data.DataReader dataReader = new Autodesk.Consulting.Civil3D.Barriers.Data.DataReader();
                    Autodesk.Consulting.Civil3D.Barriers.Data.Validations validations = new Autodesk.Consulting.Civil3D.Barriers.Data.Validations();
                    Autodesk.Consulting.Civil3D.Barriers.Data.DataContainer dc = dataReader.Extract(adoc.Database, validations);
                    // The lists are sorted by name.
                    dc._blockPostList = dc._blockPostList.OrderBy(x => {
                        return x.Name;
                    }).ToList();
                    dc._blockTerminalList = dc._blockTerminalList.OrderBy(x => {
                        return x.Name;
                     }).ToList();
                    dc._layerList = dc._layerList.OrderBy(x => {
                     return x.Name;
                    }).ToList();
                    // The choice lists are filled during construction, before the window is shown,
                    // so the combo Loaded handlers later find them set.
                    InitialiseDataGridCollections(dc._blockPostList, dc._blockTerminalList, dc._layerList);
                    barrierCollection = new ObservableCollection<Barrier>();
                    foreach (Autodesk.Civil.DatabaseServices.Alignment alignment in dc._alignmentList)
                    {
                        Barrier barrier = BarrierData.GetBarrierData(alignment);
                        if (barrier != null)
                        {
                            barrierCollection.Add(barrier);
                        }
                    }
                }
                dataGridBarriers.ItemsSource = barrierCollection;
            }
            catch (System.Exception ex)
            {
                adoc.Editor.WriteMessage(string.Format("Export failed: {0}\n", ex.Message));
            }
        }

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            // process the barriers from the data grid
            BarrierData.ProcessBarriers(barrierCollection);
            this.Close();
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

    /// <summary>
    /// The property is read when the combo box loads, so it picks up the sorted collection that
    /// replaced the original during construction.
    /// </summary>
    private void cmbPost_Loaded(object sender, RoutedEventArgs e)
    {
      // assign the post collection 
      (sender as ComboBox).ItemsSource = postCollection;
    }

    private void cmbTerminal_Loaded(object sender, RoutedEventArgs e)
    {
      // assign the terminal collection 
      (sender as ComboBox).ItemsSource = terminalCollection;
    }

    private void cmbbarrierType_Loaded(object sender, RoutedEventArgs e)
    {
      // assign the barrier type collection 
      (sender as ComboBox).ItemsSource = barrierTypeCollection;
    }

    private void cmbLayer_Loaded(object sender, RoutedEventArgs e)
    {
      // assign the layer collection 
      (sender as ComboBox).ItemsSource = layerCollection;
    }

    /// <summary>
    /// Type names come from BarrierType, so a chosen name parses back through Enum.Parse when the
    /// settings are read again. Barrier types keep their listed order, while the other three lists
    /// are rebuilt as new sorted instances.
    /// </summary>
    private void InitialiseDataGridCollections(List<BlockReference> _blockPostList, List<BlockReference> _blockTerminalList, List<LayerTableRecord> _layerList)
    {
      barrierTypeCollection = new ObservableCollection<string>();
      postCollection = new ObservableCollection<string>();
      terminalCollection = new ObservableCollection<string>();
      layerCollection = new ObservableCollection<string>();
      // "<None>" goes in before sorting, so it is ordered along with the terminal block names
      // rather than held in front.
      terminalCollection.Add("<None>");
      barrierTypeCollection.Add(BarrierType.None.ToString());
      barrierTypeCollection.Add(BarrierType.RailLeft.ToString());
      barrierTypeCollection.Add(BarrierType.RailRight.ToString());
      barrierTypeCollection.Add(BarrierType.WireRope.ToString());
      foreach (BlockReference block in _blockPostList)
      {
        postCollection.Add(block.Name);
      }
      foreach (BlockReference block in _blockTerminalList)
      {
        terminalCollection.Add(block.Name);
      }
      foreach (LayerTableRecord layer in _layerList)
      {
        layerCollection.Add(layer.Name);
      }
      // The choice lists are sorted in descending order.
      postCollection = new ObservableCollection<string>(postCollection.OrderByDescending(x => {
        return x; 
      }));
      terminalCollection = new ObservableCollection<string>(terminalCollection.OrderByDescending(x => {
        return x;
      }));
      layerCollection = new ObservableCollection<string>(layerCollection.OrderByDescending(x =>
      {
        return x;
      }));
    }
  }
}
