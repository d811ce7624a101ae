using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;

namespace Autodesk.Consulting.Civil3D.Barriers.Data
{
    /// <summary>
    /// The drawing's alignments, layers and the blocks a barrier can use: a block whose name holds
    /// POST is a post, any other a terminal.
    /// </summary>
    class DataContainer
    {
        public List<Alignment> _alignmentList = new List<Alignment>();
        public List<BlockReference> _blockPostList = new List<BlockReference>();
        public List<BlockReference> _blockTerminalList = new List<BlockReference>();
        public List<LayerTableRecord> _layerList = new List<LayerTableRecord>();

        public void Add(object obj)
        {
            switch (obj)
            {
                case Alignment alignment:
                    _alignmentList.Add(alignment);
                    break;
                case LayerTableRecord layer:
                    _layerList.Add(layer);
                    break;
                case BlockReference block:
                    (block.Name.ToUpper().Contains("POST") ? _blockPostList : _blockTerminalList).Add(block);
                    break;
            }
        }
    }
}
