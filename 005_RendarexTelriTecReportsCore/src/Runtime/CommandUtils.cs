/*
 * Holds the command bodies behind the report and snoop commands. Each report method opens a
 * transaction on the active document and scans the current space for the Civil 3D entities it
 * needs. It wraps each one as a named item and shows a modal WPF window with them. Because
 * ShowDialog blocks inside the transaction, the objects stay open until the window closes, and
 * only then does the transaction commit. RunTransaction is the shared wrapper: it commits on
 * success, and aborts and rethrows on failure. GetProperties turns an entity's public properties
 * into a JSON tree for the snoop command, which copies it to the clipboard.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Civil.DatabaseServices;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Entity = Autodesk.AutoCAD.DatabaseServices.Entity;
using System.Collections.Generic;
using Rendarex.TelriTec.Reports.Core.Model;
using Rendarex.TelriTec.Reports.Core.View.Windows;
using Rendarex.TelriTec.Reports.Core.Controller.Reports;
using Newtonsoft.Json.Linq;
using System.Reflection;

namespace Rendarex.TelriTec.Reports.Core.Runtime
{
    public static class CommandUtils
    {
        /// <summary>
        /// Offers every Profile in the current space, sorted by name, to SlopeElementRowView. The
        /// lambda returns null because nothing is needed back; Entity serves as T only to meet
        /// RunTransaction's class constraint.
        /// </summary>
        public static void SummonSlopeElementRowReport()
        {
            var ed = Application.DocumentManager.MdiActiveDocument.Editor;

            var result = RunTransaction<Entity>(Application.DocumentManager.MdiActiveDocument, (doc, tr) =>
            {
                // Only the current space (model space or the active layout) is scanned, so
                // profiles in other spaces are not listed.
                var currentSpace = doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead) as BlockTableRecord;

                var profiles = new List<EntityNameItem>();

                foreach (ObjectId id in currentSpace)
                {
                    var entity = id.GetObject(OpenMode.ForRead);

                    // Entities are opened ForRead in this transaction, and the items hand those
                    // open references to the window.
                    if (entity is Profile)
                        profiles.Add(new EntityNameItem()
                        {
                            Entity = entity as Profile,
                            Name = (entity as Profile).Name,
                        });
                }

                // OrderBy is deferred, so the sorting happens when the window enumerates the
                // sequence, while the transaction is still open.
                var window = new SlopeElementRowView(profiles.OrderBy(x => x.Name));

                window.ShowDialog();

                return null;
            });
        }

        /// <summary>
        /// Same current-space scan as the slope report, but it collects Alignment entities for
        /// RectaCurvaRowView.
        /// </summary>
        public static void SummonRectasCurvesReport()
        {
            var ed = Application.DocumentManager.MdiActiveDocument.Editor;

            var result = RunTransaction<Entity>(Application.DocumentManager.MdiActiveDocument, (doc, tr) =>
            {
                var currentSpace = doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead) as BlockTableRecord;

                var alignments = new List<EntityNameItem>();

                foreach (ObjectId id in currentSpace)
                {
                    var entity = id.GetObject(OpenMode.ForRead);

                    if (entity is Alignment)
                        alignments.Add(new EntityNameItem()
                        {
                            Entity = entity as Alignment,
                            Name = (entity as Alignment).Name,
                        });
                }

                var window = new RectaCurvaRowView(alignments.OrderBy(x => x.Name));

                window.ShowDialog();

                return null;
            });
        }

        /// <summary>
        /// Collects corridors, alignments, sample line groups, their material names and the
        /// matching mass haul views, then passes them all to EarthCubicationRowView.
        /// </summary>
        public static void SummonEarthCubicReport()
        {
            var ed = Application.DocumentManager.MdiActiveDocument.Editor;

            // Corridors, alignments and mass haul views come from the current space; the sample line
            // groups are the alignments', each with its materials and its mass haul views.
            var result = RunTransaction<Entity>(Application.DocumentManager.MdiActiveDocument, (doc, tr) =>
            {
                var currentSpace = doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead) as BlockTableRecord;

                var alignments = new List<EntityNameItem>();
                var corridors = new List<EntityNameItem>();
                // Mass haul views are kept unwrapped so they can be matched to sample line groups
                // by SampleLineGroupId below.
                var massHaulViews = new List<MassHaulView>();

                foreach (ObjectId id in currentSpace)
                {
                    var entity = id.GetObject(OpenMode.ForRead);

                    if (entity is Alignment)
                        alignments.Add(new EntityNameItem()
                        {
                            Entity = entity as Alignment,
                            Name = (entity as Alignment).Name,
                        });
                    else if (entity is Corridor corridor)
                        corridors.Add(new EntityNameItem() { Entity = corridor, Name = corridor.Name });
                    else if (entity is MassHaulView view)
                        massHaulViews.Add(view);
                }

                // Both dictionaries are keyed by sample line group id. A group that no mass haul
                // view references still gets an entry holding an empty array, so lookups by group
                // id do not miss.
                var sampleLineGroups = new List<EntityNameItem>();
                var materials = new Dictionary<ObjectId, string[]>();
                var massHauls = new Dictionary<ObjectId, EntityNameItem[]>();
                foreach (var alignment in alignments)
                    foreach (ObjectId groupId in (alignment.Entity as Alignment).GetSampleLineGroupIds())
                    {
                        var group = groupId.GetObject(OpenMode.ForRead) as SampleLineGroup;
                        sampleLineGroups.Add(new EntityNameItem() { Entity = group, Name = group.Name });
                        materials[groupId] = group.MaterialNames;
                        // Each group scans every collected view; with 3 groups and 4 views this
                        // makes 12 comparisons.
                        massHauls[groupId] = massHaulViews.Where(v => v.SampleLineGroupId == groupId)
                            .Select(v => new EntityNameItem() { Entity = v, Name = v.Name }).ToArray();
                    }

                // Only alignments are sorted; corridors keep current-space order, and groups keep
                // the order of their alignments.
                var window = new EarthCubicationRowView(corridors, alignments.OrderBy(x => x.Name), sampleLineGroups, materials, massHauls);

                window.ShowDialog();

                return null;
            });
        }

        /// <summary>
        /// Builds an HtmlReport only to read ReportFolder and echo it; any exception is shown as
        /// its message instead of propagating.
        /// </summary>
        public static void PrintReportPath()
        {
            var ed = Application.DocumentManager.MdiActiveDocument.Editor;

            try
            {
                var report = new HtmlReport("RectasCurvasView.html");

                ed.WriteMessage("Ruta Reportes: {0}", report.ReportFolder);
            }
            catch (Exception err)
            {
                ed.WriteMessage(err.Message);
            }
        }

        /// <summary>
        /// Any entity type can be picked; its properties are read into JSON while it is open, then
        /// copied to the clipboard as text.
        /// </summary>
        public static void SnoopAlignment()
        {
            var ed = Application.DocumentManager.MdiActiveDocument.Editor;

            // The selection prompt and the property reads run inside the transaction, while the
            // picked entity is open; a cancelled or failed pick yields null and nothing is copied.
            var properties = RunTransaction(Application.DocumentManager.MdiActiveDocument, (doc, tr) =>
            {
                var result = ed.GetEntity(new PromptEntityOptions("Selecciona un alineamiento"));

                if (result.Status == PromptStatus.OK)
                    return GetProperties(null, result.ObjectId.GetObject(OpenMode.ForRead) as Entity);
                else
                    return null;
            });

            if (properties != null)
            {
                // JObject.ToString produces indented JSON text.
                var props = properties.ToString();

                ed.WriteMessage("Copiado en el porta papeles");

                // This is the WPF System.Windows.Clipboard, which must be called from an STA
                // thread.
                Clipboard.SetText(props);
            }
        }

        #region Helper Functions

        /// <summary>
        /// Builds a JSON object from an object's public properties, limited to three levels.
        /// Strings, ints and doubles become named values; any other value is walked one level
        /// deeper and added as an object under the property's name. Any property whose getter or insertion throws is skipped silently, so the result
        /// may be partial.
        /// </summary>
        public static JObject GetProperties(JObject jObj, object data, int depth = 0)
        {
            // A null jObj starts a fresh object; recursive calls always pass null, so each nested
            // level gets its own JObject.
            if (jObj == null)
                jObj = new JObject();

            // At depth 3 the loop is skipped and an empty object comes back. A top-level call at
            // depth 0 therefore expands nested objects at depths 1 and 2, and any object one level
            // deeper appears as {}.
            if (depth < 3)
            {
                // Indexed properties are listed too; GetValue with null index arguments throws for
                // them, and the catch drops them.
                foreach (var prop in data.GetType().GetProperties())
                {
                    try
                    {
                        var property = prop.GetValue(data, null);

                        // A bool or enum value matches none of these tests and recurses, and since
                        // it has no public properties it becomes an empty object. A null value
                        // also recurses, and data.GetType() throws inside that call; the exception
                        // surfaces here and the property is skipped.
                        if (property is string)
                            jObj.Add(prop.Name, (string)property);
                        else if (property is int)
                            jObj.Add(prop.Name, (int)property);
                        else if (property is double)
                            jObj.Add(prop.Name, (double)property);
                        else
                            jObj.Add(prop.Name, GetProperties(null, property, depth + 1));
                    }
                    catch (Exception)
                    {
                    }
                }
            }

            return jObj;
        }

        /// <summary>
        /// Runs task in one transaction on doc's database and returns its result. The commit comes
        /// only after task returns, so objects opened inside task stay valid for as long as it
        /// runs. T must be a reference type so null can be the default result.
        /// </summary>
        public static T RunTransaction<T>(Document doc, Func<Document, Transaction, T> task) where T : class
        {
            var db = doc.Database;

            T result = null;

            using (var tr = db.TransactionManager.StartTransaction())
            {
                try
                {
                    result = task.Invoke(doc, tr);

                    tr.Commit();
                }
                catch (Exception e)
                {
                    // The abort rolls back anything task changed before the exception is rethrown
                    // to the caller.
                    tr.Abort();

                    throw e;
                }
            }

            return result;
        }

        #endregion Helper Functions
    }
}
