/*
 * Stores criterion-keyed alignment data as dictionaries and offers a helper that writes one value
 * per AlignmentCriteria into such a dictionary.
 */
namespace Rendarex.TelriTec.Reports.Core.Controller {
	using System.Collections.Generic;

	using Autodesk.AECC.Interop.Land;

	using Model;

	public class AlignmentExtractor {
		public List<Dictionary<AlignmentCriteria, object>> Data;

		public Dictionary<AlignmentCriteria, object> ExtractFromAeccTangent(AeccAlignmentTangent ent) {
			Dictionary<AlignmentCriteria, object> data = new Dictionary<AlignmentCriteria, object>();

			if(ent != null) {
				
			}

			return data;
		}

		/// <summary>
		/// Inserts or overwrites, so a repeated criterion keeps only its last content.
		/// </summary>
		public void AddData(Dictionary<AlignmentCriteria, object> data, AlignmentCriteria criteria, object content) {
			if(data.ContainsKey(criteria)) {
				data[criteria] = content;
			} else {
				data.Add(criteria, content);
			}
		}
	}
}
