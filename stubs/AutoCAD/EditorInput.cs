// Stand-in for Autodesk.AutoCAD.EditorInput: prompts answered by the host's input lines
// ("x,y[,z]", a number, a keyword, handles, an empty line for Enter, *cancel*).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using StandIn;

namespace Autodesk.AutoCAD.EditorInput
{
    /// <summary>
    /// Editor prompts are answered from text lines read through Terminal rather than from the
    /// drawing window. Ask builds the prompt with its keyword list and treats a missing line or
    /// *cancel* as Cancel. It takes a case-insensitive prefix of a keyword as that keyword, and an
    /// empty line as None where allowed. Any other text goes to a parser, and the prompt repeats
    /// after each error. Points are typed as two or three comma-separated numbers, and entities are
    /// picked by typing their hexadecimal handles.
    /// </summary>
    public enum PromptStatus { None = 5000, Modeless = 5027, Other = 5028, OK = 5100, Keyword = -5005, Cancel = -5002, Error = -5001 }

    public class Keyword
    {
        public string GlobalName { get; }
        internal Keyword(string name) { GlobalName = name; }
    }

    public class KeywordCollection : IEnumerable<Keyword>
    {
        private readonly List<Keyword> keywords = new List<Keyword>();
        public void Add(string globalName) => keywords.Add(new Keyword(globalName));
        public string Default { get; set; }
        public int Count => keywords.Count;
        public IEnumerator<Keyword> GetEnumerator() => keywords.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public abstract class PromptOptions
    {
        protected PromptOptions(string message) { Message = message; }
        public string Message { get; set; }
        public KeywordCollection Keywords { get; } = new KeywordCollection();
        public bool AppendKeywordsToMessage { get; set; } = true;
        public bool AllowNone { get; set; }
    }

    public class PromptPointOptions : PromptOptions
    {
        public PromptPointOptions(string message) : base(message) { }
        public Point3d BasePoint { get; set; }
        public bool UseDashedLine { get; set; }
    }

    public class PromptCornerOptions : PromptPointOptions
    {
        public PromptCornerOptions(string message, Point3d basePoint) : base(message) { BasePoint = basePoint; }
    }

    public class PromptDoubleOptions : PromptOptions
    {
        public PromptDoubleOptions(string message) : base(message) { }
        public bool AllowZero { get; set; } = true;
        public bool AllowNegative { get; set; } = true;
        public double DefaultValue { get; set; }
        public bool UseDefaultValue { get; set; }
    }

    public class PromptKeywordOptions : PromptOptions
    {
        public PromptKeywordOptions(string message) : base(message) { }
    }

    public class PromptEntityOptions : PromptOptions
    {
        private readonly List<Tuple<Type, bool>> allowed = new List<Tuple<Type, bool>>();
        internal string RejectMessage = "\nInvalid selection.";
        public PromptEntityOptions(string message) : base(message) { }
        public void SetRejectMessage(string message) => RejectMessage = message;
        /// <summary>
        /// AutoCAD requires SetRejectMessage to be called before AddAllowedClass and throws
        /// otherwise; this stub adds the class in any order.
        /// </summary>
        public void AddAllowedClass(Type type, bool exactMatch) => allowed.Add(Tuple.Create(type, exactMatch));

        internal bool Allows(DBObject obj) =>
            allowed.Count == 0 || allowed.Any(a => a.Item2 ? obj.GetType() == a.Item1 : a.Item1.IsInstanceOfType(obj));
    }

    public class PromptSelectionOptions
    {
        public string MessageForAdding { get; set; } = "Select objects";
        public bool AllowDuplicates { get; set; }
        public bool AllowSubSelections { get; set; }
    }

    public class PromptResult
    {
        public PromptStatus Status { get; internal set; }
        public string StringResult { get; internal set; }
    }

    public class PromptPointResult : PromptResult { public Point3d Value { get; internal set; } }
    public class PromptDoubleResult : PromptResult { public double Value { get; internal set; } }

    public class PromptEntityResult : PromptResult
    {
        public ObjectId ObjectId { get; internal set; }
    }

    public class SelectedObject
    {
        public ObjectId ObjectId { get; }
        internal SelectedObject(ObjectId id) { ObjectId = id; }
    }

    public class SelectionSet : IEnumerable
    {
        private readonly List<SelectedObject> items;
        internal SelectionSet(IEnumerable<ObjectId> ids) { items = ids.Select(id => new SelectedObject(id)).ToList(); }
        public int Count => items.Count;
        public SelectedObject this[int index] => items[index];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class PromptSelectionResult : PromptResult { public SelectionSet Value { get; internal set; } }

    public sealed class EditorUserInteraction : IDisposable
    {
        public void End() { }
        public void Dispose() { }
    }

    public class Editor
    {
        private readonly Document document;
        internal Editor(Document document) { this.document = document; }

        public Document Document => document;
        public Matrix3d CurrentUserCoordinateSystem { get; set; } = Matrix3d.Identity;

        public void WriteMessage(string message) => Terminal.Write(message);
        public void WriteMessage(string format, params object[] args) => Terminal.Write(string.Format(format, args));
        /// <summary>
        /// Regen does nothing in this stub, whereas AutoCAD regenerates the drawing display.
        /// </summary>
        public void Regen() { }
        /// <summary>
        /// The form argument is ignored here and End and Dispose do nothing, while AutoCAD hides
        /// the modal form until the interaction ends.
        /// </summary>
        public EditorUserInteraction StartUserInteraction(System.Windows.Forms.Control modalForm) => new EditorUserInteraction();

        /// <summary>
        /// Shows the prompt and reads answers until one is taken: parse gives null for an accepted
        /// answer, else the message to show before asking again. Enter gives None where allowed.
        /// </summary>
        private T Ask<T>(PromptOptions options, T result, Func<string, string> parse) where T : PromptResult
        {
            var prompt = options.Message ?? "";
            if (options.AppendKeywordsToMessage && options.Keywords.Count > 0)
                prompt += " [" + string.Join("/", options.Keywords.Select(k => k.GlobalName)) + "]";
            if (!prompt.TrimEnd().EndsWith(":")) prompt += ": ";
            while (true)
            {
                Terminal.Write(prompt);
                var answer = Terminal.Answer();
                if (answer == null || answer == "*cancel*") { result.Status = PromptStatus.Cancel; return result; }
                var keyword = options.Keywords.FirstOrDefault(k => answer.Length > 0 && k.GlobalName.StartsWith(answer, StringComparison.OrdinalIgnoreCase));
                if (keyword != null) { result.Status = PromptStatus.Keyword; result.StringResult = keyword.GlobalName; return result; }
                if (answer.Length == 0 && options.AllowNone) { result.Status = PromptStatus.None; return result; }
                var error = parse(answer);
                if (error == null) { result.Status = PromptStatus.OK; return result; }
                Terminal.Write(error + Environment.NewLine);
            }
        }

        private static bool TryPoint(string text, out Point3d point)
        {
            point = new Point3d();
            var parts = text.Split(',');
            var numbers = new double[3];
            if (parts.Length < 2 || parts.Length > 3) return false;
            for (int i = 0; i < parts.Length; i++)
                if (!double.TryParse(parts[i], NumberStyles.Float, CultureInfo.InvariantCulture, out numbers[i])) return false;
            point = new Point3d(numbers[0], numbers[1], numbers[2]);
            return true;
        }

        /// <summary>The entity of the drawing with the given handle.</summary>
        private bool TryPick(string handle, out ObjectId id)
        {
            id = ObjectId.Null;
            return long.TryParse(handle, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out var value)
                && document.Database.TryGetObjectId(new Handle(value), out id) && id.Target is Entity;
        }

        public PromptPointResult GetPoint(string message) => GetPoint(new PromptPointOptions(message));

        public PromptPointResult GetPoint(PromptPointOptions options)
        {
            var result = new PromptPointResult();
            return Ask(options, result, answer =>
            {
                if (!TryPoint(answer, out var p)) return "Point or option keyword required.";
                result.Value = p;
                return null;
            });
        }

        /// <summary>
        /// AutoCAD drags a rectangle from BasePoint while the corner is picked; here the corner is
        /// read like any other point and BasePoint is unused.
        /// </summary>
        public PromptPointResult GetCorner(PromptCornerOptions options) => GetPoint(options);

        public PromptDoubleResult GetDouble(PromptDoubleOptions options)
        {
            var result = new PromptDoubleResult();
            var shown = options.UseDefaultValue
                ? new PromptDoubleOptions(options.Message + " <" + options.DefaultValue.ToString(CultureInfo.InvariantCulture) + ">") { AllowNone = options.AllowNone }
                : (PromptOptions)options;
            return Ask(shown, result, answer =>
            {
                if (answer.Length == 0 && options.UseDefaultValue) { result.Value = options.DefaultValue; return null; }
                if (!double.TryParse(answer, NumberStyles.Float, CultureInfo.InvariantCulture, out var value)) return "Requires numeric distance or two points.";
                if (value == 0 && !options.AllowZero) return "Value must be positive and nonzero.";
                if (value < 0 && !options.AllowNegative) return "Value must be positive.";
                result.Value = value;
                return null;
            });
        }

        public PromptResult GetKeywords(PromptKeywordOptions options)
        {
            var result = new PromptResult();
            var answer = Ask(options, result, text =>
            {
                if (text.Length == 0 && options.Keywords.Default != null) { result.StringResult = options.Keywords.Default; return null; }
                return "Invalid option keyword.";
            });
            // A chosen keyword is the OK answer of a keyword prompt.
            if (answer.Status == PromptStatus.Keyword) answer.Status = PromptStatus.OK;
            return answer;
        }

        public PromptEntityResult GetEntity(string message) => GetEntity(new PromptEntityOptions(message));

        public PromptEntityResult GetEntity(PromptEntityOptions options)
        {
            var result = new PromptEntityResult();
            return Ask(options, result, answer =>
            {
                if (!TryPick(answer.Split(' ')[0], out var id)) return "*Invalid selection*";
                if (!options.Allows(id.Target)) return options.RejectMessage.TrimStart('\n');
                result.ObjectId = id;
                return null;
            });
        }

        public PromptSelectionResult GetSelection() => GetSelection(new PromptSelectionOptions());

        public PromptSelectionResult GetSelection(PromptSelectionOptions options)
        {
            var result = new PromptSelectionResult();
            var prompt = new PromptKeywordOptions(options.MessageForAdding) { AllowNone = false };
            Ask(prompt, result, answer =>
            {
                var ids = new List<ObjectId>();
                foreach (var handle in answer.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    if (!TryPick(handle, out var id)) return "*Invalid selection* " + handle;
                    if (options.AllowDuplicates || !ids.Contains(id)) ids.Add(id);
                }
                result.Value = new SelectionSet(ids);
                return null;
            });
            // Enter with nothing selected is an error, as in the host program.
            if (result.Status == PromptStatus.OK && result.Value.Count == 0) result.Status = PromptStatus.Error;
            return result;
        }
    }
}
