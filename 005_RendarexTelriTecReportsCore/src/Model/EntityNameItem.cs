/*
 * Pairs a drawing entity with a display name and an untyped extra value; its text form is the
 * name.
 */
using Autodesk.Aec.DatabaseServices;

namespace Rendarex.TelriTec.Reports.Core.Model
{
    public class EntityNameItem
    {
        public string Name;
        public Entity Entity;
        public object Extra;

        public override string ToString()
        {
            return Name;
        }
    }
}
