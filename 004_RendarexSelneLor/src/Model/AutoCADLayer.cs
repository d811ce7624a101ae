/*
 * Creates a named layer in the active drawing and keeps its name, ObjectId and color. The
 * constructor first rejects an empty name or one containing any InvalidLayerCharacters. It then
 * runs LayerTransactions.CreateLayerTransaction through a TransactionWrapper that returns the
 * layer's ObjectId. Any failure, including the name check, surfaces as one exception carrying
 * Errors.CreateLayer.
 */
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Rendarex.SelneLor.Control;
using Rendarex.SelneLor.Control.Transactions;
using Rendarex.SelneLor.Resources;
using Rendarex.SelneLor.Runtime;
using System;
using System.Linq;

namespace Rendarex.SelneLor.Model
{
    public class AutoCADLayer
    {
        private string layName;
        private ObjectId layId;
        private Color layColor;

        public string InvalidLayerCharacters
        {
            get { return "<>\":;?|,='`"; }
        }

        public string Name
        {
            get
            {
                return layName;
            }
        }
        public Color LayerColor
        {
            get
            {
                return layColor;
            }
        }
        public ObjectId Id
        {
            get
            {
                return layId;
            }
        }
        public AutoCADLayer(string name, Color color)
        {
            try
            {
                if (name == string.Empty || !StringUtility.IsValid(name, InvalidLayerCharacters.ToArray()))
                {
                    throw new Exception(Errors.LayerName);
                }

                layName = name;
                var transaction = new TransactionWrapper<object, ObjectId>(new TransactionWrapper<object, ObjectId>.ActionTransaction(LayerTransactions.CreateLayerTransaction));
                layId = transaction.Run(name, color);
                // The color is stored only after the transaction returns, so a constructed
                // instance always describes a layer that was created.
                layColor = color;
            }
            catch (Exception ex)
            {
                // The inner exception keeps the specific cause, such as the Errors.LayerName
                // rejection.
                throw new Exception(Errors.CreateLayer, ex);
            }
        }

        
    }
}
