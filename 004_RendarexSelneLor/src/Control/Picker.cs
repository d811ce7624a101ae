using System;
using Autodesk.AutoCAD.ApplicationServices;

using Autodesk.AutoCAD.Runtime;

using Autodesk.AutoCAD.EditorInput;

using Autodesk.AutoCAD.DatabaseServices;

using Autodesk.AutoCAD.Geometry;

using Es = Rendarex.SelneLor.Resources.Errors;


using Rendarex.SelneLor.Runtime;


namespace Rendarex.SelneLor.Control
{
	/// <summary>
	/// Wraps the editor prompts for points, entities, numbers and keywords; every prompt method
	/// returns true only when the prompt status is OK.
	/// </summary>
	public class Picker
	{
		#region  PRIVATE MEMBERS

		/// <summary>
		/// Read on every use, so prompts go to whichever drawing is active at call time, not the
		/// one active at construction.
		/// </summary>
		private Editor Ed => Application.DocumentManager.MdiActiveDocument.Editor;
		#endregion
		#region PUBLIC VARIABLES

		/// <summary>Mensaje secuenciador del selector</summary>
		public string Message;

		/// <summary>Permite que el seleccionador aplique o no cambios en base a lo seleccionado. Si es true, el input de esc, se lo proceso sin tomar en consideración el segundo punto</summary>
		public bool AllowNone;
		#endregion PUBLIC VARIABLES


		#region CONSTRUCTOR 
		/// <summary>Clase controladora de todo el proceso de interacción con el editor de Autodesk</summary>
		/// <param name="msg">Mensaje secuenciador del selector</param>
		/// <param name="allowNone">Permite que el seleccionador aplique o no cambios en base a lo seleccionado. Si es true, el input de esc, se lo proceso sin tomar en consideración el segundo punto</param>
		public Picker(string msg, bool allowNone = false)
		{
			// The leading newline starts each prompt on a fresh command-line row.
			Message = "\n" + msg;
			AllowNone = allowNone;
		}

		#region PUBLIC METHODS

		/// <summary>Pícker de un solo punto.</summary>
		/// <param name="pt">Punto seleccionado. Este punto tendrá un valor de cero si la operación se cancela</param>
		/// <param name="msg">Mensaje secuenciador del selector</param>
		public bool Point(out Point3d pt, string msg = "")
		{
			// A non-empty msg replaces Message for this and every later prompt on the same
			// instance; an empty msg reuses the previous one.
			if (msg != string.Empty)
				Message = "\n" + msg;

			// On cancel or empty input the caller gets the origin (0,0,0), so callers must check
			// the return value instead of the point.
			pt = new Point3d();
			var pOpts = new PromptPointOptions(Message) { AllowNone = AllowNone };
			var ppResult = Ed.GetPoint(pOpts);
			if (ppResult.Status == PromptStatus.OK) pt = ppResult.Value;
			return ppResult.Status == PromptStatus.OK;
		}


		/// <summary>Pícker de dos puntos.</summary>
		/// <param name="basePt">Punto base que se consideró para poder tomar el segundo</param>
		/// <param name="pt">Punto seleccionado. Este punto tendrá un valor de cero si la operación se cancela</param>
		/// <param name="msg">Mensaje secuenciador del selector</param>
		public bool Point(Point3d basePt, out Point3d pt, string msg = "")
		{
			if (msg != string.Empty)
				Message = "\n" + msg;
			pt = new Point3d();
			// Corner prompt draws a dashed rubber-band rectangle from basePt to the cursor.
			var pOpts = new PromptCornerOptions(Message, basePt) { AllowNone = AllowNone, UseDashedLine = true };
			var ppResult = Ed.GetCorner(pOpts);
			if (ppResult.Status == PromptStatus.OK) pt = ppResult.Value;
			return ppResult.Status == PromptStatus.OK;
		}


		/// <param name="msg">Mensaje secuenciador del selector</param>
		public bool Entity(Type[] allowEnts, out Entity ent, string msg = "")
		{
			// Stays null unless a permitted entity is picked and opened.
			ent = null;
			if (msg != string.Empty)
				Message = "\n" + msg;

			var peOpts = new PromptEntityOptions(Message) { AllowNone = AllowNone };
			// Shown when the user picks an entity whose class is not in allowEnts.
			peOpts.SetRejectMessage("\n" + Es.SelNotAllowed);
			foreach (var item in allowEnts)
				peOpts.AddAllowedClass(item, true);

			var peRes = Ed.GetEntity(peOpts);
			if (peRes.Status == PromptStatus.OK)
			{
				// The picked entity is opened for read inside its own transaction, so the returned
				// object belongs to that wrapper's transaction.
				var tw = new TransactionWrapper<ObjectId, Entity>(Transactions.DbTransactions.OpenEntity);
				ent = tw.Run(peRes.ObjectId);
			}

			return peRes.Status == PromptStatus.OK;
		}



		/// <param name="msg">Mensaje secuenciador del selector</param>
		public bool DoubleNumber(out double num, string msg = "", double defaultValue = 20.0)
		{
			// num keeps defaultValue when the prompt is cancelled or returns any status other than
			// OK.
			num = defaultValue;
			if (msg != string.Empty)
				Message = "\n" + msg;

			// Zero and negatives are refused at the prompt, so an OK result is always greater than
			// zero; Enter accepts defaultValue.
			var pdOpts = new PromptDoubleOptions(Message) { AllowNone = AllowNone, AllowZero = false, AllowNegative = false, DefaultValue = defaultValue, UseDefaultValue = true };
			var pdRes = Ed.GetDouble(pdOpts);
			if (pdRes.Status == PromptStatus.OK)
				num = pdRes.Value;
			return pdRes.Status == PromptStatus.OK;
		}



		/// <param name="msg">Mensaje secuenciador del selector</param>
		public bool KeyWords(out string optRes, string opt1, string opt2, string msg = "")
		{
			// optRes keeps opt1 unless a keyword is entered, so a cancelled prompt still hands
			// back the first option.
			optRes = opt1;
			if (msg != string.Empty)
				Message = "\n" + msg;

			var pkw = new PromptKeywordOptions(Message);
			pkw.Keywords.Add(opt1);
			pkw.Keywords.Add(opt2);
			pkw.AllowNone = AllowNone;
			var kwRes = Ed.GetKeywords(pkw);
			if (kwRes.Status == PromptStatus.OK)
				optRes = kwRes.StringResult;

			return kwRes.Status == PromptStatus.OK;
		}
		#endregion PUBLIC METHODS
		#endregion CONSTRUCTOR 
	}
}
