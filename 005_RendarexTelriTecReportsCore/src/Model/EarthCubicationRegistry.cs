namespace Rendarex.TelriTec.Reports.Core.Model
{
    /// <summary>
    /// Cut or fill at one sample line: the section's area, the volume since the previous line and the
    /// volume accumulated from the first.
    /// </summary>
    public class EarthCubicationRegistry
    {
        public double Surface;
        public double VolumeParcial;
        public double VolumeTotal;
    }
}
