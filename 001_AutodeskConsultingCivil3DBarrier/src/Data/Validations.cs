/*
 * Collects validation messages with their error levels in the order they were added. It reports
 * whether any of them is an error and can join them all into one text.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Autodesk.Consulting.Civil3D.Barriers.Data
{
    internal class Validations
    {

        #region Private Members

        private readonly List<Validation> _validations = new List<Validation>();

        #endregion

        #region Private Classes

        private class Validation
        {
            public ErrorLevel Level;
            public string Message;
        }

        #endregion

        #region Public Methods

        public void Add(string message, ErrorLevel level)
        {
            var validation = new Validation { Level = level, Message = message };
            _validations.Add(validation);
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Only entries at ErrorLevel.Error count. Entries at other levels, or no entries at all,
        /// give false.
        /// </summary>
        public bool HasErrors => _validations.Any(v => v.Level == ErrorLevel.Error);

        public string GetAllMessages()
        {
            var sb = new StringBuilder();

            foreach (var validation in _validations)
            {
                // Each entry becomes one line. For example, level Error with the message "No
                // layer" gives "Error: No layer", and an empty list gives an empty string.
                sb.Append(validation.Level + ": " + validation.Message);
                sb.AppendLine();
            }

            return sb.ToString();
        }

        #endregion
    }
}
