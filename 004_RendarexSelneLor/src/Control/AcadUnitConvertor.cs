using System;

namespace Rendarex.SelneLor.Control
{
    /// <summary>
    /// Contains the methods to change the format for an angle, 
    /// from an unit into another.
    /// </summary>
    public static class AcadUnitConvertor
    {
        /// <summary>
        /// Converts a Angles to Rumbo
        /// </summary>
        /// <param name="angle">Angle to convert</param>
        public static string GetRumbo( this double angle )
        {
            double deg                                      // Convert acad angle to degrees.
                = angle.ToDegree();

            return deg.ConvertToGeographicCoordinates();    // Calculate Rumbo
        }

        /// <summary>
        /// Converts a Angles to Azimut
        /// </summary>
        /// <param name="angle">Angle to convert</param>
        public static string GetAzimut( this double angle )
        {
            double deg                                      // Convert acad angle to degrees.
                = angle.ToDegree();

            // Brings the angle below 360 before it is turned from a math angle into an azimuth.
            while ( deg >= 360 )                            // Verify between 0 and 360
                deg -= 360;

            // Turns a counterclockwise angle from east into a clockwise one from north; an angle
            // of 0, east, gives 450, and ToSexagesimal wraps that to 90.
            deg                                             // Modify angle to convert Rumbo to Azimut
                = 360 - deg + 90;

            return deg.ToSexagesimal();                     // Format the angle as sexagesimal.
        }

        /// <summary>
        /// Method for proccess purpose, it that
        /// equals our curve angle with the respectives
        /// geographic gradients respectively.
        /// </summary>
        public static string ConvertToGeographicCoordinates( this double degrees )
        {
            // The quadrant comes from the angle itself, and the remainder becomes the angle from
            // the north-south axis; 30 gives N 60 E, 200 gives S 70 W and 90.5 gives N 0.5 W.
            double angle = degrees;

            if ( !( angle > 90 ) )
                degrees = 90 - degrees;
            else if ( angle > 90 && !( angle > 180 ) )
                degrees = degrees - 90;
            else if ( angle > 180 && !( angle > 270 ) )
                degrees = 270 - degrees;
            else
                degrees = degrees - 270;

            degrees = Math.Abs( degrees ); // Change negative angles into positives

            return angle.ToGeographicCoordinates( degrees.ToSexagesimal() );
        }

        /// <summary>
        /// Convertor of angles from radians to degrees. 
        /// </summary>
        public static double ToDegree( this double angle )
        {
            // Only angles of 360 or more are wrapped; negative angles pass through unchanged.
            double deg = 180/Math.PI * angle;
            while ( deg >= 360 )
                deg -= 360;

            return deg;
        }

        /// <summary>
        /// Convert a double into sexagesimal format
        /// </summary>
        public static string ToSexagesimal( this double degrees )
        {
            bool withSeconds = true;
            bool two_decimals = true;

            // Rounding to four places first stops values like 59.99999 from showing as 60 seconds.
            degrees = Math.Round(degrees, 4); //Ignore minor unities, according to 0.0
            
            while( degrees >= 360 )
                degrees -= 360;
            int intDegree = (int) degrees;

            // For 12.5 degrees this gives 12°30'0.00''.
            // Minutes are rounded to six places, so a fraction such as 0.1, not exact in binary,
            // gives 6 minutes and not 5 minutes and 60 seconds.
            double minutes = Math.Round((degrees - intDegree) * 60, 6);
            int intMinute = (int) minutes;
            double seconds = (minutes - intMinute) * 60;

            // ° ' ''

            if ( withSeconds && two_decimals )
                return string.Format("{0}°{1}'{2:0.00}''"
                                        , intDegree, intMinute, Math.Round(seconds, 2));
            else if ( withSeconds )
                return string.Format("{0}°{1}'{2}''"
                                        , intDegree, intMinute, Math.Round(seconds, 0));
            else
                return string.Format("{0}°{1}'"
                                        , intDegree, intMinute);

        }

        #region Rumbo coordinates on Acad
        /// <summary>
        /// Complete a sample from a INT coordinates and sexagesimal numbers
        /// </summary>
        public static string ToGeographicCoordinates( this double angle, string sexagesimalDegrees )
        {
            string ACAD_Angle = string.Empty;

            // The checks run in order: only an angle of exactly 90 or 270, a side running due
            // north or south, ends with a lone N or S.
            if ( angle >= 0 && !( angle > 90 ) )
                ACAD_Angle = string.Format(" N {0} E ", sexagesimalDegrees); // Y + e E
            
            if ( angle == 90 )
                ACAD_Angle = string.Format(" N {0}   ", sexagesimalDegrees);
            
            if ( angle > 90 && !( angle > 180 ) )
                ACAD_Angle = string.Format(" N {0} W ", sexagesimalDegrees); // Y - w W
            
            if ( angle > 180 && !( angle > 270 ) )
                ACAD_Angle = string.Format(" S {0} W ", sexagesimalDegrees); // -Y - w W
            
            if ( angle == 270 )
                ACAD_Angle = string.Format(" S {0}   ", sexagesimalDegrees);
            
            if ( angle > 270 )
                ACAD_Angle = string.Format(" S {0} E ", sexagesimalDegrees); // -Y + e E
            
            return ACAD_Angle;
        }
        #endregion
    }
}
