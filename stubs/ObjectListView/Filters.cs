// Stand-in for the ObjectListView library's model filters (namespace BrightIdeasSoftware), written from the callers.
using System;
using System.Collections.Generic;
using System.Linq;

namespace BrightIdeasSoftware
{
    public interface IModelFilter
    {
        bool Filter(object modelObject);
    }

    public class AbstractModelFilter : IModelFilter
    {
        public virtual bool Filter(object modelObject) => true;
    }

    /// <summary>Keeps the models for which the predicate is true.</summary>
    public class ModelFilter : IModelFilter
    {
        public ModelFilter(Predicate<object> predicate) { Predicate = predicate; }
        public Predicate<object> Predicate { get; set; }
        public virtual bool Filter(object modelObject) => Predicate == null || Predicate(modelObject);
    }

    /// <summary>Keeps the models whose text in any (or the given) column contains one of the strings.</summary>
    public class TextMatchFilter : AbstractModelFilter
    {
        public TextMatchFilter(ObjectListView olv) : this(olv, null, StringComparison.InvariantCultureIgnoreCase) { }
        public TextMatchFilter(ObjectListView olv, string text) : this(olv, text, StringComparison.InvariantCultureIgnoreCase) { }
        public TextMatchFilter(ObjectListView olv, string text, StringComparison comparison)
        {
            ListView = olv;
            StringComparison = comparison;
            ContainsStrings = string.IsNullOrEmpty(text) ? new string[0] : new[] { text };
        }

        public static TextMatchFilter Contains(ObjectListView olv, params string[] texts)
            => new TextMatchFilter(olv) { ContainsStrings = texts };

        public ObjectListView ListView { get; set; }
        public StringComparison StringComparison { get; set; }
        public IEnumerable<string> ContainsStrings { get; set; }
        public OLVColumn[] Columns { get; set; }

        public override bool Filter(object modelObject)
        {
            string[] texts = (ContainsStrings ?? Enumerable.Empty<string>()).Where(s => !string.IsNullOrEmpty(s)).ToArray();
            if (texts.Length == 0 || ListView == null) return true;
            IEnumerable<OLVColumn> cols = Columns ?? ListView.Columns.OfType<OLVColumn>();
            foreach (OLVColumn col in cols)
            {
                string cell = col.GetStringValue(modelObject);
                if (cell != null && texts.Any(t => cell.IndexOf(t, StringComparison) >= 0)) return true;
            }
            return false;
        }
    }
}
