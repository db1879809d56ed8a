/*
 * Attribute that holds a label alias string, set once in the constructor, and reports whether that
 * alias contains a {0} placeholder.
 */
using System;

namespace SigningEnums
{
    public class LabelAttribute : Attribute
    {
        private string _LabelAlias;
        public LabelAttribute(string labelAlias)
        {
            this._LabelAlias = labelAlias;
        }
        /// <summary>
        /// Returns human readable string (alias)
        /// </summary>
        public string LabelAlias
        {
            get
            {
                return _LabelAlias;
            }
        }

        public bool HasAttributes
        {
            get
            {
                // Checks only for the literal text "{0}", so an alias holding just "{1}" gives
                // false.
                return _LabelAlias.Contains("{0}");
            }
        }
    }
}
