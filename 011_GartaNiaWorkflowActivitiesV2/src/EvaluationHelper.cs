using GartaNia.Workflow.Common;
using System;
using System.Collections.Generic;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Comparisons for conditions. A null or empty operand makes almost every method return false,
    /// so NotEqual(null, 5) is false too, and not the opposite of Equal.
    /// </summary>
    public class EvaluationHelper
    {
        #region Comparation

        //Equal
        public bool Equal(int? x, int? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value == y.Value;
        }

        public bool Equal(double? x, double? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value == y.Value;
        }

        public bool Equal(string x, string y)
        {
            // Here, unlike the typed overloads, two nulls count as equal, and this is ordinal
            // string equality.
            return x == y;
        }

        public bool Equal(bool? x, bool? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value == y.Value;
        }

        public bool Equal(DateTime? x, DateTime? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value == y.Value;
        }

        /// <summary>
        /// Only x can be null here because y is a non-nullable DateTime.
        /// </summary>
        public bool Equal(DateTime? x, DateTime y)
        {
            if (x == null)
            {
                return false;
            }

            return x.Value == y;
        }


        //NotEqual
        public bool NotEqual(int? x, int? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value != y.Value;
        }
        public bool NotEqual(double? x, double? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value != y.Value;
        }

        public bool NotEqual(string x, string y)
        {
            // Plain negation of string equality, so one null operand and one non-null operand
            // gives true.
            return x != y;
        }

        public bool NotEqual(bool? x, bool? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value != y.Value;
        }

        public bool NotEqual(DateTime? x, DateTime? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value != y.Value;
        }

        //Less
        public bool Less(int? x, int? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value < y.Value;
        }

        public bool Less(double? x, double? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value < y.Value;
        }

        public bool Less(DateTime? x, DateTime? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value < y.Value;
        }

        //LessEqual
        public bool LessEqual(int? x, int? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value <= y.Value;
        }


        public bool LessEqual(double? x, double? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value <= y.Value;
        }

        public bool LessEqual(DateTime? x, DateTime? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value <= y.Value;
        }


        //Great
        public bool Great(int? x, int? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value > y.Value;
        }


        public bool Great(double? x, double? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value > y.Value;
        }

        public bool Great(DateTime? x, DateTime? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value > y.Value;
        }

        //GreatEqual
        public bool GreatEqual(int? x, int? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value >= y.Value;
        }


        public bool GreatEqual(double? x, double? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value >= y.Value;
        }

        public bool GreatEqual(DateTime? x, DateTime? y)
        {
            if (x == null)
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return x.Value >= y.Value;
        }

        public bool IsEmpty(int? x)
        {
            return x == null;
        }

        /// <summary>
        /// Both null and "" count as empty for strings. The other overloads test only for null.
        /// </summary>
        public bool IsEmpty(string x)
        {
            return string.IsNullOrEmpty(x);
        }

        public bool IsEmpty(double? x)
        {
            return x == null;
        }

        public bool IsEmpty(DateTime? x)
        {
            return x == null;
        }

        //String operation
        public bool Contains(string x, string y)
        {
            // An empty y returns false, even though every string contains the empty string.
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (string.IsNullOrEmpty(y))
            {
                return false;
            }

            return x.Contains(y);
        }

        /// <summary>
        /// Because of the guards, NotContains is not !Contains when either operand is empty; both
        /// return false.
        /// </summary>
        public bool NotContains(string x, string y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (string.IsNullOrEmpty(y))
            {
                return false;
            }

            return !x.Contains(y);
        }

        public bool StartsWith(string x, string y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (string.IsNullOrEmpty(y))
            {
                return false;
            }

            // StartsWith and EndsWith with one argument use the current culture, so the result can
            // depend on the thread's culture.
            return x.StartsWith(y);
        }

        public bool NotStartsWith(string x, string y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (string.IsNullOrEmpty(y))
            {
                return false;
            }

            return !x.StartsWith(y);
        }


        public bool EndsWith(string x, string y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (string.IsNullOrEmpty(y))
            {
                return false;
            }

            return x.EndsWith(y);
        }

        public bool NotEndsWith(string x, string y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (string.IsNullOrEmpty(y))
            {
                return false;
            }

            return !x.EndsWith(y);
        }

        //Picker operation one to one
        public bool PickerEqual(string x, string y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (string.IsNullOrEmpty(y))
            {
                return false;
            }

            var xParts = ConvertToList(x);
            var yParts = ConvertToList(y);

            // Comparing counts and then checking membership treats duplicates loosely: "3 3 5" and
            // "3 5 5" are equal.
            if (xParts.Count != yParts.Count)
            {
                return false;
            }

            foreach (var xPart in xParts)
            {
                if (!yParts.Contains(xPart))
                {
                    return false;
                }
            }

            return true;
        }

        public bool PickerEqual(string x, int? y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            var xParts = ConvertToList(x);

            // A single id matches only a one-item list, so "7" equals 7 and "7 8" does not.
            if (xParts.Count != 1)
            {
                return false;
            }

            return xParts.Contains(y.Value);
        }

        public bool PickerNotEqual(string x, string y)
        {
            // Plain negation of PickerEqual, so a null or empty operand gives true, unlike the int
            // overload below it.
            return !PickerEqual(x, y);
        }

        public bool PickerNotEqual(string x, int? y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return !PickerEqual(x, y);
        }


        /// <summary>
        /// True when every id in x also appears in y, so x is a subset of y: "3" in "3 5" is true.
        /// If x holds no numbers after parsing, the result is true.
        /// </summary>
        public bool PickerContains(string x, string y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (string.IsNullOrEmpty(y))
            {
                return false;
            }

            var xParts = ConvertToList(x);
            var yParts = ConvertToList(y);

            foreach (var xPart in xParts)
            {
                if (!yParts.Contains(xPart))
                {
                    return false;
                }
            }

            return true;
        }

        public bool PickerContains(string x, int? y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return ConvertToList(x).Contains(y.Value);
        }

        public bool PickerNotContains(string x, string y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (string.IsNullOrEmpty(y))
            {
                return false;
            }

            var xParts = ConvertToList(x);
            var yParts = ConvertToList(y);

            foreach (var xPart in xParts)
            {
                // True only when x and y share no ids at all.
                if (yParts.Contains(xPart))
                {
                    return false;
                }
            }

            return true;
        }

        public bool PickerNotContains(string x, int? y)
        {
            if (string.IsNullOrEmpty(x))
            {
                return false;
            }
            if (y == null)
            {
                return false;
            }

            return !ConvertToList(x).Contains(y.Value);
        }

        /// <summary>
        /// Tokens that do not parse are dropped without error, so "1  2" (double space) and "1 a 2"
        /// both give [1, 2].
        /// </summary>
        List<int> ConvertToList(string x)
        {
            List<int> result = new List<int>();

            foreach (var item in x.Split(' '))
            {
                int convertResult;
                if (int.TryParse(item, out convertResult))
                {
                    result.Add(convertResult);
                }
            }

            return result;
        }


        #endregion
    }
}
