namespace Rendarex.SelneLor.Civil.Model
{
    /// <summary>
    /// The kind of station a table cell shows: a point on a tangent, a curve's start or end, or a PI.
    /// </summary>
    public enum StationType
    {
        PST,
        PC,
        FC,
        PI
    }
}
