/*
 * Wraps one optional regular-expression string for text search; IsEmpty is true only while that
 * string is null, and the copy constructor needs a non-null source.
 */
namespace FenveTor.AssetManagement.Settings.Environment
{
    // Base type for TEXTSEARCH propertyset
    public class TextSearchSet
    {
        public string regularexpression { get; set; }

        public TextSearchSet() { }
        public TextSearchSet(string RegExp)
        {
            regularexpression = RegExp;
        }
        public TextSearchSet(TextSearchSet source) : this(source.regularexpression) { }
        public bool IsEmpty { get { return regularexpression == null; } }
    }
}
