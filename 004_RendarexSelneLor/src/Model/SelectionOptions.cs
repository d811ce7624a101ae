/*
 * Abstract hook whose subclasses pick a parcel and report whether one was chosen.
 */
namespace Rendarex.SelneLor.Model
{
    public abstract class SelectionOptions
    {
        public abstract bool SelectParcel(out object obj);
    }
}
