/*
 * A station or distance entry whose Distance is stored on a left or right side chosen by
 * LeftOrientation.
 */
namespace Rendarex.TelriTec.Reports.Core.Model {
	using System.Windows;

	public class VFEntry {
		#region Properties
		public int Index { get; set;     }
		public double Station { get; set; }
		public double Elevation { get; set; }
		/// <summary>
		/// Set LeftOrientation first: the setter writes one side and zeroes the other, and the
		/// getter reads the side the flag selects.
		/// </summary>
		public double Distance { 
			get {
				return LeftOrientation ? DistanceLeft : DistanceRight;
			}
			set {
				if(LeftOrientation) {
					DistanceLeft = value;
					DistanceRight = 0.0;
				}else {
					DistanceRight = value;
					DistanceLeft = 0.0;
				}
			}
		}
		public double DistanceLeft { get; set; }
		public double DistanceRight { get; set; }
		public double Desnivel { get; set; }
		public bool LeftOrientation { get; set; }
		public Visibility StationVisibility { get; set; }
		public Visibility ElevationVisibility { get; set; }
		#endregion

		public VFEntry Parent;

		/// <summary>
		/// Constructor por defecto
		/// </summary>
		public VFEntry() { }
	}
}
