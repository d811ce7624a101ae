/*
 * Lists error levels and barrier kinds; BarrierType defaults to None (zero).
 */
namespace Autodesk.Consulting.Civil3D.Barriers.Data
{
    public enum ErrorLevel
    {
        Error
    }

    public enum BarrierType
    {
        None = 0,
        WireRope = 1,
        RailLeft = 2,
        RailRight = 3,
    }
}
